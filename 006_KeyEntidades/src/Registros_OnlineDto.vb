''' <summary>
''' Holds one record's values with no logic: an integer ID, two strings, three date-times, an
''' integer and a byte.
''' </summary>
Public Class Registros_OnlineDto
    Public Property ID As Integer
    Public Property CNPJ As String
    Public Property DVenc As DateTime
    Public Property Dias As Integer
    Public Property Expira As DateTime
    Public Property Concluido_periodo As Byte
    Public Property DPGTO As DateTime
    Public Property GUI As String
End Class
