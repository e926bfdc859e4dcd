' Saves the vehicle in _veiculo through AdicionarVeiculoClienteDao inside a TransactionScope, so
' the scope is completed only when the DAO returns True.
Imports System.Transactions
Imports Key

Public Class AdicionarVeiculoClienteBo
    Dim _novoVeiculo As Cadastro.DAL.AdicionarVeiculoClienteDao
    Public _veiculo As Entidades.VeiculosCliente
    Function AdicionarVeiculoCliente() As Boolean
        Try
            _novoVeiculo = New Cadastro.DAL.AdicionarVeiculoClienteDao
            _novoVeiculo._veiculo = _veiculo
            Using ts As New TransactionScope
                Dim _ret As Boolean
                _ret = _novoVeiculo.AdicionarVeiculoCliente()
                If _ret = False Then
                    Throw New Exception()
                End If
                ' Reached only on success; if anything throws first, the scope is disposed
                ' uncompleted and the ambient transaction rolls back.
                ts.Complete()
                Return _ret
            End Using
        Catch ex As Exception
            Throw New AdicionarVeiculoClienteExceptions(ex.Message())
        Finally
            _novoVeiculo = Nothing
        End Try
    End Function
End Class
