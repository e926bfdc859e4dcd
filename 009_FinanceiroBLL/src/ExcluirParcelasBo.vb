' Deletes by the doc string through ExcluirParcelasDao and returns the DAO's Boolean unchanged.
Imports Financeiro.DAL
Imports Key.Entidades

Public Class ExcluirParcelasBo

    Private _Excluir As ExcluirParcelasDao


    Public Function ExcluirParcelas(ByVal doc As String) As Boolean
        Try

            _Excluir = New ExcluirParcelasDao
            Dim r As Boolean = _Excluir.ExcluirParcelas(doc)
            Return r
        Catch ex As Exception

            ' Failures are reported as ExcluirAreceberExceptions carrying only the original
            ' message.
            Throw New ExcluirAreceberExceptions(ex.Message)
        Finally
            _Excluir = Nothing
        End Try
    End Function

End Class
