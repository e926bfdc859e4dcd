''' <summary>
''' Exception type with the three usual constructors: none, a message, or a message with an inner
''' exception.
''' </summary>
Public Class ExcluirUltimoNumeroUsadoNFCeExceptions
    Inherits System.Exception

    Public Sub New()
    End Sub

    Public Sub New(message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(message As String, inner As System.Exception)
        MyBase.New(message, inner)
    End Sub
End Class
