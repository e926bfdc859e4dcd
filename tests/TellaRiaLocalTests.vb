Imports Xunit
Imports Key.Entidades
Imports Loguin.DAL
Imports TellaRia

''' <summary>
''' TellaRia's jobs on the local database, through Sinc as the sync uses them, each on a fresh
''' database made from the schema.
''' </summary>
Public Class TellaRiaLocalTests
    Implements IDisposable
    Private ReadOnly banco As New BancoDeTeste
    Private ReadOnly sinc As Sinc

    Public Sub New()
        sinc = New Sinc With {.usuario = New Loguin.Entidades.Key_Usuario With {.CUsuario = 1, .NUsuario = "ADM", .CCLifor = 9},
                              .sngCliforCX = "9", .idCliforPadrao = 9, .nomePessoaPadrao = "EMPRESA"}
        Gravar("INSERT INTO CLIFOR (CCliFor, NCliFor) VALUES (5, 'CLIENTE A')")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        banco.Dispose()
    End Sub

    Private Shared Sub Titulo(tabela As String, id As Integer, saldo As Double)
        Gravar("INSERT INTO " & tabela & " (ID, CCliFor, NCliFor, Doc, Origem2, CConta, DEmis, DVenc, Valor, Saldo, Obs1, COutro, CVend, CCusto) " &
               "VALUES (" & id & ", 5, 'CLIENTE A', 'NF-" & id & "', NULL, 10, #01/10/2024#, #02/10/2024#, " & saldo & ", " & saldo & ", '', 0, 0, 0)")
    End Sub

    ''' <summary>The app's settlements as the MySQL queue hands them over.</summary>
    Private Shared Function Baixas(ParamArray linhas()() As Object) As DataTable
        Dim t As New DataTable
        For Each c In {"id_areceber", "forma_rec", "data", "valor", "desc", "juros", "conta", "banco", "dcomp", "ccusto", "ncusto"}
            t.Columns.Add(c, If(c = "id_areceber", GetType(Integer), GetType(String)))
        Next
        For Each l In linhas
            t.Rows.Add(l(0), l(1), "2024-03-05", l(2), "0", "0", "", "", "", "0", "")
        Next
        Return t
    End Function

    Private Shared Function Um(sql As String) As DataRow
        Dim t = Ler(sql)
        Assert.Equal(1, t.Rows.Count)
        Return t.Rows(0)
    End Function

    <Fact>
    Sub ReceivablePaidInCashIsSettledInFull()
        Titulo("ARECEBER", 1, 150)
        ' A settlement that fails (here on a blank date) stops the batch, so its queue is kept.
        Dim falha = Baixas({1, "CAIXA", "150"})
        falha.Rows(0)("data") = ""
        sinc.Baixar_Contas_AReceber(falha)
        Assert.False(sinc.chegouaoFimdoFluxo)
        sinc.Baixar_Contas_AReceber(Baixas({1, "CAIXA", "150"}))
        Assert.True(sinc.chegouaoFimdoFluxo)
        Assert.True(sinc.baixoucontaareceber)
        Assert.Equal(0, Ler("SELECT * FROM ARECEBER").Rows.Count)
        Dim rec = Um("SELECT Doc, Recebido, CCliFor, TDoc FROM CX_RECEBIDAS")
        Assert.Equal("NF-1", rec("Doc"))
        Assert.Equal(150.0, rec("Recebido"))
        Assert.Equal("DIN", rec("TDoc"))
        Dim cx = Um("SELECT Tipo, Natu, Credito, CDestino FROM CX_CAIXA")
        Assert.Equal("CAIXA", cx("Tipo"))
        Assert.Equal("C", cx("Natu"))
        Assert.Equal(150.0, cx("Credito"))
        Assert.Equal(9, CInt(cx("CDestino")))
    End Sub

    <Fact>
    Sub ReceivablePaidIntoTheSafeInPartLeavesTheRestOpen()
        Titulo("ARECEBER", 2, 150)
        sinc.Baixar_Contas_AReceber(Baixas({2, "DINHEIRO COFRE", "100"}))
        Assert.Equal(50.0, Um("SELECT Saldo FROM ARECEBER WHERE ID = 2")("Saldo"))
        Assert.Equal(100.0, Um("SELECT Recebido FROM CX_RECEBIDAS")("Recebido"))
        Dim cofre = Um("SELECT DC, Valor, Origem2, NCliFor FROM CX_COFRE")
        Assert.Equal("C", cofre("DC"))
        Assert.Equal(100.0, cofre("Valor"))
        Assert.Equal("NF-2", cofre("Origem2"))
        Dim cx = Um("SELECT Tipo, Natu, Credito FROM CX_CAIXA")
        Assert.Equal("COFRE", cx("Tipo"))
        Assert.Equal("C", cx("Natu"))
        Assert.Equal(100.0, cx("Credito"))
    End Sub

    <Fact>
    Sub ReceivablePaidByPixPostsABankMovementOnTheAccountNamed()
        Gravar("INSERT INTO BCO (CBco, NBco, CCor, digCC) VALUES (3, 'BANCO', '12345', '6')")
        Titulo("ARECEBER", 3, 150)
        Dim app = Baixas({3, "PIX/TRANSFERÊNCIA", "150"})
        app.Rows(0)("conta") = "12345-6"
        sinc.Baixar_Contas_AReceber(app)
        Assert.Equal(0, Ler("SELECT * FROM ARECEBER").Rows.Count)
        Assert.Equal("BCO", Um("SELECT TDoc FROM CX_RECEBIDAS")("TDoc"))
        Dim bco = Um("SELECT CBco, Natu, Credito, Doc, COrigem FROM CX_BANCO")
        Assert.Equal(3, CInt(bco("CBco")))
        Assert.Equal("C", bco("Natu"))
        Assert.Equal(150.0, bco("Credito"))
        Assert.Equal(5, CInt(bco("COrigem")))
        Assert.Equal("BANCO", Um("SELECT Tipo FROM CX_CAIXA")("Tipo"))
    End Sub

    <Fact>
    Sub PermutaSettlementDrawsAPermutaNumber()
        Titulo("ARECEBER", 4, 80)
        sinc.Baixar_Contas_AReceber(Baixas({4, "PERMUTA", "80"}))
        Assert.StartsWith("PT", Um("SELECT Origem2 FROM CX_RECEBIDAS")("Origem2").ToString)
        Assert.Equal("PERMUTA", Um("SELECT Forma FROM CX_CAIXA")("Forma"))
    End Sub

    <Fact>
    Sub PayablePaidInCashIsSettledInFull()
        Titulo("APAGAR", 7, 80)
        Dim falha = Baixas({7, "CAIXA", "80"})
        falha.Rows(0)("data") = ""
        sinc.Baixar_Contas_Apagar(falha)
        Assert.False(sinc.chegouaoFimdoFluxo)
        sinc.Baixar_Contas_Apagar(Baixas({7, "CAIXA", "80"}))
        Assert.True(sinc.baixoucontaapagar)
        Assert.Equal(0, Ler("SELECT * FROM APAGAR").Rows.Count)
        Dim pg = Um("SELECT Doc, Pago, TPgto FROM CX_PAGAS")
        Assert.Equal("NF-7", pg("Doc"))
        Assert.Equal(80.0, pg("Pago"))
        Dim cx = Um("SELECT Tipo, Natu, Debito, CDestino FROM CX_CAIXA")
        Assert.Equal("CAIXA", cx("Tipo"))
        Assert.Equal("D", cx("Natu"))
        Assert.Equal(80.0, cx("Debito"))
        Assert.Equal(5, CInt(cx("CDestino")))
    End Sub

    <Fact>
    Sub PayablePaidByBoletoInPartLeavesTheRestOpen()
        Titulo("APAGAR", 8, 100)
        sinc.Baixar_Contas_Apagar(Baixas({8, "BOLETO", "60"}))
        Assert.Equal(40.0, Um("SELECT Saldo FROM APAGAR WHERE ID = 8")("Saldo"))
        Assert.Equal("BOL", Um("SELECT TDoc FROM CX_PAGAS")("TDoc"))
        Dim bco = Um("SELECT Natu, Debito, CDestino FROM CX_BANCO")
        Assert.Equal("D", bco("Natu"))
        Assert.Equal(60.0, bco("Debito"))
        Assert.Equal(5, CInt(bco("CDestino")))
    End Sub

    <Fact>
    Sub AppTransferPostsTheCashAndBankMovements()
        Gravar("INSERT INTO BCO (CBco, NBco, CCor, digCC) VALUES (3, 'BANCO', '12345', '6')")
        Dim t As New DataTable
        For Each c In {"dtcpmp", "conta_entrar", "conta_sair", "valor"}
            t.Columns.Add(c)
        Next
        t.Rows.Add("2024-03-05", "12345-6", "999-1", "250")
        Dim mov = sinc.AddMovBanc("TR-1", t, 0)
        Assert.Equal(3, mov.CBco)
        Dim bco = Um("SELECT CBco, Natu, Credito, CConta, Doc FROM CX_BANCO")
        Assert.Equal(3, CInt(bco("CBco")))
        Assert.Equal("C", bco("Natu"))
        Assert.Equal(250.0, bco("Credito"))
        Assert.Equal(99999, CInt(bco("CConta")))
        Dim cx = Um("SELECT Tipo, Natu, Credito FROM CX_CAIXA")
        Assert.Equal("BANCO", cx("Tipo"))
        Assert.Equal(250.0, cx("Credito"))
        sinc.AddMovBanc("TR-2", t, 1)
        Assert.Equal(250.0, Um("SELECT Debito FROM CX_BANCO WHERE Doc = 'TR-2'")("Debito"))
        ' A bank movement that can't be saved gives no movement back.
        Gravar("DROP TABLE CX_BANCO")
        Assert.Null(sinc.AddMovBanc("TR-3", t, 0))
    End Sub

    <Fact>
    Async Function SincColumnsAreAddedToTheTables() As Task
        Assert.True(Await sinc.CriarCamposSincNasTabelas())
        For Each tabela In {"ARECEBER", "APAGAR", "CX_PAGAS", "CX_RECEBIDAS", "CLIFOR", "CX_CONTA", "PRODUTO", "CLI_LOCAL"}
            Ler("SELECT Sinc FROM " & tabela)
        Next
        Ler("SELECT Quant FROM MANUTENCAO_MEU_VEIC")
        Assert.ThrowsAny(Of Exception)(Function() Ler("SELECT Fator FROM PRODUTO"))
        Assert.True(Await sinc.VerificaCampoSinc("Select Count(Apagar.Sinc) As CountApagar FROM Apagar", "ALTER TABLE Apagar ADD COLUMN Sinc YESNO"))
    End Function

    <Fact>
    Async Function MissingColumnIsCreatedAndReported() As Task
        Assert.False(Await sinc.VerificaCampoSinc("Select Count(Apagar.Sinc) As CountApagar FROM Apagar", "ALTER TABLE Apagar ADD COLUMN Sinc YESNO"))
        Assert.Equal(0, Ler("SELECT Sinc FROM APAGAR").Rows.Count)
        Assert.True(Await sinc.CriarCampoSinc("ALTER TABLE ARECEBER ADD COLUMN Sinc YESNO"))
        Assert.False(Await sinc.CriarCampoSinc("ALTER TABLE ARECEBER ADD COLUMN Sinc YESNO"))
    End Function

    <Fact>
    Async Function UnsyncedReceivablesAreLoadedThenMarkedSynced() As Task
        Await sinc.CriarCamposSincNasTabelas()
        Gravar("INSERT INTO ARECEBER (ID, CCliFor, NCliFor, Doc, DMov, DEmis, DVenc, Valor, Saldo, Sinc) VALUES (1, 5, 'CLIENTE A', 'NF-1', #01/10/2024#, #01/10/2024#, #02/10/2024#, 10, 10, False)",
               "INSERT INTO ARECEBER (ID, CCliFor, NCliFor, Doc, DMov, DEmis, DVenc, Valor, Saldo, Sinc) VALUES (2, 5, 'CLIENTE A', 'NF-2', #01/10/2024#, #01/10/2024#, #02/10/2024#, 0, 0, False)")
        Dim consulta = "SELECT TOP 200 ARECEBER.id as id_areceber, ARECEBER.Doc AS documento, Format(ARECEBER.dvenc,'mm/dd/yyyy 23:58:00') AS vencimento FROM ARECEBER LEFT JOIN CLIFOR ON ARECEBER.CClifor = Clifor.CClifor where (Areceber.SINC =false and ARECEBER.CClifor > 0 and isdate(ARECEBER.dvenc)=true and isdate(ARECEBER.dmov)=true and ARECEBER.valor >0) order by Areceber.id ASC"
        Dim linhas = Await sinc.CarregaContasAReceberNaoSinc(consulta)
        Assert.Equal(1, linhas.Rows.Count)
        Assert.Equal("02/10/2024 23:58:00", linhas.Rows(0)("vencimento"))
        Assert.True(Await sinc.AtualizaAreceberSINC("UPDATE(SELECT TOP 200 Areceber.SINC ,Areceber.ID From Areceber Where (Areceber.Sinc = False  and Areceber.CClifor > 0 and isdate(ARECEBER.dvenc)=true and isdate(ARECEBER.dmov)=true and ARECEBER.valor >0) Order By Areceber.ID ASC) As a SET a.SINC = true"))
        Assert.Equal(0, (Await sinc.CarregaContasAReceberNaoSinc(consulta)).Rows.Count)
        Assert.Equal(1, Ler("SELECT ID FROM ARECEBER WHERE Sinc = False").Rows.Count)
        Assert.True(Await sinc.Adiciona_CX_CustoSinc("insert into  CX_CCusto (CCusto,NCUsto,Desab)  values (4,'OBRA'," & False & ")"))
        Assert.Equal("OBRA", Um("SELECT NCusto FROM CX_CCUSTO")("NCusto"))
    End Function

    <Fact>
    Sub PaymentMadeInTheAppWithoutAPayableGoesToTheSafe()
        Dim cofre = sinc.addCofre(0, "AV-1", 5, #3/5/2024#, 40, 10, #3/5/2024#, #3/5/2024#, Nothing, "AV-1", "DINHEIRO COFRE", True)
        Assert.Equal("AV-1", cofre.Origem2)
        Assert.True(sinc.AdicionarMovimentoCofre(cofre, cofre.Origem2))
        Assert.Equal("D", Um("SELECT DC FROM CX_COFRE")("DC"))
        Dim cx = Um("SELECT Tipo, Natu, Debito, OBS FROM CX_CAIXA")
        Assert.Equal("COFRE", cx("Tipo"))
        Assert.Equal("D", cx("Natu"))
        Assert.Equal(40.0, cx("Debito"))
        Assert.StartsWith("Pagametno AVULSO", cx("OBS").ToString)
        ' When its cash movement can't be saved, no safe record is handed back to be posted.
        Gravar("DROP TABLE CX_CAIXA")
        Assert.ThrowsAny(Of Exception)(Function() sinc.addCofre(0, "AV-2", 5, #3/5/2024#, 40, 10, #3/5/2024#, #3/5/2024#, Nothing, "AV-2", "DINHEIRO COFRE", True))
    End Sub
End Class
