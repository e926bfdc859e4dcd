Imports Key.Entidades

''' <summary>
''' Stores one point-of-sale item in TMP_POS. Despite its name, _ES_PRODUTO holds a TMP_POS record.
''' </summary>
Public Class AdicionarProdutosTMP_POSDao
    Public _ES_PRODUTO As TMP_POS

    Public Function AdicionarProdutosTMP_POS() As Boolean
        Return Inserir("TMP_POS", _ES_PRODUTO)
    End Function
End Class
