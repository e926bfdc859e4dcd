Imports Key.Entidades

''' <summary>
''' Updates the ES_PRODUTO line whose ID is _ES_PRODUTO.ID. Set _ES_PRODUTO before calling.
''' </summary>
Public Class AlterarES_PRODUTODao
    Public _ES_PRODUTO As ES_PRODUTO

    ''' <summary>
    ''' Writes the properties that hold a value and leaves the others as stored. False when no
    ''' line has that ID.
    ''' </summary>
    Public Function AlterarES_PRODUTO() As Boolean
        Return Alterar("ES_PRODUTO", _ES_PRODUTO, "ID")
    End Function
End Class
