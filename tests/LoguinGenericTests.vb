Imports GENERIC.BLL
Imports GENERIC.DAL
Imports Loguin.DAL
Imports Xunit

''' <summary>Users, permissions and the generic queries and table changes, on a database made from the schema.</summary>
Public Class LoguinGenericTests
    Implements IClassFixture(Of BancoDeTeste)

    Public Sub New(banco As BancoDeTeste)
    End Sub

    Private Shared Function Adicionar(nome As String, senha As String, Optional dSenha As Date? = Nothing) As Boolean
        Return New AdicionarKey_UsuarioDao().AdicionarKey_Usuario(nome, senha, 30, 5, True, "Caixa", "PC1", "2", False, "", "", False, 1, "", "", dSenha)
    End Function

    <Fact>
    Sub AdicionaUsuarioComONumeroSeguinte()
        Dim numero = New AdicionarKey_UsuarioDao().ObterUltimo()
        Assert.True(Adicionar("ANA", "abc"))
        Dim ana = New UsuarioDao().ObterUsuarioPeloUsuarioESenha("", cUsuario:=numero)
        Assert.Equal("ANA", ana.NUsuario)
        Assert.True(ana.Admin)
        Assert.Equal(numero + 1, New AdicionarKey_UsuarioDao().ObterUltimo())
    End Sub

    <Fact>
    Sub AchaUsuarioPelaSenhaERecusaSenhaErrada()
        Adicionar("BETO", "certa")
        Assert.Equal("BETO", New UsuarioDao().ObterUsuarioPeloUsuarioESenha("BETO", "certa").NUsuario)
        Assert.Null(New UsuarioDao().ObterUsuarioPeloUsuarioESenha("BETO", "errada"))
    End Sub

    <Fact>
    Sub UsuarioSemDiasClienteECustoEntra()
        Assert.True(New AdicionarKey_UsuarioDao().AdicionarKey_Usuario("HELO", "y", 0, 0, False, "Caixa", "PC1", "2", False, "", "", False, 0, "", ""))
        Dim helo = New UsuarioDao().ObterUsuarioPeloUsuarioESenha("HELO", "y")
        Assert.Equal({0, 0, 0}, {helo.Dias, helo.CCLifor, helo.CCusto})
    End Sub

    <Fact>
    Sub VencimentoDaSenhaOuHojeSemData()
        Adicionar("CAIO", "x", New Date(2024, 3, 10))
        Adicionar("DANI", "x")
        Dim caio = New UsuarioDao().ObterUsuarioPeloUsuarioESenha("CAIO")
        Dim dani = New UsuarioDao().ObterUsuarioPeloUsuarioESenha("DANI")
        Assert.Equal(New Date(2024, 3, 10).ToString(), New VencimentoSenhaDao().ObterVencimentoSenha(caio.CUsuario.ToString()).ValidadeSenha)
        Assert.Equal(FormatDateTime(Date.Now, DateFormat.ShortDate), New VencimentoSenhaDao().ObterVencimentoSenha(dani.CUsuario.ToString()).ValidadeSenha)
    End Sub

    <Fact>
    Async Function PermissoesSoDoUsuario() As Task
        Dim bo As New AlterarporQueryBo
        Assert.True(Await bo.AlterarporQueryAsync("INSERT INTO KEY_PERMIS (CUsuario, CModulo, Chave, Status) VALUES (70, 1, 'VENDAS', True)"))
        Assert.True(bo.AlterarporQuery("INSERT INTO KEY_PERMIS (CUsuario, CModulo, Chave, Status) VALUES (70, 2, 'CAIXA', False)"))
        Assert.True(bo.AlterarporQuery("INSERT INTO KEY_PERMIS (CUsuario, CModulo, Chave, Status) VALUES (71, 1, 'VENDAS', True)"))
        ' A database that cannot be opened: the caller gets the connection's own error.
        Dim banco = StringDeConecao.LinhaDeConexao.Linha
        StringDeConecao.LinhaDeConexao.Linha = "PROVIDER=MICROSOFT.JET.OLEDB.4.0;DATA SOURCE=" & IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName(), "BANCO.mdb")
        Try
            Dim aoAbrir = Assert.ThrowsAny(Of Exception)(Sub() Conexao.Conectar())
            Assert.Equal(aoAbrir.Message, Assert.Throws(Of Exception)(Function() bo.AlterarporQuery("DELETE FROM KEY_PERMIS")).Message)
        Finally
            StringDeConecao.LinhaDeConexao.Linha = banco
        End Try
        Dim permissoes = New PermissaoDao().ObterPermissaoUsuario(70)
        Assert.Equal({"VENDAS", "CAIXA"}, permissoes.Rows.Cast(Of DataRow).Select(Function(r) r("Chave").ToString()))
        Assert.Equal({True, False}, permissoes.Rows.Cast(Of DataRow).Select(Function(r) CBool(r("Status"))))
    End Function

    <Fact>
    Async Function ConsultaComTopEFiltroDeData() As Task
        Adicionar("EDU", "x", New Date(2030, 1, 10))
        Adicionar("FABI", "x", New Date(2030, 1, 20))
        Adicionar("GIL", "x", New Date(2030, 2, 1))
        Dim bo As New ConsultaGenericaBo
        Dim achados = bo.ConsultaGenerica("SELECT TOP 1 NUsuario FROM KEY_USUARIO WHERE DSenha >= #01/20/2030# ORDER BY DSenha")
        Assert.Equal("FABI", achados.Rows.Cast(Of DataRow).Single()("NUsuario"))
        Dim todos = Await bo.ConsultaGenericaAsync("SELECT NUsuario FROM KEY_USUARIO WHERE DSenha > #01/20/2030#")
        Assert.Equal("GIL", todos.Rows.Cast(Of DataRow).Single()("NUsuario"))
    End Function

    <Fact>
    Async Function AlteraTabelaEAchaOCampo() As Task
        Dim bo As New AlterarTabelaBo
        Assert.True(bo.AlterarTabela("ALTER TABLE ARECEBER ADD COLUMN Sinc YESNO  ", True, "Sinc", "ARECEBER"))
        Assert.True(New VerificoSeoCampoExisteDao().CampoExiste("SINC", "ARECEBER"))
        ' Already there: with the check it is skipped, without it the change is refused.
        Assert.True(bo.AlterarTabela("ALTER TABLE ARECEBER ADD COLUMN Sinc YESNO  ", True, "Sinc", "ARECEBER"))
        Await Assert.ThrowsAsync(Of AlterarTabelaExceptions2)(Function() bo.AlterarTabelaAsync("ALTER TABLE ARECEBER ADD COLUMN Sinc YESNO  "))
        Assert.False(New VerificoSeoCampoExisteDao().CampoExiste("Sinc", "APAGAR"))
    End Function
End Class
