' Deletes the caller-set _CX_Recebidas through ExcluirCX_RecebidasDao and returns its Boolean as
' it is.
Imports Financeiro.DAL
Imports Key.Entidades

Public Class ExcluirCX_RecebidasBo

    Public _CX_Recebidas As CX_RECEBIDAS
    Private _ExcluirCX_Recebidas As ExcluirCX_RecebidasDao


    Public Function ExcluirCX_Recebidas() As Boolean
        Try

            _ExcluirCX_Recebidas = New ExcluirCX_RecebidasDao
            _ExcluirCX_Recebidas._CX_Recebidas = _CX_Recebidas
            Dim r As Boolean = _ExcluirCX_Recebidas.ExcluirCX_Recebidas
            Return r
        Catch ex As Exception

            ' Errors surface as ExcluirAreceberExceptions, the same type ExcluirAReceberBo throws,
            ' not a type of their own.
            Throw New ExcluirAreceberExceptions(ex.Message)
        Finally
            ' Cleared after every call, so the caller must assign it again each time.
            _CX_Recebidas = Nothing
            _ExcluirCX_Recebidas = Nothing
        End Try
    End Function

End Class
