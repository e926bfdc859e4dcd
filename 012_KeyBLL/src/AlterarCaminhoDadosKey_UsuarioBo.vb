''' <summary>
''' Points the users at the database in Caminho. Returns True or throws
''' AlterarCaminhoDadosKey_UsuarioExceptions.
''' </summary>
Public Class AlterarCaminhoDadosKey_UsuarioBo
    Public Function AlterarCaminhoDadosKey_Usuario(ByVal Caminho As String) As Boolean
        Try
            Return New AlterarCaminhoDadosKey_UsuarioDao().AlterarCaminhoDadosKey_Usuario(Caminho)
        Catch ex As Exception
            Throw New AlterarCaminhoDadosKey_UsuarioExceptions()
        End Try
    End Function
End Class
