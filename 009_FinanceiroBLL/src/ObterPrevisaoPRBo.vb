' Passes a type code (default "AR"), a document string and an integer party code to
' ObterPrevisaoPRDao and returns its DataTable. A Nothing result or any exception becomes
' ObterPrevisaoPRExceptions carrying just the message.
Imports System.Data
Imports System.Data.SqlClient
Imports Financeiro.DAL

Public Class ObterPrevisaoPRBo

    Private _ObterPrevisaoPR As ObterPrevisaoPRDao
    Dim relacaoDocumentos As New DataTable

    ''' <summary>
    ''' An empty Doc and a zero CCLifor are forwarded exactly as given, and the DAO settles what
    ''' they mean.
    ''' </summary>
    Public Function ObterPrevisaoPR(Optional Tipo As String = "AR", Optional Doc As String = "", Optional CCLifor As Integer = 0) As DataTable

        Try
            _ObterPrevisaoPR = New ObterPrevisaoPRDao
            relacaoDocumentos = _ObterPrevisaoPR.ObterPrevisaoPR(Tipo, Doc, CCLifor)

            If relacaoDocumentos Is Nothing Then
                Throw New ObterPrevisaoPRExceptions()
            End If

            Return relacaoDocumentos

        Catch ex As Exception
            Throw New ObterPrevisaoPRExceptions(ex.Message)

        Finally
            _ObterPrevisaoPR = Nothing
        End Try

    End Function


End Class
