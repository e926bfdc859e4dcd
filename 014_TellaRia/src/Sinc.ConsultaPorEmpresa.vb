' Looks up records for the current company in a remote REST data API, for three record kinds:
' payables, people and chart-of-accounts entries. Each function builds a GET URL whose JSON
' constraints filter on one key plus the company id in oIDdaEmpresaBubble, then sends it with a
' bearer token. Non-empty results are deserialized into the matching desSeraliza field. The shared
' retorno field holds the outcome. tonomeiodeumaconversacombubble is raised while a lookup runs.
' Callers should read the result field only after the returned task gives True.
Imports Financeiro.BLL.Info
Imports System
Imports System.Windows.Forms
Imports GENERIC.BLL.Empresa
Imports Key.Entidades.Info
Imports Key.LOG
Imports Loguin.Entidades.Info
Imports MySql.Data.MySqlClient
Imports Newtonsoft.Json
Imports System.Net
Imports System.Linq
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Threading.Tasks
Imports System.Web
Imports Unimake.Extensions
Imports Wait.BLL.Info

Partial Public Class Sinc

    Public Async Function ConsultaPagas_PorID_e_EMPRESA(ID As Integer, Optional ByVal DOC As String = "", Optional ByVal idBubble As String = "") As Task(Of Boolean)

        ' retorno is a class field, so it is reset first; otherwise a True left by an earlier
        ' lookup could be returned for this one.
        retorno = False

        Try

            ' The flag is raised before the connectivity probe, so the early-exit path below has
            ' to lower it again itself.
            tonomeiodeumaconversacombubble = True

            ' The network is probed only when temInternet is already False. A failed probe ends
            ' the call with False before any request is built.
            If Not temInternet Then
                Dim temInternet2 As Boolean = Await CheckForInternetConnectionAsync()
                If temInternet2 = False Then
                    retorno = False
                    tonomeiodeumaconversacombubble = False
                    Exit Function
                End If
            End If

            Dim strUrlVersionTest As String = ""

            ' In test mode the "version-test/" segment goes between the configured base URL and
            ' "api/1.1/...", selecting the test data set.
            If versaoTeste = True Then
                strUrlVersionTest = "version-test/"
            End If


            Dim Client As New HttpClient()

            Dim request As HttpRequestMessage
            ' Filter choice: a blank DOC with ID > 0 filters on id_recebidas. Any non-blank DOC
            ' filters on documento, even when ID is also set; for example, ID=5 with DOC="123"
            ' queries documento=123. Failing both, idBubble filters on _id. If none applies,
            ' request stays Nothing, the header call below raises, and the Catch path logs it and
            ' returns False.
            If DOC.Trim = "" And ID > 0 Then
                request = New HttpRequestMessage(HttpMethod.[Get], My.Settings.Url_app_sincservice & strUrlVersionTest & "api/1.1/obj/pagas_erp?constraints=[{""key"":""id_recebidas"",""constraint_type"":""equals"",""value"":""" & ID & """},{""key"":""empresa"",""constraint_type"":""equals"",""value"":""" & oIDdaEmpresaBubble & """}]")
            Else
                If DOC.Trim <> "" Then
                    request = New HttpRequestMessage(HttpMethod.[Get], My.Settings.Url_app_sincservice & strUrlVersionTest & "api/1.1/obj/pagas_erp?constraints=[{""key"":""documento"",""constraint_type"":""equals"",""value"":""" & DOC & """},{""key"":""empresa"",""constraint_type"":""equals"",""value"":""" & oIDdaEmpresaBubble & """}]")
                Else
                    If idBubble.Trim <> "" Then
                        request = New HttpRequestMessage(HttpMethod.[Get], My.Settings.Url_app_sincservice & strUrlVersionTest & "api/1.1/obj/pagas_erp?constraints=[{""key"":""_id"",""constraint_type"":""equals"",""value"":""" & idBubble & """},{""key"":""empresa"",""constraint_type"":""equals"",""value"":""" & oIDdaEmpresaBubble & """}]")
                    End If
                End If
            End If

            request.Headers.Add("Authorization", "Bearer " & My.Settings.ApiToken)

            Dim response As HttpResponseMessage = Await Client.SendAsync(request)
            ' EnsureSuccessStatusCode throws for non-2xx codes into the Catch block. So the OK
            ' test below only separates 200 from other 2xx codes, which leave retorno False.
            response.EnsureSuccessStatusCode()
            If response.StatusCode = HttpStatusCode.OK Then
                Dim strResponse As String = Await response.Content.ReadAsStringAsync()

                ' Stripping quotes, backslashes, escaped newlines and four-space indents turns a
                ' raw body such as "results": [] into results: [], so an empty list is caught by
                ' one plain text test.
                Dim CHECK As String = strResponse.Replace("{\n    \", "").Replace("{\n", "").Replace("""", "").Replace("    ", "").Replace("\n\", "").Replace("\", "").Replace("n}n}", "")

                If CHECK.Trim.Contains("results: []") = False Then
                    ' The original body, not the stripped CHECK text, is what gets deserialized.
                    Dim strResponse1 As ContasPagas.Root = JsonConvert.DeserializeObject(Of ContasPagas.Root)(strResponse)
                    ' The field is overwritten only when results are non-empty. After an empty
                    ' lookup it still holds the previous lookup's data.
                    Me.desSerealizaPagas = strResponse1
                    retorno = True
                End If

            End If

            Await TestCorrect()

        Catch ex As Exception
            ' Any exception inside the Try ends up here. The message combines the response text,
            ' error, stack trace, Windows user name and current time, and is written to the fixed
            ' log folder under a title naming this function.
            _log = New KeyLog()
            Wait.BLL.Wait.Close()
            Dim strTitulo As String = "Erros ConsultaPagas_PorID_e_EMPRESA SINC"
            msgLog = "Erro no processo " & vbCrLf & strResponse & vbCrLf & vbCrLf & ex.Message & vbCrLf & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Now, DateFormat.GeneralDate)
            _log.Log("C:\SISTEMA\LOG\", msgLog, strTitulo)
            _log = Nothing
        End Try

        ' Reached after both a normal run and a caught exception, so the in-progress flag is
        ' cleared on every path except the early offline exit, which clears it itself.
        tonomeiodeumaconversacombubble = False

        Return retorno
    End Function

    Public Async Function ConsultaPessoas_PorCClifor_e_EMPRESA(CClifor As Integer, Optional ByVal NClifor As String = "") As Task(Of Boolean)

        retorno = False

        Try

            tonomeiodeumaconversacombubble = True

            If Not temInternet Then
                Dim temInternet2 As Boolean = Await CheckForInternetConnectionAsync()
                If temInternet2 = False Then
                    retorno = False
                    tonomeiodeumaconversacombubble = False
                    Exit Function
                End If
            End If

            Dim strUrlVersionTest As String = ""

            If versaoTeste = True Then
                strUrlVersionTest = "version-test/"
            End If


            Dim Client As New HttpClient()

            Dim request As HttpRequestMessage

            ' A positive CClifor filters on cclifor. Otherwise nclifor is used with NClifor as
            ' given, so CClifor=0 with a blank NClifor still sends a query for an empty nclifor
            ' value.
            If CClifor > 0 Then
                request = New HttpRequestMessage(HttpMethod.[Get], My.Settings.Url_app_sincservice & strUrlVersionTest & "api/1.1/obj/pessoas?constraints=[{""key"":""cclifor"",""constraint_type"":""equals"",""value"":""" & CClifor & """},{""key"":""empresa"",""constraint_type"":""equals"",""value"":""" & oIDdaEmpresaBubble & """}]")
            Else
                request = New HttpRequestMessage(HttpMethod.[Get], My.Settings.Url_app_sincservice & strUrlVersionTest & "api/1.1/obj/pessoas?constraints=[{""key"":""nclifor"",""constraint_type"":""equals"",""value"":""" & NClifor & """},{""key"":""empresa"",""constraint_type"":""equals"",""value"":""" & oIDdaEmpresaBubble & """}]")
            End If


            request.Headers.Add("Authorization", "Bearer " & My.Settings.ApiToken)

            Dim response As HttpResponseMessage = Await Client.SendAsync(request)
            response.EnsureSuccessStatusCode()
            If response.StatusCode = HttpStatusCode.OK Then
                Dim strResponse As String = Await response.Content.ReadAsStringAsync()

                ' Same emptiness test as the payables lookup. An empty results list skips
                ' deserialization and leaves retorno False.
                Dim CHECK As String = strResponse.Replace("{\n    \", "").Replace("{\n", "").Replace("""", "").Replace("    ", "").Replace("\n\", "").Replace("\", "").Replace("n}n}", "")

                If CHECK.Trim.Contains("results: []") = False Then
                    Dim strResponse1 As Pessoas.Root = JsonConvert.DeserializeObject(Of Pessoas.Root)(strResponse)
                    ' Replaces the previously stored people result only when this query matched at
                    ' least one record.
                    Me.desSerealizaPessoas = strResponse1
                    retorno = True
                End If

            End If

            Await TestCorrect()

        Catch ex As Exception
            ' Logging mirrors the payables lookup; only the title differs, so log entries can be
            ' traced to this function.
            _log = New KeyLog()
            Wait.BLL.Wait.Close()
            Dim strTitulo As String = "Erros ConsultaPessoas_PorCClifor_e_EMPRESA SINC"
            msgLog = "Erro no processo " & vbCrLf & strResponse & vbCrLf & vbCrLf & ex.Message & vbCrLf & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Now, DateFormat.GeneralDate)
            _log.Log("C:\SISTEMA\LOG\", msgLog, strTitulo)
            _log = Nothing
        End Try

        tonomeiodeumaconversacombubble = False

        Return retorno
    End Function

    ''' <summary>
    ''' Has one filter key and no fallback branch, so any CConta value, including 0 or a negative
    ''' number, is sent as given together with the company id.
    ''' </summary>
    Public Async Function ConsultaPlanoDeContas_PorCConta_e_EMPRESA(CConta As Integer) As Task(Of Boolean)

        retorno = False

        Try

            tonomeiodeumaconversacombubble = True

            If Not temInternet Then
                Dim temInternet2 As Boolean = Await CheckForInternetConnectionAsync()
                If temInternet2 = False Then
                    retorno = False
                    tonomeiodeumaconversacombubble = False
                    Exit Function
                End If
            End If
            Dim strUrlVersionTest As String = ""

            If versaoTeste = True Then
                strUrlVersionTest = "version-test/"
            End If


            Dim Client As New HttpClient()
            Dim request As HttpRequestMessage

            ' The chart-of-accounts table takes the same constraints format as the other two
            ' lookups: cconta plus empresa, both compared with equals.
            request = New HttpRequestMessage(HttpMethod.[Get], My.Settings.Url_app_sincservice & strUrlVersionTest & "api/1.1/obj/plano_de_contas?constraints=[{""key"":""cconta"",""constraint_type"":""equals"",""value"":""" & CConta & """},{""key"":""empresa"",""constraint_type"":""equals"",""value"":""" & oIDdaEmpresaBubble & """}]")

            request.Headers.Add("Authorization", "Bearer " & My.Settings.ApiToken)

            Dim response As HttpResponseMessage = Await Client.SendAsync(request)
            response.EnsureSuccessStatusCode()
            If response.StatusCode = HttpStatusCode.OK Then
                Dim strResponse As String = Await response.Content.ReadAsStringAsync()

                Dim CHECK As String = strResponse.Replace("{\n    \", "").Replace("{\n", "").Replace("""", "").Replace("    ", "").Replace("\n\", "").Replace("\", "").Replace("n}n}", "")

                ' An empty results list leaves retorno False and the stored chart-of-accounts
                ' result untouched.
                If CHECK.Trim.Contains("results: []") = False Then
                    Dim strResponse1 As PlanodeContas.Root = JsonConvert.DeserializeObject(Of PlanodeContas.Root)(strResponse)
                    Me.desSerealizaPlanodeContas = strResponse1
                    retorno = True
                End If

            End If

            Await TestCorrect()

        Catch ex As Exception
            _log = New KeyLog()
            Wait.BLL.Wait.Close()
            Dim strTitulo As String = "Erros ConsultaPlanoDeContas_PorCConta_e_EMPRESA SINC"
            msgLog = "Erro no processo " & vbCrLf & strResponse & vbCrLf & vbCrLf & ex.Message & vbCrLf & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Now, DateFormat.GeneralDate)
            _log.Log("C:\SISTEMA\LOG\", msgLog, strTitulo)
            _log = Nothing
        End Try

        ' Clears the flag on both the normal and the caught-error paths before returning.
        tonomeiodeumaconversacombubble = False

        Return retorno
    End Function

End Class
