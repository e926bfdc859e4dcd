Public Class AlterarCaminhoDadosKey_UsuarioExceptions
    Inherits Exception
End Class
