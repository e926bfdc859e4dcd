Public Class ErroIncluirChavedeRegistroExceptions
    Inherits Exception
End Class
