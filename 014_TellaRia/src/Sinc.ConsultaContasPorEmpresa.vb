' Fetches receivable, payable and company-update records for the logged-in company's CGC from a
' remote web API and loads them into state shared across the class. Each method follows the same
' steps: it sets a busy flag, checks connectivity, builds a filtered GET URL, and checks whether
' the response is empty. If it is not, the JSON is kept both as a typed object and as a DataSet.
' The receivable and payable queries both overwrite resultSDataset, so a caller must read it
' before running the other query. Every method awaits TestCorrect on success and logs failures
' instead of rethrowing.
Imports System.Data.SqlClient
Imports System.Xml
Imports Newtonsoft.Json
Imports GENERICO.BLL
Imports System.Security.Cryptography
Imports System.Net
Imports Key.LOG
Imports Wait.BLL

Imports Extencoes_Solar
Imports Financeiro.BLL
Imports Key.Entidades
Imports System.Net.Http
Imports MySql.Data.MySqlClient

Partial Public Class Sinc

    ''' <summary>
    ''' Returns True only when the API returned at least one receivable for this CGC and the given
    ''' company id; an empty result, a non-200 success code or a caught error all leave False.
    ''' </summary>
    Public Async Function ConsultaAreceber_PorID_DA_EMPRESA(ByVal oiddaempresa As String) As Task(Of Boolean)
        retorno = False
        Try
            tonomeiodeumaconversacombubble = True
            ' The check runs only when temInternet is already False. When
            ' CheckForInternetConnectionAsync fails, Exit Function returns the default False and
            ' clears the busy flag first, since the reset near the end is skipped.
            If temInternet = False Then
                Dim resultInt As Boolean = Await CheckForInternetConnectionAsync()
                If resultInt = False Then
                    retorno = False
                    tonomeiodeumaconversacombubble = False
                    Exit Function
                End If
            End If

            Dim Rota As String = ""

            ' Rota is placed between the base URL and "api/", so test mode turns
            ' ".../api/1.1/obj/..." into ".../version-test/api/1.1/obj/...".
            If versaoTeste = True Then
                Rota = "version-test/"
            End If

            Dim httpClient1 As New System.Net.Http.HttpClient()
            ' In the interpolated string, doubled braces emit literal { } and doubled quotes emit
            ' ", so the query becomes a JSON array of two "equals" constraints, one on
            ' cpf_cnpj_cliente and one on empresa.
            Dim rqst1 As New HttpRequestMessage(HttpMethod.Get, $"{My.Settings.Url_app_erpcloud}{Rota}api/1.1/obj/areceber_erp?constraints=[{{""key"":""cpf_cnpj_cliente"",""constraint_type"":""equals"",""value"":""{DadosEmpresaLogada.CGC.ToString()}""}},{{""key"":""empresa"",""constraint_type"":""equals"",""value"":""{oiddaempresa}""}}]")
            rqst1.Headers.Add("Authorization", "Bearer " & My.Settings.ApiToken)

            Dim result1 As HttpResponseMessage = Await httpClient1.SendAsync(rqst1)
            ' Any non-2xx status throws here and goes to the catch, so the StatusCode test below
            ' only separates 200 from other 2xx codes.
            result1.EnsureSuccessStatusCode()

            If result1.StatusCode = HttpStatusCode.OK Then
                Dim respostaJson As String = Await result1.Content.ReadAsStringAsync()
                ' The stripped copy serves only the emptiness test. Removing quotes, backslashes
                ' and four-space indents turns "results": [] into results: [], while the raw
                ' respostaJson is what gets deserialized.
                Dim strResponsereplace = respostaJson.Replace("{\n    \", "").Replace("{\n", "").Replace("""", "").Replace("    ", "").Replace("\n\", "").Replace("\", "").Replace("n}n}", "")

                If strResponsereplace.Trim.Contains("results: []") Then
                Else
                    Dim areceber As ContasAreceber.Root = JsonConvert.DeserializeObject(Of ContasAreceber.Root)(respostaJson)
                    desSerealizaAreceber = areceber

                    Dim xmlRead As XmlReadMode
                    xmlRead = XmlReadMode.Auto

                    resultSDataset = New DataSet
                    ' The same JSON is also converted to XML and read into a fresh DataSet. If the
                    ' JSON cannot form a single XML document, the exception is caught and retorno
                    ' stays False.
                    resultSDataset.ReadXml(New XmlNodeReader(JsonConvert.DeserializeXmlNode(respostaJson)), xmlRead)
                    retorno = True
                End If
            End If

            ' TestCorrect runs after both empty and non-empty results. If it throws, retorno may
            ' already be True, and that value is still returned.
            Await TestCorrect()

        Catch ex As Exception
            _log = New KeyLog
            Wait.BLL.Wait.Close()
            Dim Formulario As String = "Erros ConsultaAreceber_PorID_DA_EMPRESA SINC"
            ' strResponse is not assigned in this method, so the log shows whatever value it
            ' already holds.
            msgLog = "Erro no processo " & vbNewLine & strResponse & vbNewLine & vbNewLine & ex.Message & vbNewLine & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Date.Now, DateFormat.GeneralDate)
            _log.Log("C:\JOIN\LOG\", msgLog, Formulario)
            _log = Nothing
        End Try
        ' Reached after a normal finish or a caught error, but not after the no-internet exit
        ' above.
        tonomeiodeumaconversacombubble = False
        Return retorno
    End Function

    ''' <summary>
    ''' Same flow as the receivable query, except the filter uses only the company CGC and has no
    ''' company id parameter. Its typed result goes to desSerealizaApagar.
    ''' </summary>
    Public Async Function ConsultaApagar_PorID_DA_EMPRESA() As Task(Of Boolean)
        retorno = False
        Try
            tonomeiodeumaconversacombubble = True
            If temInternet = False Then
                Dim resultInt As Boolean = Await CheckForInternetConnectionAsync()
                If resultInt = False Then
                    retorno = False
                    tonomeiodeumaconversacombubble = False
                    Exit Function
                End If
            End If

            Dim Rota As String = ""

            If versaoTeste = True Then
                Rota = "version-test/"
            End If

            Dim httpClient1 As New System.Net.Http.HttpClient()
            ' This is a single constraint on cpf_cnpj_cliente against the apagar_erp object.
            Dim rqst1 As New HttpRequestMessage(HttpMethod.Get, $"{My.Settings.Url_app_erpcloud}{Rota}api/1.1/obj/apagar_erp?constraints=[{{""key"":""cpf_cnpj_cliente"",""constraint_type"":""equals"",""value"":""{DadosEmpresaLogada.CGC.ToString()}""}}]")
            rqst1.Headers.Add("Authorization", "Bearer " & My.Settings.ApiToken)

            Dim result1 As HttpResponseMessage = Await httpClient1.SendAsync(rqst1)
            result1.EnsureSuccessStatusCode()

            If result1.StatusCode = HttpStatusCode.OK Then
                Dim respostaJson As String = Await result1.Content.ReadAsStringAsync()
                Dim strResponsereplace = respostaJson.Replace("{\n    \", "").Replace("{\n", "").Replace("""", "").Replace("    ", "").Replace("\n\", "").Replace("\", "").Replace("n}n}", "")

                If strResponsereplace.Trim.Contains("results: []") Then
                Else
                    Dim apagar As ContasApagar.Root = JsonConvert.DeserializeObject(Of ContasApagar.Root)(respostaJson)
                    desSerealizaApagar = apagar

                    Dim xmlRead As XmlReadMode
                    xmlRead = XmlReadMode.Auto

                    ' This replaces any DataSet left by the receivable query.
                    resultSDataset = New DataSet
                    resultSDataset.ReadXml(New XmlNodeReader(JsonConvert.DeserializeXmlNode(respostaJson)), xmlRead)
                    retorno = True
                End If
            End If

            Await TestCorrect()

        Catch ex As Exception
            _log = New KeyLog
            Wait.BLL.Wait.Close()
            Dim Formulario As String = "Erros ConsultaApagar_PorID_DA_EMPRESA SINC"
            msgLog = "Erro no processo " & vbNewLine & strResponse & vbNewLine & vbNewLine & ex.Message & vbNewLine & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Date.Now, DateFormat.GeneralDate)
            _log.Log("C:\JOIN\LOG\", msgLog, Formulario)
            _log = Nothing
        End Try
        tonomeiodeumaconversacombubble = False
        Return retorno
    End Function

    ''' <summary>
    ''' Returns True when at least one atualizar_dados_empresa record is flagged for update for this
    ''' company's CGC.
    ''' </summary>
    Public Async Function Verifica_seTemDadosAtualizarEmpresa() As Task(Of Boolean)
        retorno = False
        Try
            tonomeiodeumaconversacombubble = True
            If temInternet = False Then
                Dim resultInt As Boolean = Await CheckForInternetConnectionAsync()
                If resultInt = False Then
                    retorno = False
                    tonomeiodeumaconversacombubble = False
                    Exit Function
                End If
            End If

            Dim Rota As String = ""

            If versaoTeste = True Then
                Rota = "version-test/"
            End If

            Dim httpClient1 As New System.Net.Http.HttpClient()
            ' CStr(True) yields "True", so the first constraint matches records whose atualizar
            ' equals "True". The second constraint matches cpf_cnpj_empresa, not cpf_cnpj_cliente.
            Dim rqst1 As New HttpRequestMessage(HttpMethod.Get, $"{My.Settings.Url_app_erpcloud}{Rota}api/1.1/obj/atualizar_dados_empresa?constraints=[{{""key"":""atualizar"",""constraint_type"":""equals"",""value"":""{CStr(True)}""}},{{""key"":""cpf_cnpj_empresa"",""constraint_type"":""equals"",""value"":""{DadosEmpresaLogada.CGC.ToString()}""}}]")
            rqst1.Headers.Add("Authorization", "Bearer " & My.Settings.ApiToken)

            Dim result1 As HttpResponseMessage = Await httpClient1.SendAsync(rqst1)
            result1.EnsureSuccessStatusCode()

            If result1.StatusCode = HttpStatusCode.OK Then
                Dim respostaJson As String = Await result1.Content.ReadAsStringAsync()
                Dim strResponsereplace = respostaJson.Replace("{\n    \", "").Replace("{\n", "").Replace("""", "").Replace("    ", "").Replace("\n\", "").Replace("\", "").Replace("n}n}", "")

                If strResponsereplace.Trim.Contains("results: []") Then
                Else
                    Dim atualizarDados As Atualizar_dados_empresa.Root = JsonConvert.DeserializeObject(Of Atualizar_dados_empresa.Root)(respostaJson)
                    desSerealizaAtualizar_dados_empresa = atualizarDados

                    Dim xmlRead As XmlReadMode
                    xmlRead = XmlReadMode.Auto

                    ' The result goes to resultSDatasetADKS rather than resultSDataset, so it does
                    ' not overwrite receivable or payable data.
                    resultSDatasetADKS = New DataSet
                    resultSDatasetADKS.ReadXml(New XmlNodeReader(JsonConvert.DeserializeXmlNode(respostaJson)), xmlRead)
                    retorno = True
                End If
            End If

            Await TestCorrect()

        Catch ex As Exception
            _log = New KeyLog
            Wait.BLL.Wait.Close()
            Dim Formulario As String = "Erros Verifica_seTemDadosAtualizarEmpresa SINC"
            msgLog = "Erro no processo " & vbNewLine & strResponse & vbNewLine & vbNewLine & ex.Message & vbNewLine & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Date.Now, DateFormat.GeneralDate)
            _log.Log("C:\JOIN\LOG\", msgLog, Formulario)
            _log = Nothing
        End Try
        tonomeiodeumaconversacombubble = False
        Return retorno
    End Function
End Class
