''' <summary>
''' Raised by AlterarSolicitBo when a change fails; it can carry a message and an inner exception.
''' </summary>
Public Class AlterarSolicitExceptions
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
