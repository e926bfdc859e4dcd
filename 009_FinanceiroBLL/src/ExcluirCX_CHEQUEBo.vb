' Deletes the caller-set _CX_CHEQUE through ExcluirCaixa_ChequeDao and returns that DAO's Boolean.
Imports Financeiro.DAL
Imports Key.Entidades

Public Class ExcluirCX_CHEQUEBo

    Public _CX_CHEQUE As CX_CHEQUE
    Private _ExcluirCaixa_C As ExcluirCaixa_ChequeDao

    Public Function ExcluirCaixa_Cheque() As Boolean
        Try

            _ExcluirCaixa_C = New ExcluirCaixa_ChequeDao
            _ExcluirCaixa_C._CX_CHEQUE = _CX_CHEQUE
            Dim r As Boolean = _ExcluirCaixa_C.ExcluirCaixa_Cheque
            Return r
        Catch ex As Exception

            ' Bank, cash, card, safe and cheque deletions share this type, and only ex.Message is
            ' carried over, so the DAO's own exception type is lost here.
            Throw New ExcluirCX_CAIXAExceptions(ex.Message)
        Finally
            _ExcluirCaixa_C = Nothing
        End Try
    End Function

End Class
