''' <summary>
''' Exception subclass with no own members; constructors forward message and inner exception to
''' Exception.
''' </summary>
Public Class ObterRelacaoCidadesExceptions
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
