Public Class ExcluirVeiculoClienteDao
    Public _veiculo As VeiculosCliente

    Public Function ExcluirVeiculoCliente() As Boolean
        ComandoSimples.Executar("DELETE FROM CLI_VEICULO WHERE ID=@p0", _veiculo.ID)
        Return True
    End Function
End Class
