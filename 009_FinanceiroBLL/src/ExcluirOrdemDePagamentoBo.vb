' Deletes by numeric id through ExcluirOrdemDePagamentoDao, returning its Boolean as it is and
' turning any error into ExcluirApagarExceptions with the same message.
Imports Financeiro.DAL
Imports Key.Entidades

Public Class ExcluirOrdemDePagamentoBo

    Public _APagar As Apagar
    Private _Excluir As ExcluirOrdemDePagamentoDao


    ''' <summary>
    ''' id goes straight to the DAO; this method reads no entity field.
    ''' </summary>
    Public Function ExcluirOrdemDePagamento(ByVal id As Integer) As Boolean
        Try

            _Excluir = New ExcluirOrdemDePagamentoDao
            Dim r As Boolean = _Excluir.ExcluirOrdemDePagamento(id)
            Return r
        Catch ex As Exception

            Throw New ExcluirApagarExceptions(ex.Message)
        Finally
            _Excluir = Nothing
        End Try
    End Function

End Class
