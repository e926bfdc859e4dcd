Imports Key.Entidades

''' <summary>
''' Stores one stock movement line in ES_PRODUTO. Set _ES_PRODUTO before calling.
''' </summary>
Public Class AdicionarES_PRODUTODao
    Public _ES_PRODUTO As ES_PRODUTO

    ''' <summary>
    ''' Properties left Nothing or blank are not written; ID is numbered by the table.
    ''' </summary>
    Public Function AdicionarES_PRODUTO() As Boolean
        Return Inserir("ES_PRODUTO", _ES_PRODUTO)
    End Function
End Class
