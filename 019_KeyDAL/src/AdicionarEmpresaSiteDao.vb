Imports System.Net

''' <summary>
''' Client of the vendor's registration site (its address is the setting UrlSiteRegistro). Each
''' call posts its fields to a page of the site and counts as accepted only when the answer starts
''' with OK. A refusal, an error status, or no answer at all (connection refused or host not
''' reached) gives False or "". No key is made here: a key comes only from the site's answer.
''' </summary>
Public Class AdicionarEmpresaSiteDao
    ''' <summary>Where the calls go; read from the setting, and may be pointed elsewhere.</summary>
    Public Shared Property UrlSite As String = My.Settings.UrlSiteRegistro

    Public strChave As String = ""
    Public _cnpj As String
    Public _dvenc As String
    Public _expira As String
    Public _concluido_periodo As String
    Public _strCOMANDOdeRerotno As String

    Public Function Cadastra_Cliente(ByVal ID As String, ByVal CNPJ As String, ByVal Ende As String, ByVal Cid As String,
                                     ByVal Bair As String, ByVal UF As String, ByVal NCLIFOR As String, ByVal Fone As String,
                                     ByVal Trato As String, ByVal DINSTAL As String, ByVal bloqueado As String) As Boolean
        Return Enviar("cadastra_cliente", "id", ID, "cnpj", CNPJ, "ende", Ende, "cid", Cid, "bair", Bair, "uf", UF,
                      "nclifor", NCLIFOR, "fone", Fone, "trato", Trato, "dinstal", DINSTAL, "bloqueado", bloqueado) <> ""
    End Function

    ''' <summary>On acceptance strChave holds the site's answer.</summary>
    Public Function Grava_Chave(ByVal Cnpj As String, ByVal dVenc As String, ByVal expira As String,
                                ByVal concluido_periodo As String, ByVal Dias As String, ByVal strCOMANDOdeRerotno As String) As Boolean
        strChave = Enviar("grava_chave", "cnpj", Cnpj, "dvenc", dVenc, "expira", expira, "concluido_periodo", concluido_periodo,
                          "dias", Dias, "comando", strCOMANDOdeRerotno)
        Return strChave <> ""
    End Function

    ''' <summary>The site's answer, or "" when it did not accept.</summary>
    Public Function Gerar(ByVal strCnpj As String, ByVal strTipo As String, ByVal blGravar As Boolean, ByVal cFant As String,
                          ByVal cEnde As String, ByVal cBair As String, ByVal cUF As String, ByVal cCid As String, ByVal cFone As String) As String
        Return Enviar("gerar", "cnpj", strCnpj, "tipo", strTipo, "gravar", blGravar.ToString, "fant", cFant, "ende", cEnde,
                      "bair", cBair, "uf", cUF, "cid", cCid, "fone", cFone)
    End Function

    ''' <summary>Posts the name/value pairs to the page; the answer when accepted, else "".</summary>
    Private Function Enviar(ByVal pagina As String, ByVal ParamArray campos() As String) As String
        Dim corpo As New Text.StringBuilder
        For i As Integer = 0 To campos.Length - 1 Step 2
            corpo.Append(If(i = 0, "", "&") & campos(i) & "=" & Uri.EscapeDataString(If(campos(i + 1), "")))
        Next
        Try
            Dim pedido As HttpWebRequest = CType(WebRequest.Create(UrlSite.TrimEnd("/"c) & "/" & pagina), HttpWebRequest)
            pedido.Method = "POST"
            pedido.Timeout = 15000
            pedido.ContentType = "application/x-www-form-urlencoded"
            Dim dados As Byte() = Text.Encoding.UTF8.GetBytes(corpo.ToString)
            Using s As IO.Stream = pedido.GetRequestStream()
                s.Write(dados, 0, dados.Length)
            End Using
            Using resposta As WebResponse = pedido.GetResponse(), leitor As New IO.StreamReader(resposta.GetResponseStream())
                Dim texto As String = leitor.ReadToEnd().Trim
                Return If(texto.StartsWith("OK"), texto, "")
            End Using
        Catch ex As WebException
            Return ""
        End Try
    End Function
End Class
