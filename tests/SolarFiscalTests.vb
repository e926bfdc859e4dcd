Imports System.Data
Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports NFe.Classes.Informacoes.Destinatario
Imports Loguin.DAL
Imports Solar.Fiscal
Imports Xunit

' The e-mail case reads the shared database connection: this class runs alone.
<CollectionDefinition("SolarFiscal", DisableParallelization:=True)>
Public Class SolarFiscalColecao
End Class

<Collection("SolarFiscal")>
Public Class SolarFiscalTests

    ' A caller of GerarXMLNF: it fills the person's row and the signer's ambiente, then asks for
    ' the recipient block. campos are column/value pairs over a Brazilian company without documents.
    Private Class Nota
        Inherits GerarXMLNF

        Public Sub New(ambiente As String, ParamArray campos() As String)
            dt_uninfeEmpresaSelecionada = New DataTable()
            dt_uninfeEmpresaSelecionada.Columns.Add("AmbienteCodigo")
            dt_uninfeEmpresaSelecionada.Rows.Add(ambiente)
            Dim valores As New Dictionary(Of String, String) From {
                {"CClifor", "0"}, {"NCLifor", "MERCADO BOA VISTA LTDA"}, {"CPF", ""}, {"CGC", ""}, {"IE", ""},
                {"tTributo", ""}, {"Email", "compras@boavista.com.br"}, {"End", "RUA A 10"}, {"Bair", "CENTRO"},
                {"Cid", "CUIABA"}, {"UF", "MT"}, {"Cep", "78005-000"}, {"NCID", "5103403"}, {"CPais", "1058"},
                {"NPais", "BRASIL"}, {"Fone1", "(65) 3321-0000"}}
            For i = 0 To campos.Length - 1 Step 2
                valores(campos(i)) = campos(i + 1)
            Next
            dtPessoa = New DataTable()
            For Each coluna In valores.Keys
                dtPessoa.Columns.Add(coluna)
            Next
            dtPessoa.Rows.Add(valores.Values.ToArray())
        End Sub

        Public Function Destinatario() As dest
            Return GetDestinatario()
        End Function
    End Class

    <Fact>
    Public Sub EmpresaComCnpjEIeEContribuinteDeIcms()
        Dim nota As New Nota("1", "CGC", "11.222.333/0001-81", "IE", "13.123.456-7")
        Dim d = nota.Destinatario()
        Assert.Equal("11222333000181", d.CNPJ)
        Assert.Null(d.CPF)
        Assert.Equal("MERCADO BOA VISTA LTDA", d.xNome)
        Assert.Equal("131234567", d.IE)
        Assert.Equal(indIEDest.ContribuinteICMS, d.indIEDest)
        Assert.Equal("1", nota.dtPessoa.Rows(0)("tTributo"))
        Assert.Equal("compras@boavista.com.br", d.email)
        Assert.Equal("78005000", d.enderDest.CEP)
        Assert.Equal("5103403", d.enderDest.cMun)
    End Sub

    <Fact>
    Public Sub PessoaComCpfNaoContribuinte()
        Dim d = New Nota("1", "NCLifor", "JOSE DA SILVA", "CPF", "529.982.247-25", "tTributo", "9").Destinatario()
        Assert.Equal("52998224725", d.CPF)
        Assert.Null(d.CNPJ)
        Assert.Equal("JOSE DA SILVA", d.xNome)
        Assert.Equal(indIEDest.NaoContribuinte, d.indIEDest)
    End Sub

    <Fact>
    Public Sub CompradorEstrangeiroSemDocumentoENaoContribuinte()
        Dim d = New Nota("1", "NCLifor", "JOHN SMITH", "CPais", "2496", "NPais", "ESTADOS UNIDOS", "Cep", "",
                         "CGC", "11222333000181", "tTributo", "1").Destinatario()
        Assert.Equal("", d.idEstrangeiro)
        Assert.Null(d.CNPJ)
        Assert.Null(d.CPF)
        Assert.Equal("JOHN SMITH", d.xNome)
        Assert.Equal(indIEDest.NaoContribuinte, d.indIEDest)
        Assert.Equal("2496", d.enderDest.cPais)
        Assert.Null(d.email)
    End Sub

    <Fact>
    Public Sub HomologacaoTrocaONome()
        Dim d = New Nota("2", "CGC", "11222333000181").Destinatario()
        Assert.Equal("NF-E EMITIDA EM AMBIENTE DE HOMOLOGACAO - SEM VALOR FISCAL", d.xNome)
        Assert.Equal("11222333000181", d.CNPJ)
    End Sub

    <Fact>
    Public Sub SemCpfNemCnpjNaoHaDestinatario()
        Assert.Null(New Nota("1").Destinatario())
    End Sub

    <Fact>
    Public Sub EmailInvalidoDaLugarAoPrimeiroEmailDoCadastro()
        Using New BancoDeTeste()
            ComandoSimples.Executar("INSERT INTO CLI_EMAIL (CCliFor, Email) VALUES (@p0, @p1)", 12, "financeiro@boavista.com.br")
            ComandoSimples.Executar("INSERT INTO CLI_EMAIL (CCliFor, Email) VALUES (@p0, @p1)", 12, "nfe@boavista.com.br")
            Dim d = New Nota("1", "CClifor", "12", "CGC", "11222333000181", "Email", "compras.boavista.com.br").Destinatario()
            Assert.Equal("financeiro@boavista.com.br", d.email)
        End Using
    End Sub

    <Fact>
    Public Sub CepPelaCidadeFicaComOUltimoDaLista()
        Dim porta As Integer
        Dim livre As New TcpListener(IPAddress.Loopback, 0)
        livre.Start()
        porta = CType(livre.LocalEndpoint, IPEndPoint).Port
        livre.Stop()
        Dim exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ViaCep.exe")
        Dim servico = Process.Start(New ProcessStartInfo("mono", """" & exe & """ " & porta) With {
            .UseShellExecute = False, .RedirectStandardOutput = True})
        Dim hostAntes = GerarXMLNF.HostViaCep
        Try
            Assert.Equal("ready", servico.StandardOutput.ReadLine())
            GerarXMLNF.HostViaCep = "http://127.0.0.1:" & porta
            Dim r = New GerarXMLNF().ObterCEPpelaCIDADE("MT", "Cuiabá")
            Assert.Equal("78020000", r.cep)
            Assert.Equal("5103403", r.cMuni)
            Assert.Equal("", New GerarXMLNF().ObterCEPpelaCIDADE("MT", "Atlantida").cep)
        Finally
            GerarXMLNF.HostViaCep = hostAntes
            servico.Kill()
            servico.WaitForExit()
        End Try
    End Sub
End Class
