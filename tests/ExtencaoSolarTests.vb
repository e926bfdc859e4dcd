Imports System.Globalization
Imports System.IO
Imports Extencoes_Solar.Solar.Extencao
Imports Xunit

Public Class ExtencaoSolarTests

    <Theory>
    <InlineData("11222333000181", True, True)>
    <InlineData("11.222.333/0001-81", True, True)>
    <InlineData("11222333000182", True, False)>
    <InlineData("11222333000191", True, False)>
    <InlineData("11111111111111", True, False)>
    <InlineData("52998224725", True, False)>
    <InlineData("52998224725", False, True)>
    <InlineData("529.982.247-25", False, True)>
    <InlineData("52998224726", False, False)>
    <InlineData("52998224715", False, False)>
    <InlineData("11111111111", False, False)>
    <InlineData("11222333000181", False, False)>
    Sub ValidaCNPJeCPF_ConferemOsDoisDigitos(documento As String, ehCNPJ As Boolean, valido As Boolean)
        Assert.Equal(valido, If(ehCNPJ, ValidaCNPJ(documento), validaCPF(documento)))
    End Sub

    <Theory>
    <InlineData("contato@empresa.com.br", True)>
    <InlineData(" nome.sobrenome@gmail.com ", True)>
    <InlineData("sem-arroba.com.br", False)>
    <InlineData("nome@dominio", False)>
    <InlineData("nome sobrenome@gmail.com", False)>
    <InlineData("", False)>
    Sub ValidaEmail_AsDuasFormasConcordam(email As String, valido As Boolean)
        Assert.Equal(valido, ValidaEmail(email))
        Assert.Equal(valido, ValidaEmail2(email))
    End Sub

    <Theory>
    <InlineData("  Rua São  João, 1º andar ", False, "Rua Sao Joao, 1o andar")>
    <InlineData("Açaí & <Cia> ""Ltda""", False, "Acai Cia Ltda")>
    <InlineData("78.045-000", True, "78045000")>
    <InlineData("01/02/2024", True, "01022024")>
    Sub PreparaStringNFe_LimpaComoOsChamadores(texto As String, somenteLetrasENumeros As Boolean, esperado As String)
        Assert.Equal(esperado, PreparaStringNFe(texto, True, somenteLetrasENumeros))
        If Not somenteLetrasENumeros Then Assert.Equal(esperado, texto.PreparaStringNFe(True))
    End Sub

    <Theory>
    <InlineData("2024-02-15", "2024-02-01", "2024-02-29")>
    <InlineData("2023-02-28", "2023-02-01", "2023-02-28")>
    <InlineData("2024-12-31", "2024-12-01", "2024-12-31")>
    Sub LimitesDoMesEDoAno(dia As String, primeiro As String, ultimo As String)
        Dim data As Date = Date.ParseExact(dia, "yyyy-MM-dd", CultureInfo.InvariantCulture).AddHours(15)
        Assert.Equal(Date.ParseExact(primeiro, "yyyy-MM-dd", CultureInfo.InvariantCulture), PrimeiroDiaMes(data))
        Assert.Equal(Date.ParseExact(ultimo, "yyyy-MM-dd", CultureInfo.InvariantCulture), UltimoDiaMes(data))
        Assert.Equal(New Date(data.Year, 1, 1), PrimeiroDiaAno(data))
        Assert.Equal(New Date(data.Year, 12, 31), UltimoDiaAno(data))
    End Sub

    <Fact>
    Sub WriteINI_CriaSecoesESubstituiAChave()
        Dim arquivo As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & "-Doc.ini")
        Try
            WriteINI("Platf", "Plat", "X", arquivo)
            WriteINI("Drv/Prov", "Drv", "Access", arquivo)
            WriteINI("platf", "PLAT", "Y", arquivo)
            WriteINI("Platf", "Nova", "", arquivo)
            Assert.Equal({"[Platf]", "Plat=Y", "Nova=", "[Drv/Prov]", "Drv=Access"}, File.ReadAllLines(arquivo))
        Finally
            File.Delete(arquivo)
        End Try
    End Sub

End Class
