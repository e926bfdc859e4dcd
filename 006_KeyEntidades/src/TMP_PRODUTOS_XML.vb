''' <summary>
''' Holds plain values with no defaults: an integer code, two strings and four doubles.
''' </summary>
Public Class TMP_PRODUTOS_XML
    Public Property cProd As Integer
    Public Property CFOP As String
    Public Property uCom As String
    Public Property qCom As Double
    Public Property vUnCom As Double
    Public Property vProd As Double
    Public Property uTrib As Double
End Class
