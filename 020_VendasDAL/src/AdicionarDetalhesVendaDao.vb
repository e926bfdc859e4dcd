Imports Key.Entidades

''' <summary>
''' Stores the header of a sale in VENDA. Set _Venda before calling.
''' </summary>
Public Class AdicionarDetalhesVendaDao
    Public _Venda As VENDA

    ''' <summary>
    ''' One row from every property of _Venda but ID (the table numbers it) and the blank ones.
    ''' </summary>
    Public Function AdicionarDetalhesVenda() As Boolean
        Return Inserir("VENDA", _Venda)
    End Function
End Class
