Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports TorneLia
Imports Xunit

''' <summary>
''' The installer's jobs, each run from its window as a user would (under Xvfb), in a scratch working
''' directory (where C:\JOIN\... is one literal file name), against the stand-ins of stubs/start.sh and
''' stubs/instalador.sh (ports from the same STUB_* variables). A timer answers the window's dialogs:
''' it notes and closes each message box, and opens arquivo in a file dialog.
''' </summary>
<Collection("BancoLocal")>
Public Class TorneLiaTests
    Implements IDisposable

    Private Const Cnpj As String = "11222333000181"
    Private ReadOnly anterior As String = Environment.CurrentDirectory
    Private ReadOnly pasta As String = Path.Combine(Path.GetTempPath(), "tornelia-" & Path.GetRandomFileName())
    Private ReadOnly avisos As New List(Of String)
    Private ReadOnly relogio As New Timer With {.Interval = 100}
    Private arquivo As String

    Public Sub New()
        Directory.CreateDirectory(pasta)
        ' Mono's file dialog opens on the user's Desktop folder and stops on an error box without it.
        Directory.CreateDirectory(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "Desktop"))
        Environment.CurrentDirectory = pasta
        Extencoes_Solar.Solar.Extencao.ExtencaoSolar.HostVerificacaoInternet = "127.0.0.1"
        Dim cfg = TorneLia.My.MySettings.Default
        cfg("UrlDownloads") = $"http://127.0.0.1:{Env("STUB_DOWNLOADS_PORT", "18081")}/arquivos/"
        cfg("UrlConsultaCnpj") = $"http://127.0.0.1:{Env("STUB_CNPJ_PORT", "18082")}/v1/cnpj/"
        cfg("UrlServidorLicencas") = $"http://127.0.0.1:{Env("STUB_LICENCAS_PORT", "18083")}/"
        cfg("SmtpHost") = "127.0.0.1"
        cfg("SmtpPorta") = CInt(Env("STUB_SMTP_PORT", "18025"))
        cfg("IpServidorMysql") = "127.0.0.1"
        cfg("PortaMysql") = Env("STUB_MYSQL_PORT", "13306")
        cfg("MysqlBanco") = Env("STUB_MYSQL_DB", "sinc_join")
        cfg("MysqlUsuario") = Env("STUB_MYSQL_USER", "sinc")
        cfg("MysqlSenha") = Env("STUB_MYSQL_PASSWORD", "sinc")
        AddHandler relogio.Tick, AddressOf Responder
        relogio.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        relogio.Dispose()
        For Each janela In Application.OpenForms.Cast(Of Form)().ToList()
            janela.Dispose()
        Next
        Environment.CurrentDirectory = anterior
        Directory.Delete(pasta, True)
    End Sub

    <Fact>
    Sub BaixaEInstalaOsArquivosDoErp()
        Using f = Abrir()
            f.btnIniciar.PerformClick()
            Esperar(Function() f.btnInstalorAtual.Enabled)
            Assert.Contains("Download completo!", f.tb_warnings.Text)
            Assert.Equal(100, f.pbInstal.Value)
            Assert.True(File.Exists("C:\JOIN\JOIN.exe"))
            f.btnInstalorAtual.PerformClick()
            Assert.Equal("final", f.btnInstalorAtual.Tag)
            Assert.True(File.Exists("C:\JOIN\DEBUG\DADOS\BANCO.mdb"))
            Assert.True(File.Exists("C:\JOIN\DEBUG\join.exe"))
            Assert.False(File.Exists("C:\JOIN\Join.zip"))
        End Using
        ' A download that fails does not offer to continue.
        TorneLia.My.MySettings.Default("UrlDownloads") = $"http://127.0.0.1:{Env("STUB_DOWNLOADS_PORT", "18081")}/fora/"
        Using f = Abrir()
            f.chkAtualizacao.Checked = True
            f.btnIniciar.PerformClick()
            Dim ate = Now.AddSeconds(3)
            Esperar(Function() Now > ate)
            Assert.Contains("Join.zip", f.tb_warnings.Text)
            Assert.False(f.btnInstalorAtual.Enabled)
        End Using
    End Sub

    <Fact>
    Sub MigraOBancoSolarParaJoin()
        Directory.CreateDirectory("C:\SOLAR\DADOS")
        Banco("C:\SOLAR\DADOS\EMPRESA.MDB", $"INSERT INTO KEY_EMPRESA (CGC) VALUES ('{Cnpj}')", "ALTER TABLE ARECEBER DROP COLUMN AIGPM")
        File.WriteAllText("C:\SOLAR\DEBUG\Conexao.xml", "<StringDeConexao>DATA SOURCE=C:\SOLAR\DADOS\EMPRESA.MDB</StringDeConexao>")
        Directory.CreateDirectory($"C:\Unimake\UniNFe\{Cnpj}")
        File.WriteAllText($"C:\Unimake\UniNFe\{Cnpj}\UniNfeConfig.xml", "<PastaXmlEnvio>C:\SOLAR\FISCAL\ENVIO</PastaXmlEnvio>")
        arquivo = Path.GetFullPath("C:\SOLAR\DADOS\EMPRESA.MDB")
        Using f = Abrir()
            f.chkAtualizacao.Checked = False
            f.chkMigrando.Checked = True
            f.btnIniciar.PerformClick()
            ' A copy that fails (a file stands where the data folder goes) is shown, not reported as a
            ' finished migration; a second try works.
            File.WriteAllText("C:\JOIN\DADOS\", "")
            f.MetroButton1.PerformClick()
            Esperar(Function() avisos.Any(Function(a) a.Contains("Erro inesperado!.")))
            Assert.NotEqual("Migração concluída.", f.MetroLabel4.Text)
            File.Delete("C:\JOIN\DADOS\")
            f.MetroButton1.PerformClick()
            Esperar(Function() f.MetroLabel4.Text = "Migração concluída.")
            Assert.Equal(Cnpj, f.txtCNPJJa.Text)
            Assert.True(f.pnPastasSolar.Visible AndAlso f.pnUninfe.Visible AndAlso f.pnDados.Visible)
        End Using
        Assert.Equal("<StringDeConexao>DATA SOURCE=C:\JOIN\DADOS\EMPRESA.MDB</StringDeConexao>", File.ReadAllText("C:\JOIN\DEBUG\Conexao.xml"))
        Assert.Contains("C:\JOIN\FISCAL", File.ReadAllText($"C:\Unimake\UniNFe\{Cnpj}\UniNfeConfig.xml"))
        Assert.Contains("AIGPM", Colunas("C:\JOIN\DADOS\EMPRESA.MDB", "ARECEBER"))
    End Sub

    <Fact>
    Sub CadastraUmaEmpresaNova()
        Dim caixa = Directory.GetFiles(Env("STUB_SMTP_DIR", "/tmp/stubs-smtp")).Length
        ' The SMTP sink's own certificate is trusted, as on a machine that knows it.
        Net.ServicePointManager.ServerCertificateValidationCallback = Function(s, c, cadeia, erros) c.Subject = "CN=127.0.0.1"
        Using b As New Drawing.Bitmap(4, 4)
            b.Save("logo.bmp", Drawing.Imaging.ImageFormat.Bmp)
        End Using
        Dim f = AbrirCadastro()
        Assert.Equal("PADARIA PAO QUENTE LTDA", Campo(f, "txtxNome").Text)
        Assert.Equal("5103403", Campo(f, "txtIBGE").Text)
        Disparar(Campo(f, "picFiscalOpen"), "OnClick")
        DirectCast(Campo(f, "txtxRegApur"), ComboBox).SelectedIndex = 0
        Disparar(Campo(f, "PictureBox15"), "OnClick")
        arquivo = Path.GetFullPath("logo.bmp")
        Disparar(Campo(f, "picFoto"), "OnClick")
        f.MetroTile3.PerformClick()
        Esperar(Function() f.IsDisposed)
        Assert.Contains(avisos, Function(a) a.Contains("Você precisará recarregar este módulo"))
        Dim empresa = Consultar("C:\JOIN\DADOS\PADARIA.MDB", "SELECT CGC FROM KEY_EMPRESA UNION ALL SELECT Valor FROM KEY_SYS WHERE Chave = 1")
        Assert.Equal({Cnpj, Cnpj}, empresa.Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString()))
        Assert.Equal(3, Consultar("C:\JOIN\DADOS\PADARIA.MDB", "SELECT * FROM CLIFOR").Rows.Count)
        Assert.Contains("[LINHAACC]", File.ReadAllText(Path.GetDirectoryName(GetType(frmInstalador).Assembly.Location) & "\Doc.ini"))
        Assert.True(File.Exists($"C:\JOIN\Imagens\{Cnpj}.bmp"))
        Assert.Contains("<Nome>PADARIA_PAO_QUENTE</Nome>", File.ReadAllText($"C:\Unimake\UniNFe\{Cnpj}\UniNfeConfig.xml"))
        Dim conexao = File.ReadAllText("C:\JOIN\DEBUG\Conexao.xml")
        Assert.Contains("<nBanco>1</nBanco><ativo>True</ativo><StringDeConexao>PROVIDER=MICROSOFT.JET.OLEDB.4.0;DATA SOURCE=C:\JOIN\DADOS\PADARIA.MDB", conexao)
        Assert.DoesNotContain("<nBanco>2</nBanco>", conexao)
        Dim emails = Directory.GetFiles(Env("STUB_SMTP_DIR", "/tmp/stubs-smtp")).OrderBy(Function(a) File.GetLastWriteTime(a)).ToArray()
        Assert.Equal(caixa + 1, emails.Length)
        Assert.Contains(Cnpj, File.ReadAllText(emails.Last()))
    End Sub

    <Fact>
    Sub RecusaCadastroComCampoObrigatorioVazio()
        Dim f = AbrirCadastro()
        Campo(f, "txtxBairro").Text = ""
        Disparar(Campo(f, "picFiscalOpen"), "OnClick")
        f.MetroTile3.PerformClick()
        Assert.Contains(avisos, Function(a) a.Contains("Este campo é obrigatório."))
        Assert.Equal(0, Consultar("C:\JOIN\DEBUG\DADOS\BANCO.mdb", "SELECT * FROM KEY_EMPRESA").Rows.Count)
        f.Dispose()
    End Sub

    <Fact>
    Sub RecusaCnpjInvalido()
        Dim f = AbrirCadastro("11.222.333/0001-80")
        Assert.Contains(avisos, Function(a) a.Contains("Informe um CNPJ correto antes de recomeçar."))
        Assert.Equal("", Campo(f, "txtxNome").Text)
        f.Dispose()
    End Sub

    <Fact>
    Sub CriaOAtalhoNaAreaDeTrabalho()
        ' What MetroTile1 does before it ends the program.
        frmInstalador.CreateShortcut("Atalho JOIN SISTEMAS", Environment.GetFolderPath(Environment.SpecialFolder.CommonDesktopDirectory), "C:\join\debug\join.exe")
        Dim lnk = File.ReadAllBytes(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonDesktopDirectory), "Atalho JOIN SISTEMAS.lnk"))
        Assert.Equal(&H4C, lnk(0))
        Assert.Contains("C:\join\debug\join.exe", Text.Encoding.Default.GetString(lnk))
        Assert.Contains(avisos, Function(a) a.Contains("Finalizamos o processo!."))
    End Sub

    <Fact>
    Sub ServidorDeLicencasRecusa()
        Dim cliente As New VerificaCliente()
        cliente.VerificaRegistro(Cnpj)
        Assert.Null(cliente.BuscarComandos(Cnpj))
        Assert.Null(cliente.chavesdelicenca)
        Dim log = File.ReadAllText("C:\Join\Log\LogWeb.txt")
        Assert.Contains("VerificaRegistro", log)
        Assert.Contains("(403) Forbidden", log)
    End Sub

    ''' <summary>The window open on the new company's panel, the CNPJ typed and the field left.</summary>
    Private Function AbrirCadastro(Optional documento As String = Cnpj) As frmInstalador
        Banco("C:\JOIN\DEBUG\DADOS\BANCO.mdb")
        Directory.CreateDirectory("C:\Unimake\UniNFe\")
        File.WriteAllText("C:\Unimake\UniNFe\uninfe.exe", "")
        Dim f = Abrir()
        f.ControlaPanels(3)
        Campo(f, "txtEmail").Text = "contato@padaria.example"
        Campo(f, "tztZap").Text = "65999990000"
        Campo(f, "txtCidade").Text = "CUIABA"
        Disparar(Campo(f, "txtCidade"), "OnLeave")
        f.MetroTile2.PerformClick()
        f.txtCNPJ_CPF.Text = documento
        Disparar(f.txtCNPJ_CPF, "OnLeave")
        Return f
    End Function

    Private Function Abrir() As frmInstalador
        Dim f As New frmInstalador()
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    Private Sub Esperar(condicao As Func(Of Boolean))
        Dim limite = Now.AddSeconds(120)
        While Not condicao()
            If Now > limite Then Throw New TimeoutException(String.Join(" | ", avisos))
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub

    Private Shared Function Campo(f As Form, nome As String) As Control
        Return f.Controls.Find(nome, True)(0)
    End Function

    ''' <summary>Raises a control's event as the user's click (OnClick) or leaving it (OnLeave) does.</summary>
    Private Shared Sub Disparar(controle As Control, evento As String)
        GetType(Control).GetMethod(evento, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(controle, {EventArgs.Empty})
    End Sub

    Private Sub Responder(sender As Object, e As EventArgs)
        For Each janela In Application.OpenForms.Cast(Of Form)().Where(Function(j) Not j.InvokeRequired).ToList()
            If TypeOf janela Is Solar.Core.MetroMessageBox Then
                avisos.Add(String.Join(" ", Textos(janela)))
                janela.Close()
            End If
            Dim nome = janela.Controls.OfType(Of ComboBox)().FirstOrDefault(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
            Dim abrir = janela.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text = "Open")
            If nome IsNot Nothing AndAlso abrir IsNot Nothing Then
                nome.Text = arquivo
                abrir.PerformClick()
            End If
        Next
    End Sub

    Private Shared Iterator Function Textos(pai As Control) As IEnumerable(Of String)
        Yield pai.Text
        For Each filho As Control In pai.Controls
            For Each texto In Textos(filho)
                Yield texto
            Next
        Next
    End Function

    Private Shared Function Env(nome As String, padrao As String) As String
        Return If(Environment.GetEnvironmentVariable(nome), padrao)
    End Function

    ''' <summary>A database file made from the schema, with the template's rows and then the given statements.</summary>
    Private Shared Sub Banco(arquivo As String, ParamArray extras As String())
        CriarBanco.CriarBanco.Criar(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "BANCO.sql"), arquivo)
        Dim dados = File.ReadAllText(Path.Combine(Path.GetDirectoryName(Path.GetDirectoryName(Fonte())), "stubs", "Downloads", "dados.sql"))
        Using c = Conectar(arquivo)
            For Each comando In Text.RegularExpressions.Regex.Replace(dados, "--[^\n]*", "").Split(";"c).Concat(extras).Where(Function(s) s.Trim() <> "")
                Call New OleDbCommand(comando, c).ExecuteNonQuery()
            Next
        End Using
    End Sub

    Private Shared Function Fonte(<Runtime.CompilerServices.CallerFilePath> Optional caminho As String = "") As String
        Return caminho
    End Function

    Private Shared Function Conectar(arquivo As String) As OleDbConnection
        Dim c As New OleDbConnection("PROVIDER=MICROSOFT.JET.OLEDB.4.0;DATA SOURCE=" & arquivo)
        c.Open()
        Return c
    End Function

    Private Shared Function Consultar(arquivo As String, consulta As String) As DataTable
        Dim t As New DataTable
        Using c = Conectar(arquivo)
            Call New OleDbDataAdapter(consulta, c).Fill(t)
        End Using
        Return t
    End Function

    Private Shared Function Colunas(arquivo As String, tabela As String) As String()
        Return Consultar(arquivo, $"SELECT * FROM {tabela} WHERE 1 = 0").Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToArray()
    End Function

End Class

