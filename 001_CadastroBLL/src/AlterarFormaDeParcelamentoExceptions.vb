''' <summary>
''' Plain Exception subclass whose three constructors pass message and inner exception straight to
''' the base.
''' </summary>
Public Class AlterarFormaDeParcelamentoExceptions
    Inherits Exception
    Public Sub New()

    End Sub
    Public Sub New(message As String)
        MyBase.New(message)
    End Sub
    Public Sub New(message As String, inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class
