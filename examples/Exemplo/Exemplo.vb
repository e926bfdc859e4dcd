''' <summary>
''' The libraries' example: makes a database from the schema, points Loguin.DAL at it as the
''' program does, and runs a few of the libraries' calls as the ERP would, printing what comes back.
''' </summary>
Module Exemplo
    Sub Main()
        Dim banco As String = Path.Combine(Path.GetTempPath(), "EXEMPLO.mdb")
        CriarBanco.CriarBanco.Criar(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "BANCO.sql"), banco)
        Call New StringDeConecao.LinhaDeConexao().ConnectionString("PROVIDER=MICROSOFT.JET.OLEDB.4.0;DATA SOURCE=" & banco)

        Call New Cadastro.BLL.AdicionarClienteResumidoBo().AdicionarClienteResumido(1, "MERCADO BOA VISTA LTDA", "", True, "11222333000181", "78045000",
                                                                                  "CUIABA", "CENTRO", "MT", "5103403", "RUA A, 10", "compras@boavista.example", "BOA VISTA", "CLI", True)
        Dim cliente As DataRow = New GENERIC.BLL.ConsultaGenericaBo().ConsultaGenerica("SELECT CCliFor, NCliFor, CGC FROM CLIFOR").Rows(0)
        Console.WriteLine("Cliente incluído: {0} - {1} ({2})", cliente("CCliFor"), cliente("NCliFor"), cliente("CGC"))

        For Each parcela In {New With {.Doc = "100/1", .Valor = 250.5, .Dias = 0}, New With {.Doc = "100/2", .Valor = 250.5, .Dias = 30}}
            Dim receber As New Financeiro.BLL.AdicionarAReceberBo
            receber._AReceber = New AReceber With {.Doc = parcela.Doc, .CCliFor = 1, .NCliFor = "MERCADO BOA VISTA LTDA", .TDoc = "BOLETO", .CConta = 1,
                .DMov = Today, .DEmis = Today, .DVenc = Today.AddDays(parcela.Dias), .Valor = parcela.Valor, .Saldo = parcela.Valor}
            receber.AdicionarAReceber()
        Next
        Console.WriteLine("Contas a receber do cliente 1:")
        For Each linha As DataRow In New Financeiro.BLL.ObterRelacaoContasAReceberBo().ObterRelacaoContasAReceber(CCLifor:=1).Rows
            Console.WriteLine("  {0}  vence {1:dd/MM/yyyy}  saldo {2:N2}", linha("Doc"), linha("DVenc"), linha("Saldo"))
        Next

        Dim estoque As New Vendas.BLL.AdicionarES_PRODUTOBo
        estoque._ES_PRODUTO = New ES_PRODUTO With {.Doc = "100", .Tipo = "S", .DEmis = Today, .CCliFor = 1, .CProd = 7, .NProd = "ARROZ 5KG",
            .Un = "UN", .Quant = 3, .SFisico = 3, .VUn1 = 27.9, .VTot = 83.7}
        estoque.AdicionarES_PRODUTO()
        Dim movimento As DataRow = New GENERIC.BLL.ConsultaGenericaBo().ConsultaGenerica("SELECT Doc, NProd, Quant, VTot FROM ES_PRODUTO").Rows(0)
        Console.WriteLine("Saída de estoque: doc {0}, {1} x {2}, total {3:N2}", movimento("Doc"), movimento("Quant"), movimento("NProd"), movimento("VTot"))

        Console.WriteLine("Financeiro do dia:")
        For Each linha As DataRow In New Financeiro.BLL.ObterFinanceirodoDiaBo().ObterFinanceiroDiaGraficos().Tables(0).Rows
            Console.WriteLine("  {0}: {1:N2}", linha("XValor"), If(IsDBNull(linha("Valor")), 0, linha("Valor")))
        Next
    End Sub
End Module
