Imports Financeiro.BLL
Imports Financeiro.DAL
Imports Key.Entidades
Imports Xunit

''' <summary>
''' The finance jobs through their Bo classes (or the DAO where no Bo exists), each on a fresh
''' database made from the schema.
''' </summary>
Public Class FinanceiroTests
    Implements IDisposable
    Private Shared ReadOnly Hoje As Date = Date.Today
    Private ReadOnly _banco As New BancoDeTeste

    Public Sub Dispose() Implements IDisposable.Dispose
        _banco.Dispose()
    End Sub

    Private Shared Sub Receber(doc As String, valor As Double, venc As Date, Optional cclifor As Integer = 7)
        Dim bo As New AdicionarAReceberBo With {._AReceber = New AReceber With {.Doc = doc, .CCliFor = cclifor, .NCliFor = "CLIENTE " & cclifor, .CConta = 3, .DVenc = venc, .DEmis = Hoje, .Valor = valor, .Saldo = valor}}
        bo.AdicionarAReceber()
    End Sub

    Private Shared Sub Pagar(doc As String, valor As Double, venc As Date, Optional coutro As Integer = 0)
        Dim dao As New AdicionarAPagarDao With {._Apagar = New Apagar With {.Doc = doc, .CCliFor = 9, .NCliFor = "FORNECEDOR", .CConta = 4, .DVenc = venc, .Valor = valor, .Saldo = valor, .COutro = coutro}}
        dao.AdicionarAPagar()
    End Sub

    Private Shared Sub Executar(sql As String)
        Loguin.DAL.Conexao.Conectar()
        Call New OleDbCommand(sql, Loguin.DAL.Conexao.connection).ExecuteNonQuery()
        Loguin.DAL.Conexao.Desconectar()
    End Sub

    Private Shared Function Docs(dt As DataTable, Optional coluna As String = "Doc") As String
        Return String.Join(",", dt.Rows.Cast(Of DataRow).Select(Function(r) r(coluna).ToString()))
    End Function

    <Fact>
    Sub Receber_AdicionadoELista()
        Receber("NF100", 150.5, Hoje.AddDays(10))
        Dim dt = New ObterRelacaoContasAReceberBo().ObterRelacaoContasAReceber(Doc:="NF100")
        Assert.Equal(1, dt.Rows.Count)
        Assert.Equal(150.5, CDbl(dt.Rows(0)("Saldo")))
    End Sub

    <Fact>
    Sub Receber_ListaPeloCnpjDoCliente()
        Executar("INSERT INTO CLIFOR (CCliFor, NCliFor, CGC, CPF) VALUES (7, 'CLIENTE 7', '11222333000181', '')")
        Receber("NF101", 10, Hoje)
        Receber("NF102", 20, Hoje, cclifor:=8)
        Assert.Equal("NF101", Docs(New ObterRelacaoContasAReceberBo().ObterRelacaoContasAReceber(CPFCNPJ:="11222333000181")))
    End Sub

    <Fact>
    Sub Recebida_BaixadaEExcluida()
        Dim bo As New AdicionarCX_RECEBIDASBo With {._CX_RECEBIDAS = New CX_RECEBIDAS With {.Doc = "NF200", .CCliFor = 7, .CConta = 3, .DMov = Hoje, .DVenc = Hoje, .Valor = 80, .Recebido = 80}}
        Assert.True(bo.AdicionarCX_RECEBIDAS())
        Dim lista As New ObterrelacaoContasRecebidasBo
        Assert.Equal("NF200", Docs(lista.ObterrelacaoContasRecebidas(Doc:="NF200")))
        Assert.True(New ExcluirCX_RecebidasBo With {._CX_Recebidas = New CX_RECEBIDAS With {.Doc = "NF200"}}.ExcluirCX_Recebidas())
        Assert.Equal(0, lista.ObterrelacaoContasRecebidas(Doc:="NF200").Rows.Count)
    End Sub

    <Fact>
    Sub Pagar_AdicionadoAlteradoEExcluido()
        Pagar("BOL300", 500, Hoje.AddDays(5))
        Dim lista As New ObterRelacaoContasAPagarBo
        Dim id As Integer = CInt(lista.ObterRelacaoContasAPagar().Rows(0)("ID"))
        Assert.True(New AlterarAPagarBo With {._Apagar = New Apagar With {.ID = id, .Saldo = 200}}.AlterarAPagar())
        Assert.Equal(200.0, CDbl(lista.ObterRelacaoContasAPagar(ID:=id).Rows(0)("Saldo")))
        Assert.True(New ExcluirAPagarBo With {._APagar = New Apagar With {.ID = id}}.ExcluirAPagar())
        Assert.Equal(0, lista.ObterRelacaoContasAPagar().Rows.Count)
    End Sub

    <Fact>
    Sub Banco_AdicionadoListadoEExcluido()
        Dim bo As New AdicionarCX_BancoBO With {._CX_BANCO = New CX_BANCO With {.Doc = "TED400", .CBco = 2, .Natu = "C", .Credito = 90, .Debito = 0, .Valor = 90, .DMov = Hoje, .DVenc = Hoje, .CConta = 3}}
        Assert.True(bo.AdicionarCX_BANCO())
        Dim lista As New ObterRelacaoCX_BancoBo
        Executar("INSERT INTO BCO (CBco, NBco) VALUES (2, 'BANCO DOIS')")
        Assert.Equal("2", Docs(New ObterRelacaobancosBo().ObterRelacaobancos(NBco:="DOIS"), "CBco"))
        Assert.Equal("TED400", Docs(lista.ObterRelacaoCX_Banco(NBanco:="DOIS", dtInicio:=Hoje, dtFim:=Hoje)))
        Assert.True(New ExcluirCX_BancoBo With {._CX_BANCO = New CX_BANCO With {.Doc = "TED400"}}.ExcluirCaixa_Banco())
        Assert.Equal(0, lista.ObterRelacaoCX_Banco(Doc:="TED400").Rows.Count)
    End Sub

    <Fact>
    Sub Caixa_AdicionadoListadoEExcluido()
        Dim bo As New AdicionarCX_CAIXABo With {._CX_CAIXA = New CX_CAIXA With {.Doc = "VD500", .Origem1 = "VENDA", .Natu = "C", .Credito = 40, .Debito = 0, .Valor = 40, .DEmis = Hoje, .DMOv = Hoje, .Tipo = "CAIXA", .CCx = 5}}
        Assert.True(bo.AdicionarCX_CAIXA())
        Dim lista As New ObterRelacaoCX_CaixaBo
        Assert.Equal("VD500", Docs(lista.ObterRelacaoCX_Caixa(CCx:=5, dtInicio:=Hoje, dtFim:=Hoje)))
        Assert.True(New ExcluirCX_CAIXABo With {._CX_CAIXA = New CX_CAIXA With {.Doc = "VD500"}}.ExcluirCaixa())
        Assert.Equal(0, lista.ObterRelacaoCX_Caixa(Doc:="VD500").Rows.Count)
    End Sub

    <Fact>
    Sub Cartao_AdicionadoListadoEExcluido()
        Dim dao As New Adicionar_CX_CARTAODao With {._CX_CArtao = New CX_CARTAO With {.DOC = "CT600", .CCLifor = 7, .NBand = "VISA", .CBand = 1, .VALOR = 70, .DMOv = Hoje, .DVenc = Hoje.AddDays(30)}}
        Assert.True(dao.AdicionarCX_CARTAO())
        Assert.Equal(2, New ObterUltimoCX_CARTAoBo().ObterUltimoCX_CArtao())
        Dim lista As New ObterRelacaoCX_CartaoBo
        Assert.Equal("CT600", Docs(lista.ObterRelacaoCX_Cartao(NBand:="VIS")))
        Assert.True(New ExcluirCX_CARTAObo With {._CX_CARTAO = New CX_CARTAO With {.DOC = "CT600"}}.ExcluirCaixa_Cartao())
        Assert.Equal(0, lista.ObterRelacaoCX_Cartao().Rows.Count)
    End Sub

    <Fact>
    Sub Cheque_AdicionadoListadoEExcluido()
        Dim dao As New AdicionarCX_CHEQUEDao With {._CX_CHEQUE = New CX_CHEQUE With {.Doc = "CH700", .Banco = "BANCO X", .CEmit = 7, .NEmit = "EMITENTE", .Valor = 300, .DMov = Hoje, .DVenc = Hoje.AddDays(15)}}
        Assert.True(dao.AdicionarCX_CHEQUE())
        Dim lista As New ObterRelacaoCX_ChequeBo
        Assert.Equal("CH700", Docs(lista.ObterRelacaoCX_Cheque(CEmit:=7)))
        Assert.True(New ExcluirCX_CHEQUEBo With {._CX_CHEQUE = New CX_CHEQUE With {.Doc = "CH700"}}.ExcluirCaixa_Cheque())
        Assert.Equal(0, lista.ObterRelacaoCX_Cheque().Rows.Count)
    End Sub

    <Fact>
    Sub Cofre_AdicionadoListadoEExcluido()
        Dim bo As New AdicionarCX_COFREBo With {._CX_COFRE = New CX_COFRE With {.Origem1 = "SANGRIA", .Origem2 = "CF800", .CCLifor = 7, .DC = "C", .Valor = 250, .DMov = Hoje}}
        Assert.True(bo.AdicionarCX_COFRE())
        Dim lista As New ObterRelacaoCX_CofreBo
        Dim dt = lista.ObterRelacaoCX_Caixa_Cofre(Origem2:="CF800")
        Assert.Equal("SANGRIA", Docs(dt, "Origem1"))
        Assert.Equal("SANGRIA", Docs(lista.ObterRelacaoCX_Caixa_Cofre(Origem2:="CF800", JoinComCaixa:=True), "Origem1"))
        Assert.True(New ExcluirCX_CofreBo With {._CX_COFRE = New CX_COFRE With {.ID = CInt(dt.Rows(0)("ID"))}}.ExcluirCaixa_Cofre())
        Assert.Equal(0, lista.ObterRelacaoCX_Caixa_Cofre().Rows.Count)
    End Sub

    <Fact>
    Sub Recibo_AdicionadoEProximoNumero()
        Assert.Equal(1, New ObterUltimoReciboBo().ObterUltimoRecibo())
        Assert.True(New Adicionar_ReciboDao().Adicionar_Recibo("", "R", FormatDateTime(Hoje, DateFormat.ShortDate), "7", "CLIENTE 7", "", "", "120", "", "", "", "CENTO E VINTE", "PARCELA 1"))
        Assert.Equal(2, New ObterUltimoReciboBo().ObterUltimoRecibo())
        Assert.Equal("CLIENTE 7", Docs(New ObterRelacaoRecibosBo().ObterRelacaoRecibos(Doc:="1"), "NClifor"))
        Assert.True(New ExcluirReciboBo().ExcluirRecibo("1"))
        Assert.Equal(0, New ObterRelacaoRecibosBo().ObterRelacaoRecibos().Rows.Count)
        Assert.True(New Adicionar_ReciboDao().Adicionar_Recibo("", "R", FormatDateTime(Hoje, DateFormat.ShortDate), "7", "CLIENTE 7", "", "", "", "", "", "", "", "SEM VALOR"))
    End Sub

    <Fact>
    Sub OrdemDePagamento_AdicionadaListadaEExcluida()
        Assert.True(New AdicionarOrdemDePagamentoDao().AdicionarOrdemDePagamento(Hoje, 1, "ALUGUEL", 900, "GERENTE"))
        Dim dt = New ObterRelacaoOrdemDePagamentoBo().ObterRelacaoOrdemDePagamento(autorizou:="GER")
        Assert.Equal("ALUGUEL", Docs(dt, "Descricao"))
        Assert.True(New ExcluirOrdemDePagamentoBo().ExcluirOrdemDePagamento(CInt(dt.Rows(0)("ID"))))
        Assert.Equal(0, New ObterRelacaoOrdemDePagamentoBo().ObterRelacaoOrdemDePagamento().Rows.Count)
    End Sub

    <Fact>
    Sub Previsao_GravadaMarcaODescontoDoTitulo()
        Receber("NF900", 100, Hoje)
        Pagar("BOL900", 60, Hoje)
        Dim dao As New AdicionarPrevisaoPRDao
        Assert.True(dao.AdicionarPrevisaoPR("ADMIN", "AR", FormatDateTime(Hoje, DateFormat.ShortDate), FormatDateTime(Hoje.AddDays(3), DateFormat.ShortDate), 7, "CLIENTE 7", "LIGOU", "NF900"))
        Assert.True(New AdicionarPrevisaoPRDao().AdicionarPrevisaoPR("ADMIN", "AP", FormatDateTime(Hoje, DateFormat.ShortDate), FormatDateTime(Hoje.AddDays(4), DateFormat.ShortDate), 9, "FORNECEDOR", "", "BOL900"))
        Assert.Equal("LIGOU", Docs(New ObterPrevisaoPRBo().ObterPrevisaoPR("AR", "NF900"), "Informacoes"))
        Assert.Equal(Hoje.AddDays(3), CDate(New ObterRelacaoContasAReceberBo().ObterRelacaoContasAReceber(Doc:="NF900").Rows(0)("DDesc")))
        Assert.Equal(Hoje.AddDays(4), CDate(New ObterRelacaoContasAPagarBo().ObterRelacaoContasAPagar(Doc:="BOL900").Rows(0)("DDesc")))
    End Sub

    <Fact>
    Sub CustosDeProducao_AdicionadoBuscadoEExcluido()
        Assert.True(New Adicionar_Custos_de_ProducaoDao().Adicionar_Custos_de_Producao("1", "LAVOURA", "101", "ADUBO", Hoje, "UREIA", 10, 500))
        Dim dt = New Buscar_Custos_de_producaoDao().Buscar_Custos_de_producao(CContaBase:="1")
        Assert.Equal("UREIA", Docs(dt, "DESCRICAO"))
        Assert.True(New Excluir_Custo_ProducaoBo().Excluir_Custo_Producao(CInt(dt.Rows(0)("ID"))))
        Assert.Equal(0, New Buscar_Custos_de_producaoDao().Buscar_Custos_de_producao().Rows.Count)
    End Sub

    <Fact>
    Sub RemessaBancaria_SequenciaGravadaEProxima()
        Assert.True(New AdcionarSequenciaRemessaBo().AdcionarSequenciaRemessa(5, "/tmp/rem5.txt", 2))
        Assert.True(New VerificaseSequenciaExisteRemessaBo().VerificaseSequenciaExisteRemessa(5, 2))
        Assert.False(New VerificaseSequenciaExisteRemessaBo().VerificaseSequenciaExisteRemessa(6, 2))
        Assert.Equal(6, New ObterUltimaRemessaBcoBo().ObterUltimaRemessaBco(2))
    End Sub

    Private Shared Sub Caixa(origem1 As String, credito As Double, debito As Double, dia As Date, Optional ccx As Integer = 5, Optional abertura As Double? = Nothing, Optional desab As Boolean = False)
        Dim c As New CX_CAIXA With {.Origem1 = origem1, .Doc = origem1, .Natu = If(debito > 0, "D", "C"), .Credito = credito, .Debito = debito, .Valor = credito + debito,
                                    .DEmis = dia, .DMOv = dia, .Tipo = "CAIXA", .CCx = ccx, .CUsuario = 1, .SaldoAbertura = abertura, .SaldoTotalEncerramento = abertura, .Desab = desab}
        Assert.True(New AdicionarCX_CAIXABo With {._CX_CAIXA = c}.AdicionarCX_CAIXA())
    End Sub

    Private Shared Sub Baixas(dia As Date)
        Assert.True(New AdicionarCX_RECEBIDASBo With {._CX_RECEBIDAS = New CX_RECEBIDAS With {.Doc = "R1", .CConta = 3, .DMov = dia, .Valor = 30, .Recebido = 30}}.AdicionarCX_RECEBIDAS())
        Assert.True(New AdicionarCX_PAGASBo With {._CX_PAGAS = New CX_PAGAS With {.Doc = "P1", .CConta = 4, .DMov = dia, .Valor = 12, .Pago = 12}}.AdicionarCX_PAGAS())
        Assert.True(New AdicionarCX_PAGASBo With {._CX_PAGAS = New CX_PAGAS With {.Doc = "P2", .CConta = 5, .DMov = dia, .Valor = 8, .Pago = 8}}.AdicionarCX_PAGAS())
    End Sub

    <Fact>
    Sub FinanceiroDoDia_SomaSaldosEBaixasDeHoje()
        Receber("NF1", 100, Hoje)
        Pagar("BOL1", 45, Hoje)
        Baixas(Hoje)
        Baixas(Hoje.AddDays(-1))
        Dim dt = New ObterFinanceirodoDiaBo().ObterFinanceiroDiaGraficos().Tables(0)
        Dim valor = Function(x As String) CDbl(dt.Select("XValor = '" & x & "'")(0)("Valor"))
        Assert.Equal({100.0, 45.0, 20.0, 30.0}, {valor("A Receber"), valor("A Pagar"), valor("Pagas"), valor("Recebidas")})
        Caixa("VENDA", 15, 0, Hoje)
        Caixa("VENDA", 25, 0, Hoje.AddDays(-1))
        Assert.Equal("15", Docs(New ObterInformacaoPosicaoDoCaixaBo().ObterInformacaoPosicaoDoCaixa(), "Valor"))
    End Sub

    <Fact>
    Sub TotaisDoMes_BaixasEContasGerenciais()
        Dim dia As New Date(Hoje.Year, 3, 10)
        Executar("INSERT INTO CX_CONTA (CConta, NConta, Class1) VALUES (4, 'ALUGUEL', '2')")
        Executar("INSERT INTO CX_CONTA (CConta, NConta, Class1) VALUES (5, 'LUZ', '2')")
        Baixas(dia)
        Baixas(dia.AddMonths(1))
        Dim meses = New ObterGraficoPagasRecebidasMesAMesBo().ObterGraficoAPagasRecebidasMesAMes(dia)
        Dim marco = meses.Select("MES = 3")(0)
        Assert.Equal({2, 1, 2}, {meses.Rows.Count, CInt(marco("SOMA_REC")), CInt(marco("SOMA_PAG"))})
        Dim dias = New ObterGraficoAPagasRecebidasDiaADiaBo().ObterGraficoAPagasRecebidasDiaADia(dia)
        Assert.Equal({1, 1, 2}, {dias.Rows.Count, CInt(dias.Rows(0)("SOMA_REC")), CInt(dias.Rows(0)("SOMA_PAG"))})
        Dim contas = New ObterContasPagasMesaMesContaGerencialBo().ObterContasPagasMesaMesContaGerencial(dia, dia.AddDays(1), "DMov", 4, True)
        Assert.Equal(12.0, CDbl(contas.Rows.Cast(Of DataRow).Single()("SOMA_PAG")))
    End Sub

    <Fact>
    Sub SaldoDisponivel_CaixaCofreEBanco()
        Caixa("VENDA", 100, 0, Hoje.AddDays(-2))
        Caixa("SANGRIA", 0, 30, Hoje.AddDays(-1))
        Caixa("FUTURO", 500, 0, Hoje.AddDays(5))
        Assert.True(New AdicionarCX_COFREBo With {._CX_COFRE = New CX_COFRE With {.Origem1 = "PT1", .DC = "C", .Valor = 50, .DMov = Hoje}}.AdicionarCX_COFRE())
        Assert.True(New AdicionarCX_COFREBo With {._CX_COFRE = New CX_COFRE With {.Origem1 = "SG1", .DC = "D", .Valor = 20, .DMov = Hoje}}.AdicionarCX_COFRE())
        For Each v In {70.0, -20.0}
            Dim b As New CX_BANCO With {.CBco = 2, .Natu = If(v > 0, "C", "D"), .Credito = Math.Max(v, 0), .Debito = Math.Max(-v, 0), .Valor = Math.Abs(v), .DMov = Hoje, .DComp = Hoje}
            Assert.True(New AdicionarCX_BancoBO With {._CX_BANCO = b}.AdicionarCX_BANCO())
        Next
        Dim ds = New ObterSaldoDisponivelGeralBo().ObterSaldoDisponivelGeral(Hoje)
        Assert.Equal(70.0, CDbl(ds.Tables("CX_CAIXA").Rows(0)("SaldoCaixa")))
        Assert.Equal(30.0, CDbl(ds.Tables("CX_COFRE").Rows(0)("SaldoCofre")))
        Assert.Equal(50.0, CDbl(ds.Tables("CX_COFRE_PT").Rows(0)("SaldoCofre")))
        Assert.Equal(50.0, CDbl(ds.Tables("CX_BANCO").Rows(0)("SaldoBanco")))
        Assert.Equal(2, ds.Tables("CX_COFRE_GRAFICO").Rows.Count)
    End Sub

    <Fact>
    Sub SaldoDisponivel_FaixasDeAtrasoEBancoSoComCreditos()
        Dim dia As New Date(2026, 12, 15)
        Receber("NF1", 100, New Date(2026, 12, 10))
        Receber("NF2", 70, New Date(2026, 6, 1))
        Receber("NF3", 725.4, New Date(2027, 1, 15))
        Receber("NF4", 40, New Date(2026, 10, 15))
        Receber("NF5", 30, New Date(2026, 9, 15))
        Assert.True(New AdicionarCX_BancoBO With {._CX_BANCO = New CX_BANCO With {.CBco = 2, .Natu = "C", .Credito = 250, .Valor = 250, .DMov = dia, .DComp = dia}}.AdicionarCX_BANCO())
        Dim ds = New ObterSaldoDisponivelGeralBo().ObterSaldoDisponivelGeral(dia)
        Assert.Equal(100.0, CDbl(ds.Tables("INADI_1_A_30").Rows(0)("SomaDeSaldo1a30")))
        Assert.Equal(40.0, CDbl(ds.Tables("INADI_31_A_60").Rows(0)("SomaDeSaldo31a60")))
        Assert.Equal(30.0, CDbl(ds.Tables("INADI_61_A_90").Rows(0)("SomaDeSaldo61a90")))
        Assert.Equal(70.0, CDbl(ds.Tables("INADI_ACIMA_DE_120").Rows(0)("SomaDeSaldoMais120")))
        Assert.Equal(250.0, CDbl(ds.Tables("CX_BANCO").Rows(0)("SaldoBanco")))
    End Sub

    <Fact>
    Sub Caixa_SemFechamentoNaoEstaFechado()
        Dim fechado As New VerificarSeCaixadoUsuarioEstaFechadoBo
        Caixa("VENDA", 60, 0, Hoje, ccx:=7)
        Assert.False(fechado.VerificarSeCaixadoUsuarioEstaFechado(7))
        Assert.False(fechado.VerificarSeCaixadoUsuarioEstaFechado(99))
        Caixa("FECHAMENTO", 0, 0, Hoje, ccx:=7)
        Assert.True(fechado.VerificarSeCaixadoUsuarioEstaFechado(7))
    End Sub

    <Fact>
    Sub Caixa_AbertoEFechadoDoUsuario()
        Dim aberto As New VerificarSeCaixadoUsuarioEstaAbertoBo
        Assert.False(aberto.VerificarSeCaixadoUsuarioEstaAberto(5))
        Caixa("ABERTURA", 0, 0, Hoje, abertura:=150)
        Caixa("VENDA", 60, 0, Hoje)
        Assert.True(aberto.VerificarSeCaixadoUsuarioEstaAberto(5))
        Assert.Equal(150.0, aberto.valorAberturaCaixaUsuario)
        Dim fechado As New VerificarSeCaixadoUsuarioEstaFechadoBo
        Assert.True(fechado.VerificarSeCaixadoUsuarioEstaFechado(5, opcao:=1))
        Assert.False(fechado.VerificarSeCaixadoUsuarioEstaFechado(6, opcao:=1))
        Caixa("FECHAMENTO", 0, 0, Hoje.AddDays(-1), abertura:=210, desab:=True)
        Assert.Equal(210.0, New UltimoCaixaFechadoUsuarioBo().UltimoCaixaFechadoUsuario(5))
        Dim abertos = New VerificaCaixasAbertoUsuarioBo().VerificaCaixasAbertoUsuarioBo(5, True)
        Assert.Equal(210.0, CDbl(abertos.Rows(0)("SALDO_FECHAR")))
    End Sub

    <Fact>
    Sub NumeroDeOrigem_UsadoENovo()
        Receber("NF1", 10, Hoje)
        Dim bo As New VerificarSeoNumeroOrigemEstaUsadoBo
        Assert.False(bo.VerificarSeoNumeroOrigemEstaUsado("AR123", "ARECEBER"))
        Dim novo = bo.ObterNumeroRandonico("CX_COFRE")
        Assert.StartsWith("CO", novo)
        Assert.True(New AdicionarCX_COFREBo With {._CX_COFRE = New CX_COFRE With {.Origem1 = novo, .DC = "C", .Valor = 5, .DMov = Hoje}}.AdicionarCX_COFRE())
        Assert.NotEqual(novo, bo.ObterNumeroRandonico("CX_COFRE"))
    End Sub

    <Fact>
    Sub Pagas_BaixadaEExcluidaPorDocumento()
        Baixas(Hoje)
        Dim lista As New ObterrelacaoContasPagasBo
        Assert.Equal("P1,P2", Docs(lista.ObterrelacaoContasPagas(dInicio:=Hoje, dTFim:=Hoje, porOnde:="DMov")))
        ' An alteration with no date and no bank leaves the entries as they are.
        Assert.True(New AlterarCX_PAGASDao().AlterarCX_PAGAS(0, Nothing, "P2"))
        Assert.True(New Excluircx_PagasBo With {._CX_Pagas = New CX_PAGAS With {.Doc = "P1"}}.ExcluirCX_Pagas())
        Assert.False(New Excluircx_PagasBo With {._CX_Pagas = New CX_PAGAS With {.Doc = "P9"}}.ExcluirCX_Pagas())
        Assert.Equal("P2", Docs(lista.ObterrelacaoContasPagas()))
    End Sub

    <Fact>
    Sub ExclusaoDeRecebida_PorIDApagaSoAquela()
        For Each valor In {10.0, 20.0}
            Assert.True(New AdicionarCX_RECEBIDASBo With {._CX_RECEBIDAS = New CX_RECEBIDAS With {.Doc = "NF5", .DMov = Hoje, .Valor = valor, .Recebido = valor}}.AdicionarCX_RECEBIDAS())
        Next
        Dim lista As New ObterrelacaoContasRecebidasBo
        Dim id As Integer = CInt(lista.ObterrelacaoContasRecebidas(Valor:=20).Rows(0)("ID"))
        Assert.True(New ExcluirCX_RecebidasBo With {._CX_Recebidas = New CX_RECEBIDAS With {.Doc = "NF5", .ID = id}}.ExcluirCX_Recebidas())
        Assert.Equal("10", Docs(lista.ObterrelacaoContasRecebidas(Doc:="NF5"), "Valor"))
    End Sub

    <Fact>
    Sub ExclusaoDeCaixa_PorIdPorDocumentoTodoESemFiltro()
        Caixa("VD1", 10, 0, Hoje)
        Caixa("VD1", 20, 0, Hoje)
        Caixa("VD1", 30, 0, Hoje)
        Dim ids = New ObterRelacaoCX_CaixaDao().ObterRelacaoCX_Caixa(Doc:="VD1").Rows.Cast(Of DataRow).Select(Function(r) CInt(r("ID"))).ToList()
        Assert.True(New ExcluirCX_CAIXABo With {._CX_CAIXA = New CX_CAIXA With {.Id = ids(0), .Doc = "VD1"}}.ExcluirCaixa())
        Assert.Equal(2, New ObterRelacaoCX_CaixaDao().ObterRelacaoCX_Caixa(Doc:="VD1").Rows.Count)
        Assert.True(New ExcluirCX_CAIXABo With {._CX_CAIXA = New CX_CAIXA With {.Id = ids(1), .Doc = "VD1"}}.ExcluirCaixa(True))
        Assert.Equal(0, New ObterRelacaoCX_CaixaDao().ObterRelacaoCX_Caixa(Doc:="VD1").Rows.Count)
        Assert.Throws(Of ExcluirCX_CAIXAExceptions)(Function() New ExcluirCX_CAIXABo With {._CX_CAIXA = New CX_CAIXA}.ExcluirCaixa())
    End Sub

    <Fact>
    Sub Cofre_SoPermutasOuSemElasSemOutroFiltro()
        For Each origem In {"PT1", "SG1"}
            Assert.True(New AdicionarCX_COFREBo With {._CX_COFRE = New CX_COFRE With {.Origem1 = origem, .DC = "C", .Valor = 5, .DMov = Hoje}}.AdicionarCX_COFRE())
        Next
        Dim lista As New ObterRelacaoCX_CofreBo
        Assert.Equal("PT1", Docs(lista.ObterRelacaoCX_Caixa_Cofre(bytTipoCofre:=2), "Origem1"))
        Assert.Equal("SG1", Docs(lista.ObterRelacaoCX_Caixa_Cofre(bytTipoCofre:=1), "Origem1"))
    End Sub

    <Fact>
    Sub ChecarFinanceiroGerado_PelaOrigemDoTitulo()
        Dim bo As New AdicionarAReceberBo With {._AReceber = New AReceber With {.Doc = "NF6", .Origem1 = "VENDA6", .DVenc = Hoje, .Valor = 10, .Saldo = 10}}
        bo.AdicionarAReceber()
        Dim dao As New ChecarSejaFoiGeradoFinanceiroDao
        Assert.Equal(1, dao.ChecarSejaFoiGeradoFinanceiro("ARECEBER", Origem:="VENDA6").Rows.Count)
    End Sub

    <Fact>
    Sub Titulos_VencidosVencemHojeEAmanha()
        For Each d In {-3, 0, 1, 9}
            Receber("R" & d, 10, Hoje.AddDays(d))
            Pagar("P" & d, 10, Hoje.AddDays(d))
        Next
        Dim ar As New ObterRelacaoContasAReceberBo, ap As New ObterRelacaoContasAPagarBo
        Assert.Equal("R-3", Docs(ar.ObterRelacaoContasAReceber(Vencidas:=True)))
        Assert.Equal("R0", Docs(ar.ObterRelacaoContasAReceber(VencemHoje:=True)))
        Assert.Equal("R1", Docs(ar.ObterRelacaoContasAReceber(AVencer:=True)))
        Assert.Equal("R-3,R0,R1,R9", Docs(ar.ObterRelacaoContasAReceber(aOrdem:=6)))
        Assert.Equal("P-3", Docs(ap.ObterRelacaoContasAPagar(Vencidas:=False)))
        Assert.Equal("P0", Docs(ap.ObterRelacaoContasAPagar(VencemHoje:=True)))
        Assert.Equal("P1", Docs(ap.ObterRelacaoContasAPagar(AVencer:=True)))
    End Sub

    <Fact>
    Sub Titulos_FiltroPorPeriodoEPorConta()
        Receber("R1", 10, Hoje.AddDays(1))
        Receber("R2", 10, Hoje.AddDays(20))
        Pagar("P1", 10, Hoje.AddDays(1))
        Pagar("P2", 10, Hoje.AddDays(20))
        Executar("UPDATE APAGAR SET CConta = 8 WHERE Doc = 'P2'")
        Executar("UPDATE ARECEBER SET CConta = 8 WHERE Doc = 'R2'")
        Dim ar As New ObterRelacaoContasAReceberBo, ap As New ObterRelacaoContasAPagarBo
        Assert.Equal("R1", Docs(ar.ObterRelacaoContasAReceber(dInicio:=Hoje, dTFim:=Hoje.AddDays(10))))
        Assert.Equal("R2", Docs(ar.ObterRelacaoContasAReceber(CConta:=8)))
        Assert.Equal("P1", Docs(ap.ObterRelacaoContasAPagar(dInicio:=Hoje, dTFim:=Hoje.AddDays(10))))
        Assert.Equal("P2", Docs(ap.ObterRelacaoContasAPagar(CConta:=8)))
        Assert.Equal("P1,P2", Docs(ap.ObterRelacaoContasAPagar(dInicio:=Hoje, dTFim:=Hoje, porOnde:="DEmis")))
        Pagar("P3", 10, Hoje.AddDays(40), coutro:=3)
        Assert.Equal("P3", Docs(ap.ObterRelacaoContasAPagar(Cbanco:=3)))
    End Sub

    <Fact>
    Sub Baixa_ParcialAlteraSaldoIntegralApagaTitulo()
        Receber("R1", 100, Hoje)
        Receber("R2", 100, Hoje)
        Dim lista As New ObterRelacaoContasAReceberBo
        Dim id = Function(doc As String) CInt(lista.ObterRelacaoContasAReceber().Select("Doc = '" & doc & "'")(0)("ID"))
        Assert.True(New AlterarAReceberBo With {._AReceber = New AReceber With {.ID = id("R1"), .Saldo = 35}}.AlterarAReceber())
        Assert.True(New ExcluirAReceberBo With {._Areceber = New AReceber With {.ID = id("R2")}}.ExcluirAReceber())
        Dim dt = lista.ObterRelacaoContasAReceber()
        Assert.Equal("R1", Docs(dt))
        Assert.Equal({100.0, 35.0}, {CDbl(dt.Rows(0)("Valor")), CDbl(dt.Rows(0)("Saldo"))})
    End Sub

    <Fact>
    Sub Alteracao_SemTituloLancaAExcecaoDoBo()
        Assert.Throws(Of AlterarAPagarExceptions)(Function() New AlterarAPagarBo().AlterarAPagar())
        Assert.Throws(Of AlterarAReceberExceptions)(Function() New AlterarAReceberBo().AlterarAReceber())
        Assert.Throws(Of AdicionarCX_COFREExceptions)(Function() New AdicionarCX_COFREBo().AdicionarCX_COFRE())
    End Sub

    <Fact>
    Sub ProximoIDDeContasAReceber()
        Assert.Equal(1, New ObterUltimoIDContasAReceberBo().ObterUltimoIDContasAReceber())
        Receber("R1", 10, Hoje)
        Receber("R2", 10, Hoje)
        Assert.Equal(3, New ObterUltimoIDContasAReceberBo().ObterUltimoIDContasAReceber())
    End Sub

    <Fact>
    Sub Caixa_FiltrosDeCentroDeCustoAberturaEFechamento()
        Caixa("ABERTURA", 0, 0, Hoje, abertura:=100)
        Caixa("P1", 0, 12, Hoje)
        Caixa("VD9", 9, 0, Hoje, ccx:=6)
        Caixa("FECHAMENTO", 0, 0, Hoje, ccx:=6)
        Assert.True(New AdicionarCX_PAGASBo With {._CX_PAGAS = New CX_PAGAS With {.Doc = "P1", .DMov = Hoje, .Valor = 12, .Pago = 12, .CCusto = 3}}.AdicionarCX_PAGAS())
        Dim lista As New ObterRelacaoCX_CaixaBo
        Assert.Equal("P1", Docs(lista.ObterRelacaoCX_Caixa(Natu:="D", CCusto:=3, dtInicio:=Hoje, dtFim:=Hoje)))
        Assert.Equal("P1", Docs(lista.ObterRelacaoCX_Caixa(Natu:="D", CCusto:=3)))
        Assert.Equal("P1", Docs(lista.ObterRelacaoCX_Caixa(CCusto:=3)))
        Assert.Equal("P1", Docs(lista.ObterRelacaoCX_Caixa(CCx:=5, diferenteAbertura:=True)))
        Assert.Equal("ABERTURA,P1", Docs(lista.ObterRelacaoCX_Caixa(_CaixaAberto:=True)))
    End Sub

End Class
