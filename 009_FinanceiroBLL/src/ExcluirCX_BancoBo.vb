' Deletes the caller-set _CX_BANCO entity through ExcluirCX_BancoDao, returning the DAO's Boolean
' as it is and rewrapping any error's message in ExcluirCX_CAIXAExceptions.
Imports Financeiro.DAL
Imports Key.Entidades

Public Class ExcluirCX_BancoBo

    Public _CX_BANCO As CX_BANCO
    Private _ExcluirCaixa_B As ExcluirCX_BancoDao
    Public Function ExcluirCaixa_Banco() As Boolean
        Try
            _ExcluirCaixa_B = New ExcluirCX_BancoDao
            _ExcluirCaixa_B._CX_BANCO = _CX_BANCO
            Dim r As Boolean = _ExcluirCaixa_B.ExcluirCX_Banco
            Return r
        Catch ex As Exception

            Throw New ExcluirCX_CAIXAExceptions(ex.Message)
        Finally
            ' Only the DAO is released here; _CX_BANCO stays assigned, so a repeat call targets
            ' the same entity.
            _ExcluirCaixa_B = Nothing
        End Try
    End Function

End Class
