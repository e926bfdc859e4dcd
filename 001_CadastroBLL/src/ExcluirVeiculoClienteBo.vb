' Deletes the vehicle in _veiculo via ExcluirVeiculoClienteDao within a TransactionScope,
' committing only when the DAO returns True.
Imports System.Transactions
Imports Key

Public Class ExcluirVeiculoClienteBo
    Dim _apagarVeiculo As Cadastro.DAL.ExcluirVeiculoClienteDao
    Public _veiculo As Entidades.VeiculosCliente
    Function ExcluirVeiculoCliente() As Boolean
        Try
            _apagarVeiculo = New Cadastro.DAL.ExcluirVeiculoClienteDao
            _apagarVeiculo._veiculo = _veiculo
            Using ts As New TransactionScope
                Dim _ret As Boolean
                _ret = _apagarVeiculo.ExcluirVeiculoCliente()
                If _ret = False Then
                    ' Throwing here skips ts.Complete, so the scope rolls back, and the Catch
                    ' rethrows it as ExcluirVeiculoClienteExceptions.
                    Throw New Exception()
                End If
                ts.Complete()
                Return _ret
            End Using
        Catch ex As Exception
            Throw New ExcluirVeiculoClienteExceptions(ex.Message())
        Finally
            _apagarVeiculo = Nothing
        End Try
    End Function
End Class
