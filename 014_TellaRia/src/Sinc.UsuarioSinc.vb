' Two async REST calls to a remote sync service: one posts a user and company to register them for
' sync, the other asks whether a user in the current company may sync. Both set the shared flag
' tonomeiodeumaconversacombubble to True while they run and clear it before returning. They probe
' connectivity first unless temInternet is already True, and add "version-test/" to the path when
' versaoTeste is set. After the request they await TestCorrect. Exceptions are not rethrown: they
' close the wait dialog and write a log entry under C:\JOIN\LOG\.
Imports Key.Entidades
Imports GENERIC.BLL
Imports Key.LOG
Imports System.Data.SqlClient
Imports System.Net
Imports Newtonsoft.Json
Imports RestSharp

Imports Extencoes_Solar.CorExtensions
Imports Extencoes_Solar.DateExtensions
Imports Extencoes_Solar.StringExtensions
Imports Extencoes_Solar.MD5



Partial Public Class Sinc



    ''' <summary>
    ''' Sends user_join and empresa as multipart form fields in a POST to the user_sinc workflow.
    ''' The response is only written to the console and its status is never checked, so a failed
    ''' request still goes on to TestCorrect.
    ''' </summary>
    Public Async Function AdicionaUser_Sinc(user_join As String, empresa As String) As Task


        'tonomeiodeumaconversacombubble=false soltara o laço encerrando a funçao de inserir item
        tonomeiodeumaconversacombubble = True

        Try

            ' The probe runs only when temInternet is False. On failure the shared retorno and the
            ' flag are both set False here, because Exit Function skips the reset at the end.
            If temInternet = False Then
                If Await CheckForInternetConnectionAsync() = False Then
                    retorno = False
                    tonomeiodeumaconversacombubble = False
                    Exit Function
                End If
            End If


            Dim urlJoin As String = ""
            If versaoTeste Then
                urlJoin = "version-test/"
            End If

            Dim optionsClient As RestClientOptions
            optionsClient = New RestClientOptions(My.Settings.Url_app_erp_sync)
            optionsClient.MaxTimeout = -1
            Dim client As New RestClient(optionsClient)
            Dim request As New RestRequest(My.Settings.Url_apptest_erp_sync & urlJoin & "api/1.1/wf/user_sinc", Method.Post)
            request.AddHeader("Authorization", "Bearer " & My.Settings.ApiToken)
            request.AlwaysMultipartFormData = True
            request.AddParameter("user_join", user_join)
            request.AddParameter("empresa", empresa)
            Dim response As RestResponse = Await client.ExecuteAsync(request)
            Console.WriteLine(response.Content)

            Await TestCorrect()

        Catch ex As Exception

            ' A fresh KeyLog is created for each error and released after writing. This function
            ' never sets strResponse, so the log shows whatever content an earlier call left
            ' there.
            _log = New KeyLog

            Wait.BLL.Wait.Close()

            Dim erro As Exception = ex
            Dim oTitulo As String
            oTitulo = "Erros AdicionaUser_Sinc SINC"
            msgLog = "Erro no processo " & vbNewLine & strResponse & vbNewLine & vbNewLine & erro.Message & vbNewLine & erro.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Date.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)

            _log.Log("C:\JOIN\LOG\", msgLog, oTitulo)
            _log = Nothing

        End Try

        'tonomeiodeumaconversacombubble=false soltara o laço encerrando a funçao de inserir item
        tonomeiodeumaconversacombubble = False

    End Function

    ''' <summary>
    ''' Returns True only when the first matching record has pode_sincr True. No connection, a
    ''' non-OK status or any exception all leave pode False.
    ''' </summary>
    Public Async Function VerseoUsuario_podeSinc(user_join As String) As Task(Of Boolean)

        Dim pode As Boolean = False

        'tonomeiodeumaconversacombubble=false soltara o laço encerrando a funçao de inserir item
        tonomeiodeumaconversacombubble = True

        Try

            ' Sets TLS 1.2 for the whole process before the request goes out.
            ServicePointManager.Expect100Continue = True
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
            If temInternet = False Then
                If Await CheckForInternetConnectionAsync() = False Then
                    pode = False
                    tonomeiodeumaconversacombubble = False
                    Exit Function
                End If
            End If


            Dim urlJoin As String = ""
            If versaoTeste Then
                urlJoin = "version-test/"
            End If

            Dim optionsClient As RestClientOptions
            optionsClient = New RestClientOptions(My.Settings.Url_app_erp_sync)
            optionsClient.MaxTimeout = -1
            Dim client As New RestClient(optionsClient)
            ' Builds the constraints JSON by concatenation to match users_erp records on user_join
            ' and on empresa equal to oIDdaEmpresaBubble. For example, user "ana" gives the
            ' constraint value "ana".
            Dim request As New RestRequest(My.Settings.Url_app_erp_sync & urlJoin & "api/1.1/obj/users_erp?constraints=[{""key"":""user_join"",""constraint_type"":""equals"",""value"":""" & user_join & """},{""key"":""empresa"",""constraint_type"":""equals"",""value"":""" & oIDdaEmpresaBubble & """}]", Method.Get)
            request.AddHeader("Authorization", "Bearer " & My.Settings.ApiToken)

            Dim response As RestResponse = Await client.ExecuteAsync(request)
            ' Stores the raw content in the shared strResponse, where error logs in either
            ' function can pick it up.
            strResponse = response.Content


            If response.StatusCode = HttpStatusCode.OK Then
                Dim strJson As String
                If response.StatusCode = HttpStatusCode.OK Then
                    strJson = JsonConvert.SerializeObject(response.Content)
                    ' The result lands in the shared deSerealizausers_sinc. An empty results list
                    ' makes results(0) throw, and the catch below leaves pode False.
                    deSerealizausers_sinc = JsonConvert.DeserializeObject(Of User_sinc.Root)(response.Content)
                    If deSerealizausers_sinc.response.results(0).pode_sincr Then
                        pode = True
                    End If
                End If

            End If

            Console.WriteLine(response.Content)


            Await TestCorrect()

        Catch ex As Exception

            _log = New KeyLog

            Wait.BLL.Wait.Close()

            Dim erro As Exception = ex
            Dim oTitulo As String
            oTitulo = "Erros VerseoUsuario_podeSinc SINC"
            msgLog = "Erro no processo " & vbNewLine & strResponse & vbNewLine & vbNewLine & erro.Message & vbNewLine & erro.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Date.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)

            _log.Log("C:\JOIN\LOG\", msgLog, oTitulo)
            _log = Nothing

        End Try

        'tonomeiodeumaconversacombubble=false soltara o laço encerrando a funçao de inserir item
        tonomeiodeumaconversacombubble = False
        ' This point is also reached after the catch, so logged errors still return False.
        Return pode

    End Function


End Class
