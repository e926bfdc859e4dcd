Imports Xunit
Imports Key.Entidades
Imports Loguin.DAL

''' <summary>Cadastro, Compras and Key jobs through their Bo classes, each test on a fresh database.</summary>
Public Class CadastroKeyTests
    Implements IDisposable

    Private ReadOnly banco As New BancoDeTeste

    Public Sub Dispose() Implements IDisposable.Dispose
        banco.Dispose()
    End Sub

    <Fact>
    Sub AnpIsAdded()
        Assert.True(New Cadastro.BLL.AdicionarANPBo().AdicionarANP("210203001", "GLP"))
        Assert.Equal("GLP", Ler("SELECT NANP FROM ANP WHERE CANP='210203001'").Rows(0)(0))
    End Sub

    <Fact>
    Sub CestCostCentreAndClientAreDeletedByTheirCodeOnly()
        Gravar("INSERT INTO CEST (codigo_tbc) VALUES (1)", "INSERT INTO CEST (codigo_tbc) VALUES (2)",
               "INSERT INTO CX_CCUSTO (CCusto, NCusto) VALUES (1, 'A')", "INSERT INTO CX_CCUSTO (CCusto, NCusto) VALUES (2, 'B')",
               "INSERT INTO CLIFOR (CCliFor, NCliFor) VALUES (1, 'A')", "INSERT INTO CLIFOR (CCliFor, NCliFor) VALUES (2, 'B')")
        Assert.True(New Cadastro.BLL.ExcluirCestBo().ExcluirCest(1))
        Assert.True(New Cadastro.BLL.ExcluirCentroDeCustosBo With {._CX_CUSTO = New CX_CUSTO With {.CCusto = 1}}.ExcluirCentroDeCustos())
        Assert.True(New Cadastro.BLL.ExcluirClienteBo With {._Pessoa = New Pessoa With {.IdClifor = 1}}.ExcluirCliente())
        Assert.Equal(2, Ler("SELECT codigo_tbc FROM CEST").Rows(0)(0))
        Assert.Equal(2, Ler("SELECT CCusto FROM CX_CCUSTO").Rows(0)(0))
        Assert.Equal(2, Ler("SELECT CCliFor FROM CLIFOR").Rows(0)(0))
    End Sub

    <Fact>
    Sub ClientPhonesAndEmailsAreThoseOfTheClient()
        Gravar("INSERT INTO CLI_FONE (CCliFor, Fone, Contato) VALUES (7, '1133334444', 'ANA')",
               "INSERT INTO CLI_FONE (CCliFor, Fone, Contato) VALUES (8, '2122223333', 'RUI')",
               "INSERT INTO CLI_EMAIL (CCliFor, Email) VALUES (7, 'ana@cliente.example')",
               "INSERT INTO CLI_EMAIL (CCliFor, Email) VALUES (8, 'rui@cliente.example')")
        Dim fones = New Cadastro.BLL.ObterRelacaoTelefonesClienteBo With {._clifor = New Pessoa With {.IdClifor = 7}}.ObterRelacaoTelefonesCliente()
        Assert.Equal("ANA", Assert.Single(fones).Contato)
        Dim tabela = New Cadastro.BLL.ObterRelacaoTelefonesClienteBo().ObterRelacaoTelefonesCliente(7, "", "", "")
        Assert.Equal("1133334444", Assert.Single(tabela.Rows)("Fone"))
        Dim emails = New Cadastro.BLL.ObterRelacaoEmailsClienteBo().ObterRelacaoEmailsCliente(7, "", "", "")
        Assert.Equal("ana@cliente.example", Assert.Single(emails.Rows)("Email"))
    End Sub

    <Fact>
    Sub ProductXmlLinksAreAddedAlteredListedAndDeleted()
        Dim link As New PRODUTO_XML With {.CProd = 10, .CCliFor = 3, .cProdXML = "F-99", .xProd = "PARAFUSO"}
        Assert.True(New Cadastro.BLL.AdicionarProdXMLBo With {._prod_XML = link}.AdicionarProdXML())
        link = Assert.Single(New Cadastro.BLL.ObterRelacaoProdXMLBo().ObterRelacaoProdXML())
        link.cProdXML = "F-100"
        Assert.True(New Cadastro.BLL.AlterarProdXMLBo With {._prod_XML = link}.AlterarProdXML())
        Assert.Equal("F-100", Assert.Single(New Cadastro.BLL.ObterRelacaoProdXMLBo().ObterRelacaoProdXML()).cProdXML)
        Assert.True(New Cadastro.BLL.ExcluirProdXMLBo With {._prod_XML = link}.ExcluirProgXML())
        Assert.Empty(New Cadastro.BLL.ObterRelacaoProdXMLBo().ObterRelacaoProdXML())
    End Sub

    <Fact>
    Sub ClientVehiclesAreAddedAlteredListedAndDeleted()
        Dim carro As New VeiculosCliente With {.CCliFor = 5, .Placa = "ABC1D23", .Marca = "FIAT", .Modelo = "UNO", .Ano = 2010, .Cor = "BRANCO"}
        Assert.True(New Cadastro.BLL.AdicionarVeiculoClienteBo With {._veiculo = carro}.AdicionarVeiculoCliente())
        carro = Assert.Single(New Cadastro.BLL.ObterVeiculosClienteBo().ObterVeiculosCliente())
        carro.Cor = "PRETO"
        Assert.True(New Cadastro.BLL.AlterarVeiculoClienteBo With {._veiculo = carro}.AlterarVeiculoCliente())
        Assert.Equal("PRETO", Assert.Single(New Cadastro.BLL.ObterVeiculosClienteBo().ObterVeiculosCliente()).Cor)
        Assert.True(New Cadastro.BLL.ExcluirVeiculoClienteBo With {._veiculo = carro}.ExcluirVeiculoCliente())
        Assert.Empty(New Cadastro.BLL.ObterVeiculosClienteBo().ObterVeiculosCliente())
    End Sub

    <Fact>
    Sub ProductUpdateWritesFilledMembersAndLeavesBlankOnesAsTheyAre()
        Gravar("INSERT INTO PRODUTO (CProd, NProd, Marca, Fisico, Obs) VALUES (1, 'VELHO', 'ACME', 5, 'NOTA')")
        Dim dao As New Cadastro.DAL.AlterarProdutoDao With {._PRODUTO = New PRODUTO With {.CProd = 1, .NProd = " NOVO ", .Marca = "   ", .Fisico = 0}}
        Assert.True(dao.AlterarProduto())
        Dim r = Ler("SELECT NProd, Marca, Fisico, Obs FROM PRODUTO WHERE CProd=1").Rows(0)
        Assert.Equal({"NOVO", "ACME", "0", "NOTA"}, {r(0).ToString, r(1).ToString, r(2).ToString, r(3).ToString})
    End Sub

    <Fact>
    Sub IbgeCodeAndCityListComeFromTheCityTable()
        Gravar("INSERT INTO CLI_IBGE (CUF, NUF, Estado, CCid, NCid) VALUES ('35', 'SP', 'SAO PAULO', '3550308', 'SAO PAULO')",
               "INSERT INTO CLI_IBGE (CUF, NUF, Estado, CCid, NCid) VALUES ('35', 'SP', 'SAO PAULO', '3509502', 'CAMPINAS')",
               "INSERT INTO CLI_IBGE (CUF, NUF, Estado, CCid, NCid) VALUES ('33', 'RJ', 'RIO DE JANEIRO', '3304557', 'RIO DE JANEIRO')")
        Dim bo As New Cadastro.BLL.ObterCodigoIBGEBo
        Assert.Equal("3509502", bo.ObterCodigoIBGE("SP", "CAMPINAS", "").CCid)
        Assert.Null(bo.ObterCodigoIBGE("RJ", "CAMPINAS", ""))
        Using caixa As New Windows.Forms.TextBox
            Dim cidades As New Cadastro.BLL.ObterRelacaoCidadesBo
            cidades.ObterRelacaoCidades(caixa, "SP")
            Assert.Equal({"CAMPINAS", "SAO PAULO"}, caixa.AutoCompleteCustomSource.Cast(Of String)())
            cidades.ObterRelacaoEstados(caixa)
            Assert.Equal({"RJ", "SP"}, caixa.AutoCompleteCustomSource.Cast(Of String)())
            Assert.Equal(Windows.Forms.AutoCompleteSource.CustomSource, caixa.AutoCompleteSource)
        End Using
    End Sub

    <Fact>
    Sub QuickClientAddIsRefusedForACodeInUse()
        Dim bo As New Cadastro.BLL.AdicionarClienteResumidoBo
        Assert.True(bo.AdicionarClienteResumido(1, "EMPRESA LTDA", "123", True, "11222333000181", "01001000", "SAO PAULO", "SE", "SP",
                                                "3550308", "RUA A", "a@empresa.example", "EMPRESA", "CLI", False))
        Assert.True(bo.AdicionarClienteResumido(2, "VENDEDOR", "", False, "", "", "", "", "SP", "", "", "", "VENDEDOR", "FUN", True))
        Dim r = Ler("SELECT Pessoa, Cgc, NCID, Tipo, Venda FROM CLIFOR ORDER BY CCliFor").Rows
        Assert.Equal({"J", "11222333000181", "3550308", "CLI"}, r(0).ItemArray.Take(4).Select(Function(v) v.ToString))
        Assert.Equal({"F", "FUN"}, {r(1)("Pessoa").ToString, r(1)("Tipo").ToString})
        Assert.Equal({False, True}, {CBool(r(0)("Venda")), CBool(r(1)("Venda"))})
        Assert.Throws(Of Cadastro.BLL.AdicionarClienteResumidoExceptions)(
            Function() bo.AdicionarClienteResumido(1, "OUTRA", "", False, "", "", "", "", "", "", "", "", "", "CLI", False))
    End Sub

    <Fact>
    Sub FreightIsAddedWithUnsetDatesLeftEmpty()
        Assert.True(New Compras.BLL.AdicionarFreteBo().AdicionarFrete("CT-1", "4", "NF 10", "TRANSPORTES", 150.5, "10", "ENTRADA",
                                                                     New Date(2024, 3, 2)))
        Dim r = Ler("SELECT CONH, VALOR, DEMIS, DCONV FROM FRETE").Rows(0)
        Assert.Equal({"CT-1", "150.5"}, {r("CONH").ToString, CDbl(r("VALOR")).ToString(Globalization.CultureInfo.InvariantCulture)})
        Assert.Equal(New Date(2024, 3, 2), CDate(r("DEMIS")))
        Assert.True(IsDBNull(r("DCONV")))
    End Sub

    <Fact>
    Sub MdfeAndPurchaseListsAreFiltered()
        Gravar("INSERT INTO DFe (DMov, chave_acesso, EMITENTE) VALUES ('2024-03-02', '35240311222333000181550010000000101000000101', 'ALFA')",
               "INSERT INTO DFe (DMov, chave_acesso, EMITENTE) VALUES ('2024-03-03', '35240399888777000166550010000000201000000201', 'BETA')",
               "INSERT INTO CLIFOR (CCliFor, NCliFor) VALUES (1, 'ALFA'), (2, 'BETA')",
               "INSERT INTO COI (CCoi, NCoi) VALUES (1, 'COMPRA')",
               "INSERT INTO ENTRADA (CCliFor, CCOI, Doc, NResp) VALUES (1, 1, '100', 'ANA'), (2, 1, '200', 'RUI')")
        Dim dfe = New Compras.DAL.ObterMDFeDao().ObterMDFe(Emitente:="BET")
        Assert.Equal("BETA", Assert.Single(dfe.Rows)("EMITENTE"))
        Gravar("UPDATE DFe SET Serie = '1' WHERE EMITENTE = 'ALFA'")
        dfe = New Compras.DAL.ObterMDFeDao().ObterMDFe(nSerie:="1", Canceladas:=1)
        Assert.Equal("ALFA", Assert.Single(dfe.Rows)("EMITENTE"))
        Dim compras = New Compras.DAL.ObterRelacaoComprasDao().ObterRelacaoCompras(sParametro:="ALF")
        Assert.Equal("100", Assert.Single(compras.Rows)("Doc"))
        compras = New Compras.DAL.ObterRelacaoComprasDao().ObterRelacaoCompras(_responsavel:="RUI")
        Assert.Equal("200", Assert.Single(compras.Rows)("Doc"))
    End Sub

    <Fact>
    Sub CompanySystemKeysAndPermissionsAreWrittenAndRead()
        Dim empresa As New Key.BLL.IncluirKey_EmpresaBo
        Assert.True(empresa.IncluirKey_Empresa("EMPRESA LTDA", "EMPRESA", "RUA A", "SE", "SAO PAULO", "SP", "01001000", "1133334444",
                                               "11222333000181", "123", "3550308"))
        Assert.True(empresa.IncluirKey_Empresa("EMPRESA SA", "EMPRESA", "RUA B", "SE", "SAO PAULO", "SP", "01001000", "1133334444",
                                               "11222333000181", "123", "3550308", True, "3"))
        Assert.Equal({"EMPRESA SA", "RUA B", "3", "1"}, Ler("SELECT NEmpr, [End], CRT, CEmpr FROM KEY_EMPRESA").Rows.Cast(Of DataRow).
                     Single().ItemArray.Select(Function(v) v.ToString))

        Assert.True(New Key.BLL.IncluirKey_SysBo().IncluirKey_Sys(1208, "IP", "10.0.0.1", False))
        Dim sys As New Key.BLL.AlterarValorKey_SysBo
        Assert.True(sys.AlterarValorKey_Sys("127.0.0.1", "1208", ""))
        Assert.True(sys.AlterarValorKey_Sys(3306, 1209, ""))
        Dim config = New Key.BLL.ObterValorChaveConfigBo().ObterDadosChave("", "")
        Dim vista As New DataView(config) With {.RowFilter = "CHAVE = 1208"}
        Assert.Equal({"127.0.0.1", "3306"}, config.Rows.Cast(Of DataRow).Select(Function(r) r("Dados").ToString))
        Assert.Equal("127.0.0.1", vista(0).Row("Dados"))
        Assert.Equal("3306", Assert.Single(New Key.BLL.ObterValorChaveConfigBo().ObterDadosChave("1209", "").Rows)("Dados"))

        Assert.True(New Key.BLL.IncluirKey_PERMISBo().IncluirKey_PERMIS(4, 1, "X", True))
        Assert.Equal(4, Assert.Single(New PermissaoDao().ObterPermissaoUsuario(1).Rows)("CModulo"))

        Gravar("INSERT INTO KEY_USUARIO (CUsuario, NUsuario) VALUES (1, 'ADM')")
        Assert.True(New Key.BLL.AlterarCaminhoDadosKey_UsuarioBo().AlterarCaminhoDadosKey_Usuario("C:\JOIN\DADOS\EMPRESA.mdb"))
        Assert.Equal("C:\JOIN\DADOS\EMPRESA.mdb", Ler("SELECT BANCO FROM KEY_USUARIO").Rows(0)(0))
    End Sub

    <Fact>
    Sub RegistrationRecordIsStoredAndItsKeyCountsAsUsed()
        Dim bo As New Key.BLL.IncluiChaveRegistroBo
        Assert.False(bo.VerificaSeaGUIJafoiUSADA("CHAVE1nw"))
        Assert.True(bo.IncluirChaveDeRegistroBo("ATIVO*", "CHAVE1nw", "40*", "VENC*", "CAD*", "CGC*"))
        Assert.True(bo.VerificaSeaGUIJafoiUSADA("CHAVE1nw"))
        Dim r = Assert.Single(New Key.BLL.ObterDadosChaveBo().ObterDadosChave().Rows)
        Assert.Equal({"ATIVO*", "CGC*"}, {r("Ativo").ToString, r("001").ToString})
    End Sub

    <Fact>
    Sub ColumnIsAddedOnceAndAddingItAgainThrows()
        Dim bo As New Key.BLL.QueryCriarOuAltearCamposBo
        Assert.True(bo.CriarouAlterarCamposQuery("ALTER TABLE CX_CONTA ADD COLUMN Extra Text(15)"))
        Assert.Equal(0, Ler("SELECT Extra FROM CX_CONTA").Rows.Count)
        Assert.ThrowsAny(Of Exception)(Function() bo.CriarouAlterarCamposQuery("ALTER TABLE CX_CONTA ADD COLUMN Extra Text(15)"))
    End Sub

    <Fact>
    Sub LicenceSiteThatCannotBeReachedRefusesEveryCall()
        Key.DAL.AdicionarEmpresaSiteDao.UrlSite = "http://127.0.0.1:9/"
        Dim site As New Key.BLL.AdicionarEmpresa_SiteBo
        Assert.False(site.BLLCadastraCliente("1", "11222333000181", "RUA A", "SAO PAULO", "SE", "SP", "EMPRESA", "1133334444", "SR", "01/01/2024", "0"))
        Assert.False(site.BLLCadastrarChave("11222333000181", "01/02/2024", "0", "0", "40", ""))
        Assert.Equal("", site.Gerar("11222333000181", "1", True, "EMPRESA", "RUA A", "SE", "SP", "SAO PAULO", "1133334444"))
    End Sub
End Class
