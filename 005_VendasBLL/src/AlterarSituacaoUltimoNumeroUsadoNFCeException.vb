''' <summary>
''' Raised by AlterarSituacaoUltimoNumeroUsadoNFCeBo when the status change fails; it offers the
''' usual three Exception constructors.
''' </summary>
Public Class AlterarSituacaoUltimoNumeroUsadoNFCeException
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
