' Deletes through ExcluirCX_CAIXADao using the caller-set _CX_CAIXA, returning the DAO's Boolean
' unchanged and wrapping errors in ExcluirCX_CAIXAExceptions.
Imports Financeiro.DAL
Imports Key.Entidades

Public Class ExcluirCX_CAIXABo

    Public _CX_CAIXA As CX_CAIXA
    Private _ExcluirCaixa As ExcluirCX_CAIXADao
    ''' <summary>
    ''' tudo is handed to the DAO unchanged; when the caller omits it, it is False.
    ''' </summary>
    Public Function ExcluirCaixa(Optional tudo As Boolean = False) As Boolean
        Try

            _ExcluirCaixa = New ExcluirCX_CAIXADao
            _ExcluirCaixa._CX_CAIXA = _CX_CAIXA
            Dim r As Boolean = _ExcluirCaixa.ExcluirCaixa(tudo)
            Return r
        Catch ex As Exception

            Throw New ExcluirCX_CAIXAExceptions(ex.Message)
        Finally
            _ExcluirCaixa = Nothing
        End Try
    End Function

End Class
