' Passes the public _ES_PRODUTO field to a new AlterarES_PRODUTODao and returns True when its
' AlterarES_PRODUTO succeeds. A False result or any error becomes AlterarES_PRODUTOExceptions,
' which holds only the message.
Imports Vendas.DAL
Imports Key.Entidades

Public Class AlterarES_PRODUTOBo

    Private _Alterar As AlterarES_PRODUTODao
    Public _ES_PRODUTO As ES_PRODUTO

    Public Function AlterarES_PRODUTO() As Boolean
        Try
            _Alterar = New AlterarES_PRODUTODao
            _Alterar._ES_PRODUTO = _ES_PRODUTO
            Dim alterado__ As Boolean = _Alterar.AlterarES_PRODUTO()
            If alterado__ = False Then
                Throw New AlterarES_PRODUTOExceptions()
            Else
                Return alterado__
            End If
        Catch ex As Exception
            Throw New AlterarES_PRODUTOExceptions(ex.Message)
        Finally
            _Alterar = Nothing
        End Try
    End Function

End Class
