' Deletes the caller-set _CX_Pagas through Excluircx_PagasDao, returning its Boolean unchanged and
' wrapping errors in ExcluirAreceberExceptions.
Imports Financeiro.DAL
Imports Key.Entidades

Public Class Excluircx_PagasBo

    Public _CX_Pagas As CX_PAGAS
    Private _ExcluirCX_Pagas As Excluircx_PagasDao


    Public Function ExcluirCX_Pagas() As Boolean
        Try

            _ExcluirCX_Pagas = New Excluircx_PagasDao
            _ExcluirCX_Pagas._CX_Pagas = _CX_Pagas
            Dim r As Boolean = _ExcluirCX_Pagas.Excluircx_Pagas
            Return r
        Catch ex As Exception

            Throw New ExcluirAreceberExceptions(ex.Message)
        Finally
            ' Cleared in Finally whether the call succeeds or throws, so the next call needs a
            ' fresh assignment.
            _CX_Pagas = Nothing
            _ExcluirCX_Pagas = Nothing
        End Try
    End Function

End Class
