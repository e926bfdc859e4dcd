''' <summary>
''' Keeps six values, every one typed as String, with no defaults or logic.
''' </summary>
Public Class UsuarDto
    Public Property CCLifor_Dias As String
    Public Property DVenc_Cadastro As String
    Public Property DCad_Vencimento As String
    Public Property Senha_GUI As String
    Public Property _001_CNPJ As String
    Public Property Ativo_emUso As String
End Class
