''' <summary>
''' Raised by AlterarSituacaoUltimoNumeroUsadoNFeBo on failure; it can be built empty, with a
''' message, or with a message and an inner exception.
''' </summary>
Public Class AlterarSituacaoUltimoNumeroUsadoNFeException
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
