' Wraps the Supabase REST interface (PostgREST) in a small client that checks for, inserts,
' updates and reads rows. It builds filter URLs of the form table?column=eq.value. One HttpClient,
' set up in the constructor with the key sent both as the apikey header and as a Bearer token,
' serves every request. All four methods catch exceptions and non-success statuses, log them to
' the console and return False or Nothing, so callers cannot tell an empty result from a failed
' call. The Shared fields are process-wide state that belongs to no instance; RegistroExiste
' writes versao_app_server.
Imports System
Imports System.Windows.Forms
Imports System.Drawing


Imports System.Net
Imports System.Net.Http
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Threading.Tasks


Imports MySql.Data.MySqlClient

Imports Financeiro.BLL
Imports Extencoes_Solar
Imports Key.Entidades
Imports Wait.BLL
Imports Key.Log
Imports Loguin.Entidades

Imports pix_payload_generator.net
Imports pix_payload_generator.net.Constants
Imports pix_payload_generator.net.Models

Imports GENERIC.BLL

Imports Unimake.Extensions

Imports Unimake.Utils.QRCodes
Imports Unimake.Extensions.DateTimeSpecialized
Imports Unimake.Extensions.IntegerSpecialized
Imports Unimake.Extensions.DoubleSpecialized
Imports Unimake.Extensions.Collections
Imports Unimake.Extensions.ByteArraySpecialized
Imports Unimake.Extensions.CollectionsGenerics
Imports Unimake.Extensions.StringSpecialized
Imports Unimake.Utils

Public Class SupabaseHttpClient

	Public Shared _imageX_pix_ As Image
	Public Shared _ConsultaGenericaBo As ConsultaGenericaBo
	Public Shared DadosEmpresaLogada As Key_Empresa

    ' --- CONFIGURAÇÕES DO SUPABASE (PROJETO JOIN_APP) ---
    Private ReadOnly _httpClient As HttpClient
    ''' <summary>
    ''' The initializer runs first, but the constructor assigns this field again, so the baseUrl
    ''' passed to New always replaces the setting.
    ''' </summary>
    Private ReadOnly _baseUrl As String = My.Settings.Url_supabase

    ''' <summary>
    ''' As with _baseUrl, the constructor's apiKey argument overwrites this settings value.
    ''' </summary>
    Private ReadOnly _apiKey As String = My.Settings.SupabaseApiKey
    Public Shared _lblSituacaoJOIN_ As String = ""
    Public Shared _lblAvisoBloqueio_ As String = ""
    Public Shared _stringToQrCode_ As String = ""


    Public Shared _textParcelas_ As String = ""
    Public Shared _somarCampoPIX_ As Double = 0.0
    Public Shared _status_ As String = "Ativa"
    Public Shared _situacao_ As String = "Sua empresa não possui parcelas em aberto com JOIN."
    Public Shared tonomeiodeumprocesso As Boolean = False

    ''' <summary>
    ''' Filled by RegistroExiste only when it queries the one hard-coded value; it stays empty until
    ''' such a call returns a row.
    ''' </summary>
    Public Shared versao_app_server As String = ""


    Public Sub New(baseUrl As String, apiKey As String)
        ' Trimming trailing slashes keeps the later "/rest/v1" from producing a double slash; a
        ' Nothing baseUrl throws here.
        _baseUrl = baseUrl.TrimEnd("/"c)

        _apiKey = apiKey

        ' Inicializar HttpClient com configurações apropriadas
        _httpClient = New HttpClient()

        ' Configurações adicionais se necessário
        _httpClient.DefaultRequestHeaders.Clear()
        ' The same key goes out as apikey and as the Bearer token, so every request runs with that
        ' key's role.
        _httpClient.DefaultRequestHeaders.Add("apikey", _apiKey)
        _httpClient.DefaultRequestHeaders.Add("Authorization", $"Bearer {_apiKey}")
    End Sub

    ''' <summary>
    ''' Asks for at most one matching row, selecting id and versao_app_cliente, and returns True
    ''' when the array has any element. Only valor is URL-escaped; tabela and campo go in verbatim.
    ''' Example: tabela "empresa", campo "cnpj", valor "a b" gives
    ''' .../rest/v1/empresa?cnpj=eq.a%20b&amp;select=id,versao_app_cliente&amp;limit=1.
    ''' </summary>
    Public Async Function RegistroExiste(tabela As String, campo As String, valor As String) As Threading.Tasks.Task(Of Boolean)
        Try
            Dim url = $"{_baseUrl}/rest/v1/{tabela}?{campo}=eq.{Uri.EscapeDataString(valor)}&select=id,versao_app_cliente&limit=1"


            Dim response = Await _httpClient.GetAsync(url)

            If response.IsSuccessStatusCode Then
                Dim json = Await response.Content.ReadAsStringAsync
                Dim result = JsonConvert.DeserializeObject(Of JArray)(json)

                ' For this one value, the returned row's versao_app_cliente is copied into the
                ' shared versao_app_server. Because of limit=1 the loop runs at most once, and
                ' with no row the field keeps its earlier value.
                If valor.ToString = "17065710000100" Then
                    For Each x As JToken In result
                        SupabaseHttpClient.versao_app_server = x("versao_app_cliente").ToString
                    Next
                End If

                Return result.Count > 0
            End If

            Return False
        Catch ex As Exception
            Console.WriteLine($"Erro ao verificar registro: {ex.Message}")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' POSTs dados as serialized by Newtonsoft, so its property names must match the table's
    ''' columns. With return=minimal the server sends no row back, so success is judged by the
    ''' status code alone.
    ''' </summary>
    Public Async Function Inserir(tabela As String, dados As Object) As Threading.Tasks.Task(Of Boolean)
        Try
            Dim url = $"{_baseUrl}/rest/v1/{tabela}"
            Dim json = JsonConvert.SerializeObject(dados)

            ' Log para depuração
            Console.WriteLine($"Dados a serem inseridos: {json}")

            Dim content = New StringContent(json)
            ' Replacing ContentType drops the charset parameter that StringContent added, but the
            ' body itself stays UTF-8 encoded.
            content.Headers.ContentType = New System.Net.Http.Headers.MediaTypeHeaderValue("application/json")
            ' Usar HttpRequestMessage para maior controle
            Using request = New HttpRequestMessage(HttpMethod.Post, url)
                request.Content = content

                ' Importante: Definir headers para resposta mínima
                request.Headers.Add("Prefer", "return=minimal")
                request.Headers.Add("x-supabase-auth", "service_role")

                Dim response = Await _httpClient.SendAsync(request)

                If response.IsSuccessStatusCode Then
                    Console.WriteLine($"Inserção bem-sucedida. Status: {response.StatusCode.ToString}")
                    Return True
                Else
                    Dim errorContent = Await response.Content.ReadAsStringAsync
                    Console.WriteLine($"Erro na inserção: {response.StatusCode}. Detalhes: {errorContent}")
                    Console.WriteLine($"URL: {url}")
                    Return False
                End If
            End Using
        Catch ex As Exception
            Console.WriteLine($"Exceção ao inserir registro: {ex.Message}")
            Console.WriteLine($"StackTrace: {ex.StackTrace}")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' PATCHes every row where campo equals valor, not just one. A success status with
    ''' return=minimal doesn't show how many rows matched, so True can also mean that nothing
    ''' changed.
    ''' </summary>
    Public Async Function Atualizar(tabela As String, campo As String, valor As String, dados As Object) As Threading.Tasks.Task(Of Boolean)
        Try
            Dim url = $"{_baseUrl}/rest/v1/{tabela}?{campo}=eq.{Uri.EscapeDataString(valor)}"
            Dim json = JsonConvert.SerializeObject(dados)

            Console.WriteLine($"Dados a serem atualizados: {json}")

            Dim content = New System.Net.Http.StringContent(json)
            content.Headers.ContentType = New System.Net.Http.Headers.MediaTypeHeaderValue("application/json")

            Using request = New HttpRequestMessage(New HttpMethod("PATCH"), url)
                request.Content = content

                ' Configurações adicionais para o RLS
                request.Headers.Add("Prefer", "return=minimal")
                request.Headers.Add("x-supabase-auth", "service_role")

                Dim response = Await _httpClient.SendAsync(request)

                If response.IsSuccessStatusCode Then
                    Console.WriteLine($"Atualização bem-sucedida. Status: {response.StatusCode.ToString}")
                    Return True
                Else
                    Dim errorContent = Await response.Content.ReadAsStringAsync
                    Console.WriteLine($"Erro na atualização: {response.StatusCode}. Detalhes: {errorContent}")
                    Return False
                End If
            End Using
        Catch ex As Exception
            Console.WriteLine($"Exceção ao atualizar registro: {ex.Message}")
            Console.WriteLine($"StackTrace: {ex.StackTrace}")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Deserializes the response array into List(Of T) and returns its first element. With no rows,
    ''' an error status or an exception it returns Nothing, which for a value type T is that type's
    ''' default, such as 0. campos goes into select unescaped, and the default "*" asks for all
    ''' columns.
    ''' </summary>
    Public Async Function ConsultarRegistro(Of T)(tabela As String, campo As String, valor As String, Optional campos As String = "*") As Task(Of T)
        Try
            ' Usando o filtro de query para buscar registro específico
            Dim url = $"{_baseUrl}/rest/v1/{tabela}?{campo}=eq.{Uri.EscapeDataString(valor)}&select={campos}"

            Using request = New HttpRequestMessage(HttpMethod.Get, url)
                ' Configurações adicionais se necessário
                request.Headers.Add("Prefer", "return=representation")

                Dim response = Await _httpClient.SendAsync(request)

                If response.IsSuccessStatusCode Then
                    Dim json = Await response.Content.ReadAsStringAsync
                    ' Newtonsoft matches T's properties to the JSON keys by name; keys that T
                    ' lacks are ignored, and properties that no key matches keep their defaults.
                    Dim resultados = JsonConvert.DeserializeObject(Of List(Of T))(json)

                    If resultados IsNot Nothing AndAlso resultados.Count > 0 Then
                        Return resultados(0)
                    End If
                Else
                    Dim errorContent = Await response.Content.ReadAsStringAsync
                    Console.WriteLine($"Erro na consulta: {response.StatusCode}. Detalhes: {errorContent}")
                End If
            End Using

            Return Nothing
        Catch ex As Exception
            Console.WriteLine($"Exceção ao consultar registro: {ex.Message}")
            Console.WriteLine($"StackTrace: {ex.StackTrace}")
            Return Nothing
        End Try
    End Function


End Class
