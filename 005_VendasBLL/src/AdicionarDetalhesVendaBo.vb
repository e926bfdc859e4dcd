' Hands the VENDA stored in the public _Venda field to a new AdicionarDetalhesVendaDao and returns
' True when that DAO reports success. A False result or any error reaches the caller as
' AdicionarDetalhesVendaExceptions, which carries only the message text.
Imports Vendas.DAL
Imports Key.Entidades

Public Class AdicionarDetalhesVendaBo

    Private _novaVenda As AdicionarDetalhesVendaDao
    Public _Venda As VENDA

    Public Function AdicionarDetalhesVenda() As Boolean
        Try
            _novaVenda = New AdicionarDetalhesVendaDao
            _novaVenda._Venda = _Venda
            Dim adicionado__ As Boolean = _novaVenda.AdicionarDetalhesVenda()
            If adicionado__ = False Then
                Throw New AdicionarDetalhesVendaExceptions()
            Else
                Return adicionado__
            End If
        Catch ex As Exception
            Throw New AdicionarDetalhesVendaExceptions(ex.Message)
        Finally
            _novaVenda = Nothing
        End Try
    End Function


End Class
