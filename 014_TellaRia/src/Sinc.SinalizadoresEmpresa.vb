' Sends PATCH requests that update single fields of one "empresa" record on the remote API
' identified by oIDdaEmpresaBubble, as multipart form data with a bearer token from settings. Each
' method raises the shared flag tonomeiodeumaconversacombubble while it runs and lowers it on
' every exit. Each method checks connectivity first and bails out with retorno = False when
' offline. Each inserts an optional "version-test" segment into the URL. Failures are written to a
' log under C:\JOIN\LOG\ rather than rethrown, so callers see no exception.
Imports System.Data.DataRow
Imports MySql.Data.MySqlClient
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Net
Imports System.Net.Http
Imports RestSharp
Imports System.Net.Http.Headers
Imports System.Web
Imports System.Globalization
Imports Key.Entidades
Imports GENERIC.BLL
Imports Financeiro.BLL
Imports System.Security.Cryptography
Imports System.Threading.Tasks
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Security.Permissions
Imports Key.LOG
Imports Wait.BLL
Imports System.Net.Mail
Imports System.Math
Imports Loguin.Entidades
Imports Extencoes_Solar.Solar.Extencao
Imports Extencoes_Solar.Solar.Extencao.ExtencaoSolar
Imports MySqlConnector

Partial Public Class Sinc

    ''' <summary>
    ''' Sets the record's xml_contator field to false, then keeps the response in Retornoresponse.
    ''' </summary>
    Public Async Function Atualizo_xml_contatorFalse() As Task
        ' These ServicePointManager settings are process-wide, so they also affect every other
        ' request the application makes after this call.
        ServicePointManager.Expect100Continue = True
        tonomeiodeumaconversacombubble = True
        System.Net.ServicePointManager.SecurityProtocol = _
        System.Net.SecurityProtocolType.Tls12

        Try

            ' The probe only runs when the cached temInternet flag is False; a True flag skips it
            ' entirely.
            If Me.temInternet = False Then
                Dim temConexao As Boolean = Await CheckForInternetConnectionAsync()
                If temConexao = False Then
                    Me.retorno = False
                    ' Return leaves the Try block without reaching the reset at the end of the
                    ' method, so the flag must be lowered here.
                    tonomeiodeumaconversacombubble = False
                    Return
                End If

            End If

            Dim versaojoin As String = ""

            ' When versaoTeste is set, "version-test" is placed between the settings base URL and
            ' "/api/1.1/...", so requests go to the test version of the same app.
            If versaoTeste = True Then
                versaojoin = "version-test"
            End If

            Dim options As New RestClientOptions(My.Settings.Url_app_erp_sync) With {
                .MaxTimeout = -1
            }

            Dim client = New RestClient(options)

            Dim request = New RestRequest(My.Settings.Url_app_erp_sync + versaojoin + "/api/1.1/obj/empresa/" + oIDdaEmpresaBubble, Method.Patch)

            request.AddHeader("Authorization", "Bearer " & My.Settings.ApiToken2)

            ' Forces a multipart body even though only simple parameters are added.
            request.AlwaysMultipartFormData = True

            Try
                request.AddParameter("xml_contator", False, True)

            Catch ex As Exception
            End Try

            Dim response As RestResponse = Await client.ExecuteAsync(request)

            ' The method only completes one second after the response arrives, so any caller
            ' awaiting it is held for that extra second.
            Await Task.Delay(1000)

            Retornoresponse = response

        Catch ex As Exception
            ' This path also closes the Wait UI. strResponse is a field that this method never
            ' sets, so the log carries whatever value it already holds.
            _log = New KeyLog

            Wait.BLL.Wait.Close()

            Dim _ErroLog As String = "Erros Atualizo_xml_contatorFalse SINC"


            msgLog = "Erro no processo " & vbCrLf &
            strResponse & vbCrLf & vbCrLf &
             ex.Message & vbCrLf &
             ex.StackTrace & "|" &
             Environment.UserName & "|" &
             FormatDateTime(DateTime.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)

            _log.Log("C:\JOIN\LOG\", msgLog, _ErroLog)

            _log = Nothing

        End Try
        ' Runs after a normal finish and after the Catch block alike, so the flag never stays
        ' raised on failure.
        tonomeiodeumaconversacombubble = False

    End Function

    ''' <summary>
    ''' Same flow as the xml_contator update, but it clears forcar_upgrade_local.
    ''' </summary>
    Public Async Function Atualizo_UpgradeFalse() As Task
        ServicePointManager.Expect100Continue = True
        tonomeiodeumaconversacombubble = True
        System.Net.ServicePointManager.SecurityProtocol = _
        System.Net.SecurityProtocolType.Tls12

        Try

            If Me.temInternet = False Then
                Dim temConexao As Boolean = Await CheckForInternetConnectionAsync()
                If temConexao = False Then
                    Me.retorno = False
                    tonomeiodeumaconversacombubble = False
                    Return
                End If

            End If

            Dim versaojoin As String = ""

            If versaoTeste = True Then
                versaojoin = "version-test"
            End If

            Dim options As New RestClientOptions(My.Settings.Url_app_erp_sync) With {
                .MaxTimeout = -1
            }

            Dim client = New RestClient(options)

            Dim request = New RestRequest(My.Settings.Url_app_erp_sync + versaojoin + "/api/1.1/obj/empresa/" + oIDdaEmpresaBubble, Method.Patch)

            request.AddHeader("Authorization", "Bearer " & My.Settings.ApiToken2)

            request.AlwaysMultipartFormData = True

            Try
                request.AddParameter("forcar_upgrade_local", False, True)

            Catch ex As Exception
            End Try

            Dim response As RestResponse = Await client.ExecuteAsync(request)

            Await Task.Delay(1000)

            Retornoresponse = response

        Catch ex As Exception
            _log = New KeyLog

            Wait.BLL.Wait.Close()

            Dim _ErroLog As String = "Erros Atualizo_UpgradeFalse SINC"


            msgLog = "Erro no processo " & vbCrLf &
            strResponse & vbCrLf & vbCrLf &
             ex.Message & vbCrLf &
             ex.StackTrace & "|" &
             Environment.UserName & "|" &
             FormatDateTime(DateTime.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)

            _log.Log("C:\JOIN\LOG\", msgLog, _ErroLog)

            _log = Nothing

        End Try
        tonomeiodeumaconversacombubble = False

    End Function

    ''' <summary>
    ''' Reports sync status and the user. Fields that are optional are only sent when supplied, and
    ''' any field that fails to build is silently omitted.
    ''' </summary>
    Public Async Function Atualizo_Sincronizando(sinc As Boolean, user_sincronizando As String, Optional ultima_conexao_join_erp As String = "", Optional versao_join As String = "", Optional forcar_upgrade_local As Boolean? = Nothing) As Task
        ServicePointManager.Expect100Continue = True
        tonomeiodeumaconversacombubble = True
        System.Net.ServicePointManager.SecurityProtocol = _
        System.Net.SecurityProtocolType.Tls12

        Try

            If Me.temInternet = False Then
                Dim temConexao As Boolean = Await CheckForInternetConnectionAsync()
                If temConexao = False Then
                    Me.retorno = False
                    tonomeiodeumaconversacombubble = False
                    Return
                End If

            End If

            Dim versaojoin As String = ""

            If versaoTeste = True Then
                versaojoin = "version-test"
            End If

            Dim options As New RestClientOptions(My.Settings.Url_app_erp_sync) With {
                .MaxTimeout = -1
            }

            Dim client = New RestClient(options)

            Dim request = New RestRequest(My.Settings.Url_app_erp_sync + versaojoin + "/api/1.1/obj/empresa/" + oIDdaEmpresaBubble, Method.Patch)

            request.AddHeader("Authorization", "Bearer " & My.Settings.ApiToken2)

            request.AlwaysMultipartFormData = True

            Try
                request.AddParameter("sincronizando", sinc, True)

            Catch ex As Exception
            End Try

            Try

                request.AddParameter("user_sincronizando", user_sincronizando, True)
            Catch ex As Exception
            End Try


            Try

                If Not ultima_conexao_join_erp = "" Then

                    Dim dataRaw As String = ultima_conexao_join_erp
                    ' Only the first 10 characters are converted to Date, so any time part is
                    ' dropped. An unparsable value throws into the empty Catch and the field is
                    ' not sent.
                    Dim olddata As Date = ExtencaoSolar.Left(dataRaw, 10)
                    ' A date-only value always formats with "12:00:00 AM", e.g. "MM/dd/yyyy
                    ' 12:00:00 AM".
                    Dim newData As String = olddata.ToString("MM/dd/yyyy hh:mm:ss tt", System.Globalization.CultureInfo.InvariantCulture)
                    ' That fixed midnight text is swapped for a "23:58" marker, which the next
                    ' replacement overwrites.
                    newData = newData.Replace("12:00:00 AM", "23:58")

                    ' The time sent is the current local time plus 4 hours in short-time format.
                    ' At 10:30 this gives 14:30, or its culture-specific form, so the result reads
                    ' "MM/dd/yyyy 14:30".
                    Dim oHora As String = FormatDateTime(DateAdd("h", 4, Date.Now), Microsoft.VisualBasic.DateFormat.ShortTime)

                    newData = newData.Replace("23:58", oHora)

                    request.AddParameter("ultima_conexao_join_erp", newData, True)

                End If
            Catch ex As Exception
            End Try

            Try

                If Not versao_join = "" Then
                    ' Truncated to at most 30 characters before sending.
                    request.AddParameter("versao_join", ExtencaoSolar.Left(versao_join.ToString, 30), True)
                End If
            Catch ex As Exception
            End Try

            Try

                ' Only HasValue is checked, so a supplied True and a supplied False both send
                ' False. Nothing supplied sends nothing.
                If forcar_upgrade_local.HasValue Then
                    request.AddParameter("forcar_upgrade_local", False, True)
                End If
            Catch ex As Exception
            End Try

            ' Unlike the other two methods, the response is not stored in Retornoresponse here,
            ' and there is no one-second delay. TestCorrect is awaited once the PATCH finishes.
            Dim response As RestResponse = Await client.ExecuteAsync(request)

            Await TestCorrect()

        Catch ex As Exception
            _log = New KeyLog

            Wait.BLL.Wait.Close()

            Dim _ErroLog As String = "Erros Atualizo_Sincronizando SINC"


            msgLog = "Erro no processo " & vbCrLf &
            strResponse & vbCrLf & vbCrLf &
             ex.Message & vbCrLf &
             ex.StackTrace & "|" &
             Environment.UserName & "|" &
             FormatDateTime(DateTime.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)

            _log.Log("C:\JOIN\LOG\", msgLog, _ErroLog)

            _log = Nothing

        End Try
        tonomeiodeumaconversacombubble = False

    End Function

End Class
