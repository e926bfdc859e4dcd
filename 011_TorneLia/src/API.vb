Imports System.Collections.Specialized
Imports System.IO
Imports System.Net

''' <summary>
''' Client of the vendor's licence server (its address is the setting UrlServidorLicencas): each
''' call posts its fields to a page of the server and returns the answer's text. An error status or
''' no answer raises the WebException to the caller.
''' </summary>
Public Class API

    Private Function Enviar(pagina As String, ParamArray campos As Object()) As String
        Dim valores As New NameValueCollection
        For i = 0 To campos.Length - 1 Step 2
            valores.Add(CStr(campos(i)), Convert.ToString(campos(i + 1)))
        Next
        Using cliente As New WebClient
            Return Text.Encoding.UTF8.GetString(cliente.UploadValues(My.Settings.UrlServidorLicencas & pagina, valores))
        End Using
    End Function

    Public Function ConsultaClientes(pagina As String, campo As String, valor As String) As String
        Return Enviar(pagina, campo, valor)
    End Function

    Public Function AdicionaClientes(pagina As String, cpf_cnpj As String, dias_para_vencer As Integer, cadastro As Date,
                                     conectado As Integer, responsavel As String, nome As String, fantasia As String, ativo As Boolean) As String
        Return Enviar(pagina, "cpf_cnpj", cpf_cnpj, "dias_para_vencer", dias_para_vencer, "cadastro", cadastro, "conectado", conectado,
                      "responsavel", responsavel, "nome", nome, "fantasia", fantasia, "ativo", ativo)
    End Function

    Public Function AtualizarStatusConexao(pagina As String, cpf_cnpj As String, conectado As Integer, ultimo_login As Date) As String
        Return Enviar(pagina, "cpf_cnpj", cpf_cnpj, "conectado", conectado, "ultimo_login", ultimo_login)
    End Function

    Public Function AtualizaIdTeamviewer(pagina As String, cpf_cnpj As String, idTeam As Integer, senhateam As String) As String
        Return Enviar(pagina, "cpf_cnpj", cpf_cnpj, "idteam", idTeam, "senhateam", senhateam)
    End Function

    Public Function ConsultaChavedeRegistro(cpf_cnpj As String) As String
        Return Enviar("buscachaveregistro.php", "cpf_cnpj", cpf_cnpj)
    End Function

    Public Function BuscarComandos(cpf_cnpj As String) As String
        Return Enviar("buscacomandos.php", "cpf_cnpj", cpf_cnpj)
    End Function

    Public Function Atualizarcomando(id As Integer) As String
        Return Enviar("atualizarcomando.php", "id", id)
    End Function

    Public Function BuscarVersaoCliente(cpf_cnpj As String) As String
        Return Enviar("buscaversaocliente.php", "cpf_cnpj", cpf_cnpj)
    End Function

    Public Function IncluirVersao(cpf_cnpj As String, versao As String) As String
        Return Enviar("incluirversao.php", "cpf_cnpj", cpf_cnpj, "versao", versao)
    End Function

    Public Function AtualizaVersaoCliente(idversao As Integer, versao As String) As String
        Return Enviar("atualizaversaocliente.php", "idversao", idversao, "versao", versao)
    End Function

    Public Function AtualizaImagemPrintTelaCliente(cpf_cnpj As String, print As Byte()) As Stream
        Return New MemoryStream(Text.Encoding.UTF8.GetBytes(Enviar("atualizaprinttela.php", "cpf_cnpj", cpf_cnpj, "print", Convert.ToBase64String(print))))
    End Function

    Public Function AtualizoDiasInativo() As String
        Return Enviar("atualizodiasinativo.php")
    End Function

    Public Function LogoutPorInatividade() As String
        Return Enviar("logoutporinatividade.php")
    End Function

End Class
