Public Class IncluirKey_SysExceptions
    Inherits Exception
End Class
