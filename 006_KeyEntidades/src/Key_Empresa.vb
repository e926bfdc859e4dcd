''' <summary>
''' The company that uses the system (a row of KEY_EMPRESA).
''' </summary>
Public Class Key_Empresa
    Public Property NEmpr As String = ""
    Public Property Fant As String = ""
    Public Property [End] As String = ""
    Public Property Bair As String = ""
    Public Property Cid As String = ""
    Public Property UF As String = ""
    Public Property Cep As String = ""
    Public Property Fone As String = ""
    Public Property CGC As String = ""
    Public Property IE As String = ""
    Public Property CCid As String = ""
    Public Property CRT As String = ""
    Public Property email As String = ""
End Class
