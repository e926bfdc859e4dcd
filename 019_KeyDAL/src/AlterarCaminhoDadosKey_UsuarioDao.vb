''' <summary>Points every user (KEY_USUARIO.BANCO) at the database in Caminho.</summary>
Public Class AlterarCaminhoDadosKey_UsuarioDao
    Public Function AlterarCaminhoDadosKey_Usuario(ByVal Caminho As String) As Boolean
        ComandoSimples.Executar("UPDATE KEY_USUARIO SET BANCO=@p0", Caminho)
        Return True
    End Function
End Class
