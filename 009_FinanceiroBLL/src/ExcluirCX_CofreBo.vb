' Deletes the caller-set _CX_COFRE through ExcluirCX_COFREDao, returning its Boolean and wrapping
' errors in ExcluirCX_CAIXAExceptions.
Imports Financeiro.DAL
Imports Key.Entidades

Public Class ExcluirCX_CofreBo

    Public _CX_COFRE As CX_COFRE
    Private _ExcluirCaixa As ExcluirCX_COFREDao

    Public Function ExcluirCaixa_Cofre() As Boolean
        Try

            _ExcluirCaixa = New ExcluirCX_COFREDao
            _ExcluirCaixa._CX_COFRE = _CX_COFRE
            ' ExcluirCaixa_COfre differs only in letter case, and Visual Basic names are
            ' case-insensitive, so this binds to the DAO's method regardless of how it is cased
            ' there.
            Dim r As Boolean = _ExcluirCaixa.ExcluirCaixa_COfre
            Return r
        Catch ex As Exception

            Throw New ExcluirCX_CAIXAExceptions(ex.Message)
        Finally
            _ExcluirCaixa = Nothing
        End Try
    End Function

End Class
