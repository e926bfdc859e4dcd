Imports Xunit
Imports Key.Entidades
Imports Vendas.BLL
Imports Loguin.DAL

''' <summary>
''' The sales library (005 over Vendas.DAL), each test on a fresh database made from the schema.
''' </summary>
Public Class VendasTests
    Implements IDisposable

    Private ReadOnly banco As New BancoDeTeste

    Public Sub Dispose() Implements IDisposable.Dispose
        banco.Dispose()
    End Sub

    Private Shared Sub Venda(doc As String, dia As Date, cliente As String, valor As Double, Optional origem As String = "VENDA", Optional desab As Boolean = False, Optional nfe As Boolean = False, Optional ccoi As Integer = 0)
        Dim v As New VENDA With {.Doc = doc, .DEmis = dia, .NCliFor = cliente, .VDoc = valor, .Origem = origem, .Desab = desab, .NFe = nfe, .CCoi = ccoi}
        Assert.True(New AdicionarDetalhesVendaBo With {._Venda = v}.AdicionarDetalhesVenda())
    End Sub

    Private Shared Sub Movimento(doc As String, dia As Date, cprod As Integer, vun As Double, Optional tipo As String = "S", Optional cliente As Integer = 0)
        Dim es As New ES_PRODUTO With {.Doc = doc, .DEmis = dia, .Tipo = tipo, .CProd = cprod, .NProd = "PRODUTO " & cprod, .Quant = 2, .VUn1 = vun, .CCliFor = cliente}
        Assert.True(New AdicionarES_PRODUTOBo With {._ES_PRODUTO = es}.AdicionarES_PRODUTO())
    End Sub

    <Fact>
    Sub DetalhesDaVendaGravados()
        Dim v As New VENDA With {.Doc = "V1", .DEmis = #3/2/2024#, .CCliFor = 7, .NCliFor = "ANA", .VDoc = 150.5, .Desc = 2, .Close = True, .[Alias] = "X"}
        Assert.True(New AdicionarDetalhesVendaBo With {._Venda = v}.AdicionarDetalhesVenda())
        Dim r = Ler("SELECT * FROM VENDA").Rows(0)
        Assert.Equal("ANA", r("NCliFor"))
        Assert.Equal(150.5, CDbl(r("VDoc")))
        Assert.Equal(2.0, CDbl(r("Desc")))
        Assert.True(CBool(r("Close")))
        Assert.Equal("X", r("Alias"))
        Assert.Equal(#3/2/2024#, CDate(r("DEmis")))
        Assert.True(IsDBNull(r("Obs")), "a blank text is not written")
    End Sub

    <Fact>
    Sub MovimentoDeEstoqueIncluidoEAlterado()
        Movimento("V1", #3/2/2024#, 10, 2.5)
        Dim id = CInt(Ler("SELECT ID FROM ES_PRODUTO").Rows(0)(0))
        Dim alterar As New AlterarES_PRODUTOBo With {._ES_PRODUTO = New ES_PRODUTO With {.ID = id, .Quant = 5}}
        Assert.True(alterar.AlterarES_PRODUTO())
        Dim r = Ler("SELECT * FROM ES_PRODUTO").Rows(0)
        Assert.Equal(5.0, CDbl(r("Quant")))
        ' Members left blank keep what was stored.
        Assert.Equal("PRODUTO 10", r("NProd"))
        Assert.Equal(2.5, CDbl(r("VUn1")))
    End Sub

    <Fact>
    Sub AlterarMovimentoQueNaoExisteFalha()
        Dim alterar As New AlterarES_PRODUTOBo With {._ES_PRODUTO = New ES_PRODUTO With {.ID = 99, .Quant = 5}}
        Assert.Throws(Of AlterarES_PRODUTOExceptions)(Function() alterar.AlterarES_PRODUTO())
    End Sub

    <Fact>
    Sub ItemDoPontoDeVendaGravado()
        Dim item As New TMP_POS With {.Doc = "P1", .CProd = 4, .NProd = "CAFE", .Quant = 1, .VTot = 9.9, .Cid = "CAIXA1"}
        Assert.True(New AdicionarProdutosTMP_POSBo With {._ES_PRODUTO = item}.AdicionarProdutosTMP_POS())
        Dim r = Ler("SELECT * FROM TMP_POS").Rows(0)
        Assert.Equal("CAFE", r("NProd"))
        Assert.Equal("CAIXA1", r("Cid"))
        Assert.True(CInt(r("ID")) > 0, "the table numbers the item")
    End Sub

    <Fact>
    Sub ParcelasGravadas()
        For i = 1 To 2
            Dim p As New PARCELA With {.Doc = "V1", .DVenc = #4/2/2024#.AddMonths(i - 1), .Valor = 50, .Origem = "VENDA"}
            Assert.True(New AdicionarParcelasBo With {._Parcela = p}.AdicionarParcelas())
        Next
        Dim t = Ler("SELECT * FROM PARCELA ORDER BY DVenc")
        Assert.Equal(2, t.Rows.Count)
        Assert.Equal(#5/2/2024#, CDate(t.Rows(1)("DVenc")))
        Assert.Equal(50.0, CDbl(t.Rows(1)("Valor")))
    End Sub

    <Fact>
    Sub PartilhaDeICMSGravada()
        Assert.True(New AdicionarPartilhaICMSBo().AdicionarPartilhaICMS("MT", "SP", "F", True))
        Dim r = Ler("SELECT * FROM PARTILHA_ICMS").Rows(0)
        Assert.Equal("MT", r("UFOrigem"))
        Assert.Equal("SP", r("UFDestino"))
        Assert.True(CBool(r("Aplicar")))
    End Sub

    <Fact>
    Sub SolicitacaoNumeradaEAlterada()
        Dim bo As New AdicionarSolicitBo
        Assert.True(bo.AdicionarSolicit(3, "JOAO", "", "DESCONTO", "pede 10%", "", "V1", False, "CAIXA1"))
        Assert.True(bo.AdicionarSolicit(3, "JOAO", "", "DESCONTO", "pede 5%", "", "V2", False, "CAIXA1"))
        Assert.Equal("2", bo._UltimoControle)
        Assert.True(New AlterarSolicitBo().AlterarSolicit("CO000002", "LIBERADO", True, nusuario:="MARIA"))
        Dim t = Ler("SELECT * FROM SOLICIT ORDER BY Controle")
        Assert.Equal("CO000001", t.Rows(0)("Controle"))
        Assert.False(CBool(t.Rows(0)("Status")))
        Assert.Equal("LIBERADO", t.Rows(1)("TipoRecado"))
        Assert.True(CBool(t.Rows(1)("Status")))
        Assert.Equal("MARIA", t.Rows(1)("NUsuario"))
        Assert.Equal("pede 5%", t.Rows(1)("Recado"))
        Assert.Throws(Of AlterarSolicitExceptions)(Function() New AlterarSolicitBo().AlterarSolicit("CO000009", "X", True))
    End Sub

    <Fact>
    Sub NumeracaoDaNFe()
        Dim bo As New ObterUltimaNFeBo
        Assert.False(bo.TabelaExiste(), "missing at first, so created")
        Assert.True(bo.TabelaExiste())
        Assert.False(bo.DefinirNumeroSequencia())
        Assert.True(bo.AdicionaNumeradoresAtabela(3, 100))
        Assert.True(bo.DefinirNumeroSequencia())
        Assert.Equal(102, bo.ultimoDoc)
        Assert.True(bo.UltimoNumeradorDisponivel())
        Assert.Equal(100, bo.ultimoDoc)
        Assert.True(New AlterarSituacaoUltimoNumeroUsadoNFeBo().AlterarSituacaoUltimoNumeroUsadoNFe("100", 1))
        Assert.True(bo.UltimoNumeradorDisponivel())
        Assert.Equal(101, bo.ultimoDoc)
        Assert.True(bo.ExcluirUltimoNumeroNR("102"))
        Assert.False(bo.ExcluirUltimoNumeroNR("102"))
        Assert.Equal({100, 101}, bo.RelacionaTodasNotasFiscais().Rows.Cast(Of DataRow).Select(Function(r) CInt(r("Numero"))))
        Assert.Equal(101, bo.ObterUltimaNFe())
    End Sub

    <Fact>
    Sub NumeracaoDaNFeSemTabelaOuNumero()
        Assert.Throws(Of ObterUltimaNFeExceptions)(Function() New ObterUltimaNFeBo().ObterUltimaNFe())
        Dim bo As New ObterUltimaNFeBo
        bo.TabelaExiste()
        Assert.Equal(1, bo.ObterUltimaNFe())
        Assert.Throws(Of AlterarSituacaoUltimoNumeroUsadoNFeException)(Function() New AlterarSituacaoUltimoNumeroUsadoNFeBo().AlterarSituacaoUltimoNumeroUsadoNFe("7", 1))
    End Sub

    <Fact>
    Sub NumeracaoDaNFCe()
        Dim bo As New ObterUltimaNFCeBo
        bo.TabelaExiste()
        Assert.True(bo.AdicionaNumeradoresAtabela())
        Assert.True(bo.AdicionaNumeradoresAtabela(2))
        Assert.Equal(12, bo.RelacionaTodasNotasFiscais().Rows.Count)
        Assert.True(New AlterarSituacaoUltimoNumeroUsadoNFCeBo().AlterarSituacaoUltimoNumeroUsadoNFCe("1", 1))
        Assert.True(bo.ModificoStatusUltimoNUmeroNF("2", 1))
        Assert.True(bo.UltimoNumeradorDisponivel())
        Assert.Equal(3, bo.ultimoDoc)
        ComandoSimples.Executar("UPDATE CONTROLE_NFCE SET Status = 2")
        Assert.False(bo.UltimoNumeradorDisponivel(), "none is free")
        Assert.Equal(0, bo.ultimoDoc)
        Assert.Equal(13, bo.ObterUltimaNFCe())
    End Sub

    <Fact>
    Sub NumeracaoDoCTe()
        Dim bo As New AdicionarNumeradoresCTEBo
        Assert.True(bo.AdicionarNumeradoresCTE(3))
        Assert.True(bo.AdicionarNumeradoresCTE(2))
        Assert.True(bo.AdicionarNumeradoresCTE(1, 50))
        Assert.Equal({1, 2, 3, 4, 5, 50}, Ler("SELECT Numero FROM CONTROLE_CTE ORDER BY Numero").Rows.Cast(Of DataRow).Select(Function(r) CInt(r(0))))
    End Sub

    Private Shared Function Docs(t As DataTable, Optional coluna As String = "Doc") As String
        Return String.Join(",", t.Rows.Cast(Of DataRow).Select(Function(r) r(coluna).ToString))
    End Function

    <Fact>
    Sub DocumentosListadosComFiltro()
        Venda("V1", #3/1/2024#, "ANA", 10)
        Venda("P1", #3/5/2024#, "ANA MARIA", 20, origem:="PEDIDO")
        Venda("V2", #3/5/2024#, "BRUNO", 30, desab:=True, nfe:=True)
        Dim bo As New ObterRelacaoDocumentosBo
        Assert.Equal("P1,V1", Docs(bo.ObterRelacaoDocumentos(sParametro:="ana")))
        Assert.Equal("V1", Docs(bo.ObterRelacaoDocumentos(Tipo:="VENDA", Vercanceladas:="N")))
        Assert.Equal("V2,P1", Docs(bo.ObterRelacaoDocumentos(dInicio:=#3/2/2024#, dTFim:=#3/5/2024#)))
        Assert.Equal("V2", Docs(bo.ObterRelacaoDocumentos(fiscal:=True)))
    End Sub

    <Fact>
    Sub FaturasListadasComFiltro()
        ComandoSimples.Executar("INSERT INTO COI (CCoi, NCoi, NFE, Diverso, Transf) VALUES (1, 'VENDA NF-E', 55, @p0, @p1)", False, False)
        ComandoSimples.Executar("INSERT INTO COI (CCoi, NCoi, NFE, Diverso, Transf) VALUES (2, 'VENDA NFC-E', 65, @p0, @p1)", False, False)
        Venda("N1", #3/1/2024#, "ANA", 10, nfe:=True, ccoi:=1)
        Venda("C1", #3/2/2024#, "BRUNO", 20, nfe:=True, ccoi:=2)
        Venda("V1", #3/3/2024#, "ANA MARIA", 30, ccoi:=1)
        Venda("X1", #3/4/2024#, "ANA", 40, desab:=True, ccoi:=1)
        Venda("P1", #3/5/2024#, "ANA", 50, origem:="PEDIDO", ccoi:=1)
        Dim bo As New ObterRelacaoFaturaBo
        Assert.Equal("V1,C1,N1", Docs(bo.ObterRelacaoFatura()))
        Assert.Equal("N1", Docs(bo.ObterRelacaoFatura(ObterRelacaoFaturaBo.TipoDoc.NFe)))
        Assert.Equal("C1", Docs(bo.ObterRelacaoFatura(ObterRelacaoFaturaBo.TipoDoc.NFCe)))
        Assert.Equal("P1,X1,V1", Docs(bo.ObterRelacaoFatura(ObterRelacaoFaturaBo.TipoDoc.NaoFiscal, VerCanceladas:=ObterRelacaoFaturaBo.Canceladas.Todos)))
        Assert.Equal("P1", Docs(bo.ObterRelacaoFatura(ObterRelacaoFaturaBo.TipoDoc.Pedido)))
        Assert.Equal("V1,N1", Docs(bo.ObterRelacaoFatura(sParametro:="ana")))
        Assert.Equal("N1", Docs(bo.ObterRelacaoFatura(sParametro:="ANA", likes:=False)))
        Assert.Equal("C1", Docs(bo.ObterRelacaoFatura(oQue:=ObterRelacaoFaturaBo.oQueBuscar.NCOI, sParametro:="NFC")))
    End Sub

    <Fact>
    Sub FaturaQueFalhaEReportadaSemRepetir()
        Dim consulta = Task.Run(Sub() Call New ObterRelacaoFaturaBo().ObterRelacaoFatura(naOrdemde:="SemColuna"))
        Dim ex = Assert.Throws(Of AggregateException)(Function() consulta.Wait(10000))
        Assert.IsType(Of ObterRelacaoFaturaExceptions)(ex.InnerException)
    End Sub

    <Fact>
    Sub OrdensAbertasDoClientePeloCodigo()
        ComandoSimples.Executar("INSERT INTO CLIFOR (CCliFor, NCliFor) VALUES (7, 'ANA')")
        ComandoSimples.Executar("INSERT INTO TMP_DOS (Doc, NCliFor, DEmis) VALUES ('OS1', 'ANA', @p0)", #3/1/2024#)
        ComandoSimples.Executar("INSERT INTO TMP_DOS (Doc, NCliFor, DEmis) VALUES ('OS2', 'ANA MARIA', @p0)", #3/1/2024#)
        Assert.Equal("OS1", Docs(New ObterRelacaoFaturaBo().ObterRelacaoFatura(OSA:=True, sParametro:="7")))
    End Sub

    <Fact>
    Sub ProdutosDoDocumentoListadosComFiltro()
        ComandoSimples.Executar("INSERT INTO PRODUTO (CProd, CGru) VALUES (10, 1)")
        ComandoSimples.Executar("INSERT INTO PRODUTO (CProd, CGru) VALUES (20, 2)")
        Venda("V1", #3/2/2024#, "ANA", 10, nfe:=True)
        Movimento("V1", #3/2/2024#, 10, 2.5)
        Movimento("V1", #3/2/2024#, 20, 3)
        Movimento("E1", #3/1/2024#, 10, 1.5, tipo:="E")
        Dim bo As New ObterRelacaoProdutosDocumentoBo
        Assert.Equal("10,20", Docs(bo.ObterRelacaoProdutosDocumentos("V1"), "CProd"))
        Assert.Equal("V1,E1", Docs(bo.ObterRelacaoProdutosDocumentos(CGru:=1)))
        Assert.Equal("E1", Docs(bo.ObterRelacaoProdutosDocumentos(CGru:=1, _tipoES:="E")))
        Assert.Equal("V1,V1", Docs(bo.ObterRelacaoProdutosDocumentos(NotasRef:=True)))
    End Sub

    <Fact>
    Sub UltimosValoresDoProduto()
        Movimento("V1", #3/1/2024#, 10, 2.0, cliente:=7)
        Movimento("V2", #3/3/2024#, 10, 2.2, cliente:=8)
        Movimento("V3", #3/5/2024#, 10, 2.4, cliente:=7)
        Movimento("E1", #3/6/2024#, 10, 1.0, tipo:="E")
        Movimento("V4", #3/7/2024#, 20, 9)
        Dim bo As New ObterUltimosValoresNegociadosProdutoBo
        Assert.Equal("V3,V2", Docs(bo.ObterUltimosValoresNegociadosProduto(10, 2)))
        Assert.Equal("V3,V1", Docs(bo.ObterUltimosValoresNegociadosProduto(10, 4, 7)))
    End Sub

    <Fact>
    Sub VendasDiaADiaDoMes()
        Dim primeiro = New Date(Today.Year, Today.Month, 1)
        Venda("V1", primeiro, "ANA", 10)
        Venda("V2", primeiro, "BRUNO", 15)
        Venda("V3", primeiro.AddDays(1), "ANA", 5)
        Venda("X1", primeiro, "ANA", 99, desab:=True)
        Venda("P1", primeiro, "ANA", 7, origem:="PEDIDO")
        Venda("A1", primeiro.AddDays(-1), "ANA", 8)
        Dim t = New ObterVendasDiaaDiaBol().ObterVendasDiaaDiaMes().Tables(0)
        Assert.Equal(2, t.Rows.Count)
        Assert.Equal(primeiro, CDate(t.Rows(0)("DATA")))
        Assert.Equal(2, CInt(t.Rows(0)("QUANT")))
        Assert.Equal(25.0, CDbl(t.Rows(0)("TOTAL")))
        Assert.Equal(5.0, CDbl(t.Rows(1)("TOTAL")))
    End Sub

End Class
