''' <summary>Every client vehicle, in the order they were added.</summary>
Public Class ObterVeiculosClienteDao
    Public Function ObterVeiculosCliente() As List(Of VeiculosCliente)
        Return ComandoSimples.Consultar("SELECT * FROM CLI_VEICULO ORDER BY ID").AsEnumerable().Select(Function(r) New VeiculosCliente With {
            .ID = r("ID"), .CCliFor = r("CCliFor"), .Placa = r("Placa").ToString, .Marca = r("Marca").ToString,
            .Modelo = r("Modelo").ToString, .Ano = r("Ano"), .Cor = r("Cor").ToString}).ToList()
    End Function
End Class
