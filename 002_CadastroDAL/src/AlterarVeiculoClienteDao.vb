''' <summary>Rewrites the vehicle whose ID is in _veiculo with all its other members.</summary>
Public Class AlterarVeiculoClienteDao
    Public _veiculo As VeiculosCliente

    Public Function AlterarVeiculoCliente() As Boolean
        With _veiculo
            ComandoSimples.Executar("UPDATE CLI_VEICULO SET CCliFor=@p0, Placa=@p1, Marca=@p2, Modelo=@p3, Ano=@p4, Cor=@p5 WHERE ID=@p6",
                                    .CCliFor, .Placa, .Marca, .Modelo, .Ano, .Cor, .ID)
        End With
        Return True
    End Function
End Class
