' Updates the vehicle in _veiculo via AlterarVeiculoClienteDao inside a TransactionScope; a False
' result or error rolls back and is reported as AlterarVeiculoClienteExceptions.
Imports System.Transactions
Imports Key

Public Class AlterarVeiculoClienteBo
    Dim _mudarVeiculo As Cadastro.DAL.AlterarVeiculoClienteDao
    Public _veiculo As Entidades.VeiculosCliente
    Function AlterarVeiculoCliente() As Boolean
        Try
            _mudarVeiculo = New Cadastro.DAL.AlterarVeiculoClienteDao
            _mudarVeiculo._veiculo = _veiculo
            Using ts As New TransactionScope
                Dim _ret As Boolean
                _ret = _mudarVeiculo.AlterarVeiculoCliente()
                If _ret = False Then
                    Throw New Exception()
                End If
                ' Complete must come before the Return so that Dispose at End Using commits; on
                ' any earlier throw it is skipped and the work rolls back.
                ts.Complete()
                Return _ret
            End Using
        Catch ex As Exception
            Throw New AlterarVeiculoClienteExceptions(ex.Message())
        Finally
            _mudarVeiculo = Nothing
        End Try
    End Function
End Class
