''' <summary>
''' One vehicle of a client (CLIFOR.CCliFor).
''' </summary>
Public Class VeiculosCliente
    Public Property ID As Integer = 0
    Public Property CCliFor As Integer = 0
    Public Property Placa As String = ""
    Public Property Marca As String = ""
    Public Property Modelo As String = ""
    Public Property Ano As Integer = 0
    Public Property Cor As String = ""
End Class
