' Hands the TMP_POS object, held in a field that keeps the name _ES_PRODUTO, to a new
' AdicionarProdutosTMP_POSDao and returns True on success. Failures raise
' AdicionarES_PRODUTOExceptions, the same type AdicionarES_PRODUTOBo uses, so callers cannot tell
' the two apart by type.
Imports Vendas.DAL
Imports Key.Entidades

Public Class AdicionarProdutosTMP_POSBo

    Private _novoEsProduto As AdicionarProdutosTMP_POSDao
    Public _ES_PRODUTO As TMP_POS

    Public Function AdicionarProdutosTMP_POS() As Boolean
        Try
            _novoEsProduto = New AdicionarProdutosTMP_POSDao
            _novoEsProduto._ES_PRODUTO = _ES_PRODUTO
            Dim Inserido__ As Boolean = _novoEsProduto.AdicionarProdutosTMP_POS()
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
