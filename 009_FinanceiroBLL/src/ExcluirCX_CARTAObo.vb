' Deletes the caller-set _CX_CARTAO through ExcluirCX_CARTAODao, returning its Boolean unchanged
' and turning errors into ExcluirCX_CAIXAExceptions.
Imports Financeiro.DAL
Imports Key.Entidades

Public Class ExcluirCX_CARTAObo

    Public _CX_CARTAO As CX_CARTAO
    Private _ExcluirCaixa_C As ExcluirCX_CARTAODao
    Public Function ExcluirCaixa_Cartao() As Boolean
        Try

            _ExcluirCaixa_C = New ExcluirCX_CARTAODao
            _ExcluirCaixa_C._CX_CARTAO = _CX_CARTAO
            Dim r As Boolean = _ExcluirCaixa_C.ExcluirCaixa_Cartao
            Return r
        Catch ex As Exception

            Throw New ExcluirCX_CAIXAExceptions(ex.Message)
        Finally
            ' _CX_CARTAO is not cleared, unlike the fields in the receivable business objects, so
            ' it stays set between calls.
            _ExcluirCaixa_C = Nothing
        End Try
    End Function

End Class
