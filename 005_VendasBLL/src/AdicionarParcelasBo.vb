' Passes the PARCELA held in the public _Parcela field to a new AdicionarParcelasDao and returns
' its True result. When the DAO returns False or throws, the caller gets
' AdicionarParcelasExceptions, and the DAO reference is dropped in every case.
Imports Vendas.DAL
Imports Key.Entidades

Public Class AdicionarParcelasBo

    Private _novaParcela As AdicionarParcelasDao
    Public _Parcela As PARCELA

    Public Function AdicionarParcelas() As Boolean
        Try
            _novaParcela = New AdicionarParcelasDao
            _novaParcela._Parcela = _Parcela
            Dim adicionado__ As Boolean = _novaParcela.AdicionarParcelas()
            If adicionado__ = False Then
                Throw New AdicionarParcelasExceptions()
            Else
                Return adicionado__
            End If
        Catch ex As Exception
            Throw New AdicionarParcelasExceptions(ex.Message)
        Finally
            _novaParcela = Nothing
        End Try
    End Function

   
End Class
