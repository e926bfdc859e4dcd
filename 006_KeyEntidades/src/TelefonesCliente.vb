''' <summary>
''' One phone number of a client (CLIFOR.CCliFor).
''' </summary>
Public Class TelefonesCliente
    Public Property ID As Integer = 0
    Public Property CCliFor As Integer = 0
    Public Property Fone As String = ""
    Public Property Contato As String = ""
End Class
