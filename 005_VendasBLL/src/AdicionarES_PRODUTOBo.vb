' Copies the public _ES_PRODUTO field into a fresh AdicionarES_PRODUTODao and runs its
' AdicionarES_PRODUTO. The field is read when the call runs, so set it first. Success returns
' True, while False or any error surfaces as AdicionarES_PRODUTOExceptions with the message only.
Imports Vendas.DAL
Imports Key.Entidades

Public Class AdicionarES_PRODUTOBo

    Private _novoEsProduto As AdicionarES_PRODUTODao
    Public _ES_PRODUTO As ES_PRODUTO

    Public Function AdicionarES_PRODUTO() As Boolean
        Try
            _novoEsProduto = New AdicionarES_PRODUTODao
            _novoEsProduto._ES_PRODUTO = _ES_PRODUTO
            Dim Inserido__ As Boolean = _novoEsProduto.AdicionarES_PRODUTO()
            If Inserido__ = False Then
                Throw New AdicionarES_PRODUTOExceptions()
            Else
                Return Inserido__
            End If
        Catch ex As Exception
            Throw New AdicionarES_PRODUTOExceptions(ex.Message)
        Finally
            _novoEsProduto = Nothing
        End Try
    End Function

   
End Class
