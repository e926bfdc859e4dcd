Public Class AdicionarVeiculoClienteDao
    Public _veiculo As VeiculosCliente

    Public Function AdicionarVeiculoCliente() As Boolean
        With _veiculo
            ComandoSimples.Executar("INSERT INTO CLI_VEICULO (CCliFor, Placa, Marca, Modelo, Ano, Cor) VALUES (@p0, @p1, @p2, @p3, @p4, @p5)",
                                    .CCliFor, .Placa, .Marca, .Modelo, .Ano, .Cor)
        End With
        Return True
    End Function
End Class
