' Deletes by numeric id through Excluir_Custo_ProducaoDao and returns that DAO's Boolean as it is.
Imports Financeiro.DAL
Imports Key.Entidades

Public Class Excluir_Custo_ProducaoBo


    Private _Excluir As Excluir_Custo_ProducaoDao


    Public Function Excluir_Custo_Producao(ByVal id As Integer) As Boolean
        Try

            _Excluir = New Excluir_Custo_ProducaoDao
            Dim r As Boolean = _Excluir.Excluir_Custo_Producao(id)
            Return r
        Catch ex As Exception

            ' The error type here is ExcluirAreceberExceptions, shared with the receivable
            ' deletions, so a Catch on it also catches failures from this class.
            Throw New ExcluirAreceberExceptions(ex.Message)
        Finally
            _Excluir = Nothing
        End Try
    End Function

End Class
