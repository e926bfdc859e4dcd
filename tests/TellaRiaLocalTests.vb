Imports Xunit
Imports Key.Entidades
Imports Loguin.DAL
Imports TellaRia

''' <summary>
''' TellaRia's jobs on the local database, through Sinc as the sync uses them, each on a fresh
''' database made from the schema.
''' </summary>
<Collection("BancoLocal")>
Public Class TellaRiaLocalTests
    Private ReadOnly sinc As Sinc

    Public Sub New()
        BancoTemp.Novo()
        sinc = New Sinc With {.usuario = New Loguin.Entidades.Key_Usuario With {.CUsuario = 1, .NUsuario = "ADM", .CCLifor = 9},
                              .sngCliforCX = "9", .idCliforPadrao = 9, .nomePessoaPadrao = "EMPRESA"}
        Gravar("INSERT INTO CLIFOR (CCliFor, NCliFor) VALUES (5, 'CLIENTE A')")
    End Sub

    Private Shared Function Ler(sql As String) As DataTable
        Return ComandoSimples.Consultar(sql)
    End Function

    Private Shared Sub Gravar(ParamArray sql() As String)
        For Each s In sql
            ComandoSimples.Executar(s)
        Next
    End Sub

    Private Shared Sub Titulo(tabela As String, id As Integer, saldo As Double)
        Gravar("INSERT INTO " & tabela & " (ID, CCliFor, NCliFor, Doc, Origem2, CConta, DEmis, DVenc, Valor, Saldo, Obs1, COutro, CVend, CCusto) " &
               "VALUES (" & id & ", 5, 'CLIENTE A', 'NF-" & id & "', '', 10, #01/10/2024#, #02/10/2024#, " & saldo & ", " & saldo & ", '', 0, 0, 0)")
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

    <Fact>
    Sub ReceivablePaidInCashIsSettledInFull()
        Titulo("ARECEBER", 1, 150)
        sinc.Baixar_Contas_AReceber(Baixas({1, "CAIXA", "150"}))
        Assert.True(sinc.baixoucontaareceber)
        Assert.Equal(0, Ler("SELECT * FROM ARECEBER").Rows.Count)
        Dim rec = Ler("SELECT Doc, Recebido, CCliFor FROM CX_RECEBIDAS").Rows
        Assert.Equal("NF-1", rec(0)("Doc"))
        Assert.Equal(150.0, rec(0)("Recebido"))
        Dim cx = Ler("SELECT Tipo, Natu, Credito, Valor FROM CX_CAIXA").Rows
        Assert.Equal(1, cx.Count)
        Assert.Equal("CAIXA", cx(0)("Tipo"))
        Assert.Equal("C", cx(0)("Natu"))
        Assert.Equal(150.0, cx(0)("Credito"))
    End Sub
End Class
