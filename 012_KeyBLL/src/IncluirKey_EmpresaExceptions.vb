Public Class IncluirKey_EmpresaExceptions
    Inherits Exception
End Class
