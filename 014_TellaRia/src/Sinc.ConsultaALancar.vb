' Three async queries pull records for the current company from the remote sync API: receivables
' from areceber_erp, people from pessoas and payables from apagar_erp. Each one raises the busy
' flag tonomeiodeumaconversacombubble and checks connectivity if needed. It sends an authenticated
' GET and then loads a non-empty response into both a typed root object and the shared
' resultSDataset. Because every call replaces resultSDataset, callers must read it before starting
' the next query. Each method returns retorno, which is True only when records were loaded.
Imports System.Data.SqlClient
Imports Key.LOG
Imports Newtonsoft.Json
Imports System.Net.Http
Imports Newtonsoft.Json.Linq
Imports Key.Entidades
Imports MySqlConnector
Imports System.Data.Odbc
Imports System.Net
Imports System.Environment
Imports Wait.BLL

Partial Public Class Sinc

    Public Async Function ConsultaAreceber_ALANCAR_PorID_DA_EMPRESA() As Task(Of Boolean)

        ' retorno starts at False so every early exit or caught error reports no data.
        Me.retorno = False

        Try

            ' The busy flag is set before any await and cleared on every exit path below.
            tonomeiodeumaconversacombubble = True

            ' The connectivity probe runs only when temInternet is False; a True value skips it
            ' and goes straight to the request.
            If Me.temInternet = False Then

                Dim temConexao As Boolean = Await CheckForInternetConnectionAsync()

                If temConexao = False Then

                    Me.retorno = False

                    tonomeiodeumaconversacombubble = False
                    ' Exit Function here returns False, the default of the Boolean result, and the
                    ' flag has already been cleared because there is no Finally block.
                    Exit Function

                End If

            End If

            Dim pastaWeb As String = ""

            ' versaoTeste inserts the "version-test/" segment between the base URL and "api/1.1/",
            ' so test and live data use the same path otherwise.
            If versaoTeste = True Then
                pastaWeb = "version-test/"
            End If

            Dim httpClient As New HttpClient()
            ' The filter asks for records whose sinc_no_servidor equals the text "True", since
            ' concatenating the Boolean yields "True", and whose empresa equals
            ' oIDdaEmpresaBubble.
            Dim requestMessage As New HttpRequestMessage(HttpMethod.Get, My.Settings.Url_app_erp_sync & pastaWeb & "api/1.1/obj/areceber_erp?constraints=[{""key"":""sinc_no_servidor"",""constraint_type"":""equals"",""value"":""" & True & """},{""key"":""empresa"",""constraint_type"":""equals"",""value"":""" & oIDdaEmpresaBubble & """}]")

            requestMessage.Headers.Add("Authorization", "Bearer " & My.Settings.ApiToken)

            Dim hr = Await httpClient.SendAsync(requestMessage)

            ' Any non-2xx status throws here and lands in the Catch, so the OK check below only
            ' separates 200 from other 2xx codes such as 204, which leave retorno False.
            hr.EnsureSuccessStatusCode()

            If hr.StatusCode = HttpStatusCode.OK Then

                Dim strResponse = Await hr.Content.ReadAsStringAsync()

                ' The raw text is flattened only to detect an empty list: quotes, backslashes and
                ' four-space indents are removed, so a pretty-printed "results": [] becomes
                ' results: [] and matches the test below.
                Dim dec As String = strResponse.Replace("{\n    \", "").Replace("{\n", "").Replace("""", "").Replace("    ", "").Replace("\n\", "").Replace("\", "").Replace("n}n}", "")

                If dec.Trim.Contains("results: []") = False Then

                    ' Deserialization uses the original strResponse, not the flattened copy, so
                    ' the flattening never alters the data.
                    Dim dadosAreceber As ContasAreceber.Root = JsonConvert.DeserializeObject(Of ContasAreceber.Root)(strResponse)

                    desSerealizaAreceber = dadosAreceber

                    Dim XmlFileName As XmlReadMode

                    XmlFileName = XmlReadMode.Auto

                    resultSDataset = New DataSet

                    ' The same JSON is converted to an XML document, and ReadXml with
                    ' XmlReadMode.Auto infers tables and columns from its elements into a fresh
                    ' DataSet.
                    resultSDataset.ReadXml(New Xml.XmlNodeReader(JsonConvert.DeserializeXmlNode(strResponse)), XmlFileName)

                    Me.retorno = True

                Else

                    Me.retorno = False

                End If

            End If

            ' TestCorrect is awaited only when no exception occurred; if it throws after retorno
            ' was set True, the method still returns True after logging.
            Await TestCorrect()

        Catch ex As Exception

            Me._log = New KeyLog

            ' The wait dialog is closed here so a failed query does not leave it open.
            Wait.BLL.Wait.Close()

            Dim _logx As String = "Erros ConsultaAreceber_ALANCAR_PorID_DA_EMPRESA SINC"

            ' The log text joins Me.strResponse, the exception message and stack, the Windows user
            ' name and the current time, separated by line breaks and "|".
            Me.msgLog = "Erro no processo " & vbNewLine & Me.strResponse & vbNewLine & vbNewLine & ex.Message & vbNewLine & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Date.Now, DateFormat.GeneralDate)

            ' The entry goes to the fixed folder C:\ERPSYNC\LOG\ under the method-specific title
            ' in _logx.
            Me._log.Log("C:\ERPSYNC\LOG\", Me.msgLog, _logx)

            Me._log = Nothing

        End Try

        ' Reached after both success and a caught error, so the busy flag is always released
        ' except by the early exit above, which clears it itself.
        tonomeiodeumaconversacombubble = False

        Return Me.retorno

    End Function

    ''' <summary>
    ''' This is the same request flow aimed at the pessoas endpoint, with the result kept in
    ''' desSerealizaPessoas.
    ''' </summary>
    Public Async Function ConsultaPessoas_ACADASTRAR_PorID_DA_EMPRESA() As Task(Of Boolean)

        Me.retorno = False

        Try

            tonomeiodeumaconversacombubble = True

            If Me.temInternet = False Then

                Dim temConexao As Boolean = Await CheckForInternetConnectionAsync()

                If temConexao = False Then

                    Me.retorno = False

                    tonomeiodeumaconversacombubble = False
                    Exit Function

                End If

            End If

            Dim pastaWeb As String = ""

            If versaoTeste = True Then
                pastaWeb = "version-test/"
            End If

            Dim httpClient As New HttpClient()
            ' Only the object path differs from the receivables query; the sinc_no_servidor and
            ' empresa filters are identical.
            Dim requestMessage As New HttpRequestMessage(HttpMethod.Get, My.Settings.Url_app_erp_sync & pastaWeb & "api/1.1/obj/pessoas?constraints=[{""key"":""sinc_no_servidor"",""constraint_type"":""equals"",""value"":""" & True & """},{""key"":""empresa"",""constraint_type"":""equals"",""value"":""" & oIDdaEmpresaBubble & """}]")

            requestMessage.Headers.Add("Authorization", "Bearer " & My.Settings.ApiToken)

            Dim hr = Await httpClient.SendAsync(requestMessage)

            hr.EnsureSuccessStatusCode()

            If hr.StatusCode = HttpStatusCode.OK Then

                Dim strResponse = Await hr.Content.ReadAsStringAsync()

                Dim dec As String = strResponse.Replace("{\n    \", "").Replace("{\n", "").Replace("""", "").Replace("    ", "").Replace("\n\", "").Replace("\", "").Replace("n}n}", "")

                If dec.Trim.Contains("results: []") = False Then

                    ' The people payload is bound to Pessoas.Root, so its fields must match that
                    ' type for deserialization to succeed.
                    Dim dadosPessoas As Pessoas.Root = JsonConvert.DeserializeObject(Of Pessoas.Root)(strResponse)

                    desSerealizaPessoas = dadosPessoas

                    Dim XmlFileName As XmlReadMode

                    XmlFileName = XmlReadMode.Auto

                    ' Filling resultSDataset here discards whatever the receivables or payables
                    ' query left in it.
                    resultSDataset = New DataSet

                    resultSDataset.ReadXml(New Xml.XmlNodeReader(JsonConvert.DeserializeXmlNode(strResponse)), XmlFileName)

                    Me.retorno = True

                Else

                    Me.retorno = False

                End If

            End If

            Await TestCorrect()

        Catch ex As Exception

            Me._log = New KeyLog

            Wait.BLL.Wait.Close()

            Dim _logx As String = "Erros ConsultaPessoas_ACADASTRAR_PorID_DA_EMPRESA SINC"

            Me.msgLog = "Erro no processo " & vbNewLine & Me.strResponse & vbNewLine & vbNewLine & ex.Message & vbNewLine & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Date.Now, DateFormat.GeneralDate)

            Me._log.Log("C:\ERPSYNC\LOG\", Me.msgLog, _logx)

            Me._log = Nothing

        End Try

        tonomeiodeumaconversacombubble = False

        Return Me.retorno

    End Function

    ''' <summary>
    ''' This is the same flow for the apagar_erp endpoint, storing the typed result in
    ''' desSerealizaApagar.
    ''' </summary>
    Public Async Function ConsultaApagar_ALANCAR_PorID_DA_EMPRESA() As Task(Of Boolean)

        Me.retorno = False

        Try

            tonomeiodeumaconversacombubble = True

            If Me.temInternet = False Then

                Dim temConexao As Boolean = Await CheckForInternetConnectionAsync()

                If temConexao = False Then

                    Me.retorno = False

                    tonomeiodeumaconversacombubble = False
                    Exit Function

                End If

            End If

            Dim pastaWeb As String = ""

            If versaoTeste = True Then
                pastaWeb = "version-test/"
            End If

            Dim httpClient As New HttpClient()
            Dim requestMessage As New HttpRequestMessage(HttpMethod.Get, My.Settings.Url_app_erp_sync & pastaWeb & "api/1.1/obj/apagar_erp?constraints=[{""key"":""sinc_no_servidor"",""constraint_type"":""equals"",""value"":""" & True & """},{""key"":""empresa"",""constraint_type"":""equals"",""value"":""" & oIDdaEmpresaBubble & """}]")

            requestMessage.Headers.Add("Authorization", "Bearer " & My.Settings.ApiToken)

            Dim hr = Await httpClient.SendAsync(requestMessage)

            hr.EnsureSuccessStatusCode()

            If hr.StatusCode = HttpStatusCode.OK Then

                Dim strResponse = Await hr.Content.ReadAsStringAsync()

                Dim dec As String = strResponse.Replace("{\n    \", "").Replace("{\n", "").Replace("""", "").Replace("    ", "").Replace("\n\", "").Replace("\", "").Replace("n}n}", "")

                If dec.Trim.Contains("results: []") = False Then

                    ' The payables payload maps to ContasApagar.Root; a mismatch throws and is
                    ' logged under this method's title.
                    Dim dadosApagar As ContasApagar.Root = JsonConvert.DeserializeObject(Of ContasApagar.Root)(strResponse)

                    desSerealizaApagar = dadosApagar

                    Dim XmlFileName As XmlReadMode

                    XmlFileName = XmlReadMode.Auto

                    resultSDataset = New DataSet

                    resultSDataset.ReadXml(New Xml.XmlNodeReader(JsonConvert.DeserializeXmlNode(strResponse)), XmlFileName)

                    ' retorno becomes True only on this non-empty path; an empty results list
                    ' returns False without an error entry.
                    Me.retorno = True

                Else

                    Me.retorno = False

                End If

            End If

            Await TestCorrect()

        Catch ex As Exception

            Me._log = New KeyLog

            Wait.BLL.Wait.Close()

            Dim _logx As String = "Erros ConsultaApagar_ALANCAR_PorID_DA_EMPRESA SINC"

            Me.msgLog = "Erro no processo " & vbNewLine & Me.strResponse & vbNewLine & vbNewLine & ex.Message & vbNewLine & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Date.Now, DateFormat.GeneralDate)

            Me._log.Log("C:\ERPSYNC\LOG\", Me.msgLog, _logx)

            Me._log = Nothing

        End Try

        tonomeiodeumaconversacombubble = False

        Return Me.retorno

    End Function

End Class
