' Finds and deletes records on a remote REST data API (path api/1.1/obj/...), filtered by a code
' and the company id in oIDdaEmpresaBubble. Each method checks connectivity first, sets
' tonomeiodeumaconversacombubble for the length of the call, and prefixes the path with
' "version-test/" when versaoTeste is set. Lookups deserialize the reply into a shared field that
' later code reads, and the delete uses the field filled by an earlier lookup. Exceptions are
' caught, the wait dialog is closed and the error is written to the log folder, so callers never
' see an exception.
Imports System.Text.Encoding
Imports System.Drawing.Imaging
Imports System.Net
Imports System.Net.Http
Imports System.Runtime.InteropServices
Imports Key.Entidades
Imports Key.LOG
Imports System.Threading
Imports Newtonsoft.Json
Imports RestSharp
Partial Public Class Sinc
    ''' <summary>
    ''' Deletes the chart-of-accounts record matching CConta. It first runs the lookup, then deletes
    ''' the object whose _id is in the first result stored in desSerealizaPlanodeContas. It only
    ''' sets retorno when there is no connection.
    ''' </summary>
    Public Async Function Deletar_PlanodeContasPorCConta(Optional CConta As Integer = 0) As Task
        tonomeiodeumaconversacombubble = True
        Try
            ' temInternet is a cached flag, so the slower connectivity probe runs only when that
            ' flag is False.
            If Not Me.temInternet Then
                Dim temConexao As Boolean = Await CheckForInternetConnectionAsync()
                If Not temConexao Then
                    retorno = False
                    ' The flag is cleared here because Exit Function skips the reset after the Try
                    ' block.
                    tonomeiodeumaconversacombubble = False
                    Exit Function
                End If
            End If

            ' Must finish before the delete, since the record id is read from the state this
            ' lookup stores.
            Await ConsultaPlanoDeContas_PorCConta_e_EMPRESA(CConta)

            Dim options = New RestClientOptions(My.Settings.Url_app) With {
                .MaxTimeout = -1
            }
            Dim verTeste = ""
            If versaoTeste Then
                verTeste = "version-test/"
            End If
            Dim client = New RestClient(options)
            Dim request = New RestRequest(My.Settings.Url_app & verTeste & "api/1.1/obj/plano_de_contas/" & desSerealizaPlanodeContas.response.results(0)._id, Method.Delete)
            request.AddHeader("Authorization", "Bearer " & My.Settings.ApiToken2)
            Dim response As RestResponse = Await client.ExecuteAsync(request)
            ' The HTTP status is only written to the console and does not change retorno.
            Console.WriteLine(CInt(response.StatusCode))
            Await TestCorrect()
        Catch ex As Exception
            _log = New KeyLog
            Wait.BLL.Wait.Close()

            Dim msg = "Erros Deletar_PlanodeContasPorCConta SINC"
            ' strResponse is included so the log holds whatever reply text the class last stored.
            Me.msgLog = "Erro no processo " & vbNewLine & Me.strResponse & vbNewLine & vbNewLine & ex.Message & vbNewLine & ex.StackTrace & "|" & System.Environment.UserName & "|" & FormatDateTime(DateTime.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)
            Me._log.Log("C:\SISTEMA\LOG\", Me.msgLog, msg)
            Me._log = Nothing
        End Try
        tonomeiodeumaconversacombubble = False
    End Function
    ''' <summary>
    ''' Returns True only when the product query succeeds with status OK and at least one match,
    ''' with the parsed reply kept in desSerealizaProduto. A connection failure, an empty result or
    ''' an exception before the parse returns False.
    ''' </summary>
    Public Async Function ConsultaProduto_PorCODIGO_e_EMPRESA(Cprod As Integer) As System.Threading.Tasks.Task(Of Boolean)
        ' Cleared first so an earlier call's True cannot leak into this result.
        retorno = False
        Try
            tonomeiodeumaconversacombubble = True
            If Not Me.temInternet Then
                Dim temConexao As Boolean = Await CheckForInternetConnectionAsync()
                If Not temConexao Then
                    retorno = False
                    tonomeiodeumaconversacombubble = False
                    Exit Function
                End If
            End If

            Dim verTeste = ""
            If versaoTeste Then
                verTeste = "version-test/"
            End If

            Dim client As New HttpClient()
            ' The constraints are a JSON array in the query string, and both values are sent as
            ' strings. For example, Cprod = 15 becomes "value":"15", paired with an equals test on
            ' empresa.
            Dim request As New HttpRequestMessage(HttpMethod.Get, My.Settings.Url_app & verTeste & "api/1.1/obj/produto?constraints=[{""key"":""codigo"",""constraint_type"":""equals"",""value"":""" & Cprod & """},{""key"":""empresa"",""constraint_type"":""equals"",""value"":""" & oIDdaEmpresaBubble & """}]")
            request.Headers.Add("Authorization", "Bearer " & My.Settings.ApiToken2)

            Dim response As HttpResponseMessage = Await client.SendAsync(request)

            ' A reply outside 2xx throws here and goes to the Catch, so the OK test below only
            ' skips other 2xx codes, leaving False.
            response.EnsureSuccessStatusCode()

            If response.StatusCode = System.Net.HttpStatusCode.OK Then
                Dim responseContent As String = Await response.Content.ReadAsStringAsync()

                ' Quotes, backslashes and indentation are removed only to detect an empty set. A
                ' formatted line such as "results": [], reduces to results: [], which contains the
                ' marker.
                Dim sres As String = responseContent.Replace("{\n    \", "").Replace("{\n", "").Replace("""", "").Replace("    ", "").Replace("\n\", "").Replace("\", "").Replace("n}n}", "")
                If sres.Trim.Contains("results: []") Then

                Else
                    ' The original text is deserialized, not the stripped copy.
                    Dim objResponse As Produto.Root = JsonConvert.DeserializeObject(Of Produto.Root)(responseContent)
                    Me.desSerealizaProduto = objResponse
                    retorno = True
                End If
            End If

            ' If this throws after a match, retorno stays True, because the Catch does not reset
            ' it.
            Await TestCorrect()
        Catch ex As Exception
            _log = New KeyLog
            Wait.BLL.Wait.Close()

            Dim msg = "Erros ConsultaProduto_PorCODIGO_e_EMPRESA SINC"
            Me.msgLog = "Erro no processo " & vbNewLine & Me.strResponse & vbNewLine & vbNewLine & ex.Message & vbNewLine & ex.StackTrace & "|" & System.Environment.UserName & "|" & FormatDateTime(DateTime.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)
            Me._log.Log("C:\SISTEMA\LOG\", Me.msgLog, msg)
            Me._log = Nothing
        End Try
        tonomeiodeumaconversacombubble = False
        Return retorno
    End Function
    ''' <summary>
    ''' Works the same way as the product lookup, but queries enderecos_cliente by clocal and
    ''' company. On a match it stores the parsed reply in desSerealizaenderecos_cliente and returns
    ''' True.
    ''' </summary>
    Public Async Function Consultacli_LOCAL_PorCODIGO_e_EMPRESA(clocal As Integer) As System.Threading.Tasks.Task(Of Boolean)
        retorno = False
        Try
            tonomeiodeumaconversacombubble = True
            If Not Me.temInternet Then
                Dim temConexao As Boolean = Await CheckForInternetConnectionAsync()
                If Not temConexao Then
                    retorno = False
                    tonomeiodeumaconversacombubble = False
                    Exit Function
                End If
            End If

            Dim verTeste = ""
            If versaoTeste Then
                verTeste = "version-test/"
            End If

            Dim client As New HttpClient()
            Dim request As New HttpRequestMessage(HttpMethod.Get, My.Settings.Url_app & verTeste & "api/1.1/obj/enderecos_cliente?constraints=[{""key"":""clocal"",""constraint_type"":""equals"",""value"":""" & clocal & """},{""key"":""empresa"",""constraint_type"":""equals"",""value"":""" & oIDdaEmpresaBubble & """}]")
            request.Headers.Add("Authorization", "Bearer " & My.Settings.ApiToken2)

            Dim response As HttpResponseMessage = Await client.SendAsync(request)
            response.EnsureSuccessStatusCode()

            If response.StatusCode = System.Net.HttpStatusCode.OK Then
                Dim responseContent As String = Await response.Content.ReadAsStringAsync()

                ' Same empty-result detection as the product lookup. The raw responseContent is
                ' what gets parsed.
                Dim sres As String = responseContent.Replace("{\n    \", "").Replace("{\n", "").Replace("""", "").Replace("    ", "").Replace("\n\", "").Replace("\", "").Replace("n}n}", "")
                If sres.Trim.Contains("results: []") Then

                Else
                    Dim objResponse As enderecos_cliente.Root = JsonConvert.DeserializeObject(Of enderecos_cliente.Root)(responseContent)
                    Me.desSerealizaenderecos_cliente = objResponse
                    retorno = True
                End If
            End If

            Await TestCorrect()
        Catch ex As Exception
            _log = New KeyLog
            Wait.BLL.Wait.Close()

            Dim msg = "Erros Consultacli_LOCAL_PorCODIGO_e_EMPRESA SINC"
            Me.msgLog = "Erro no processo " & vbNewLine & Me.strResponse & vbNewLine & vbNewLine & ex.Message & vbNewLine & ex.StackTrace & "|" & System.Environment.UserName & "|" & FormatDateTime(DateTime.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)
            Me._log.Log("C:\SISTEMA\LOG\", Me.msgLog, msg)
            Me._log = Nothing
        End Try
        tonomeiodeumaconversacombubble = False
        Return retorno
    End Function
End Class
