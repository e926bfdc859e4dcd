' Sends batches of local records to a remote HTTP bulk endpoint and marks the rows that went
' through as sent in the local database. Each of the three methods follows the same path. It
' checks connectivity, turns the caller's JSON array into one object per line with
' UmObjetoPorLinha and posts it with a bearer token. On a clean reply it passes the same array to
' MarcaEnviadosSINC, then awaits TestCorrect. All of them share the class fields retornoBulk,
' sreponsea, strResponse and tonomeiodeumaconversacombubble. That last flag is raised on entry and
' lowered on every way out.
Imports GENERIC.BLL
Imports Wait.BLL
Imports Key.LOG
Imports MySql.Data.MySqlClient
Imports Key.Entidades
Imports GENERIC.BLL.BD
Imports GENERIC.BLL.Clipboard
Imports GENERIC.BLL.Cript
Imports GENERIC.BLL.Mensagens
Imports Newtonsoft.Json
Imports Financeiro.BLL
Imports System.IO.Compression
Imports System.Net
Imports Loguin.Entidades
Imports RestSharp
Imports System.Net.Http.Headers
Imports Org.Brcode
Imports QRCoder
Imports pix_payload_generator.net.PayloadGenerator
Imports pix_payload_generator.net

Partial Public Class Sinc
    ''' <summary>
    ''' Posts payables to the apagar_erp bulk object. bodystr must be a JSON array string, because
    ''' it is converted line by line and then reused to find which local rows to mark.
    ''' </summary>
    Public Async Function Adiciona_APagar_BULK(bodystr) As Task
        ' Reset before anything else, so a caller reading retornoBulk after an early return or an
        ' exception sees False and not the outcome of an earlier batch.
        retornoBulk = False

        Try
            ' Raised for the whole call and lowered both on the no-internet return and after the
            ' outer Try, so other code can tell a sync is running.
            tonomeiodeumaconversacombubble = True
            ' The live check runs only when the cached temInternet flag says the connection is
            ' down.
            If Not temInternet Then
                Dim ret = Await CheckForInternetConnectionAsync()
                If ret = False Then
                    retorno = False
                    tonomeiodeumaconversacombubble = False
                    Return
                End If
            End If

            Dim versao As String

            versao = ""
            ' With versaoTeste set, the path becomes base URL &
            ' "version-test/api/1.1/obj/apagar_erp/bulk" instead of base URL &
            ' "api/1.1/obj/apagar_erp/bulk".
            If versaoTeste Then versao = "version-test/"


            Dim optionsex As New RestClientOptions(My.Settings.Url_app_sincapi)
            optionsex.MaxTimeout = -1
            Dim clientex = New RestClient(optionsex)
            Dim requestex = New RestRequest(My.Settings.Url_app_sincapi & versao & "api/1.1/obj/apagar_erp/bulk", Method.Post)
            requestex.AddHeader("Authorization", "Bearer " & My.Settings.ApiToken2)
            requestex.AddHeader("Content-Type", "text/plain")
            ' The bulk endpoint takes one JSON object per line instead of a JSON array, so
            ' [{"a":1},{"b":2}] becomes {"a":1} and {"b":2} on two lines.
            Dim body = UmObjetoPorLinha(bodystr)

            requestex.AddParameter("text/plain", body, ParameterType.RequestBody)
            ' The response is kept in shared fields, so strResponse is what the error log below
            ' prints.
            Me.sreponsea = Await clientex.ExecuteAsync(requestex)
            strResponse = sreponsea.Content

            Try
                If Me.sreponsea.IsSuccessful Then
                    ' Any "error" substring anywhere in a successful reply counts as failure, for
                    ' example a single rejected line among ten. In that case retornoBulk stays
                    ' False and none of the rows are marked.
                    If sreponsea.Content.Contains("error") Then
                        Me.retornoBulk = False
                    Else
                        Me.retornoBulk = True
                        ' Only the payables that were sent, by their id_areceber, are marked.
                        Dim atualizou = MarcaEnviadosSINC("Apagar", "ID", bodystr, "id_areceber")

                    End If
                End If
                ' Runs whether or not the post succeeded. Any exception from the marking or from
                ' this call is swallowed here, so it never reaches the outer log.
                Await TestCorrect()
            Catch ex As Exception

            End Try
        Catch ex As Exception
            ' Reached only by failures before the response handling, such as building or sending
            ' the request. If nothing was read yet, strResponse still holds the content of an
            ' earlier call.
            _log = New KeyLog
            Wait.BLL.Wait.Close()
            Dim title = "Erros Adiciona_APagar_BULK SINC"
            msgLog = "Erro no processo " & vbCrLf & strResponse & vbCrLf & vbCrLf & ex.Message & vbCrLf & ex.StackTrace & "|" & System.Environment.UserName & "|" & FormatDateTime(Date.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)
            _log.Log("C:\JOIN\LOG\", msgLog, title)
            _log = Nothing

        End Try
        ' Lowered here for both the success and the logged-failure paths.
        tonomeiodeumaconversacombubble = False

    End Function
    ''' <summary>
    ''' Same flow as Adiciona_APagar_BULK, but for paid entries sent to the pagas_erp bulk object
    ''' and marked in CX_PAGAS.
    ''' </summary>
    Public Async Function Adiciona_Pagas_BULK(bodystr) As Task
        retornoBulk = False

        Try
            tonomeiodeumaconversacombubble = True
            If Not temInternet Then
                Dim ret = Await CheckForInternetConnectionAsync()
                If ret = False Then
                    retorno = False
                    tonomeiodeumaconversacombubble = False
                    Return
                End If
            End If

            Dim versao As String

            versao = ""
            If versaoTeste Then versao = "version-test/"


            Dim optionsex As New RestClientOptions(My.Settings.Url_app_sincapi)
            optionsex.MaxTimeout = -1
            Dim clientex = New RestClient(optionsex)
            Dim requestex = New RestRequest(My.Settings.Url_app_sincapi & versao & "api/1.1/obj/pagas_erp/bulk", Method.Post)
            requestex.AddHeader("Authorization", "Bearer " & My.Settings.ApiToken2)
            requestex.AddHeader("Content-Type", "text/plain")
            Dim body = UmObjetoPorLinha(bodystr)

            requestex.AddParameter("text/plain", body, ParameterType.RequestBody)
            Me.sreponsea = Await clientex.ExecuteAsync(requestex)
            strResponse = sreponsea.Content

            Try
                If Not Me.sreponsea.IsSuccessful Then
                    If sreponsea.Content.Contains("success") Then

                    End If
                End If
                ' As with payables, success needs both a 2xx result and no "error" text in the
                ' body.
                If Me.sreponsea.IsSuccessful Then
                    If sreponsea.Content.Contains("error") Then
                        Me.retornoBulk = False
                    Else
                        Me.retornoBulk = True
                        ' Only the paid entries that were sent, by their id_recebidas, are marked.
                        Dim atualizou = MarcaEnviadosSINC("CX_PAGAS", "ID", bodystr, "id_recebidas")

                    End If
                End If

                ' Awaited after every completed post, as in the other two methods.
                Await TestCorrect()
            Catch ex As Exception

            End Try
        Catch ex As Exception
            _log = New KeyLog
            Wait.BLL.Wait.Close()
            Dim title = "Erros Adiciona_Pagas_BULK SINC"
            msgLog = "Erro no processo " & vbCrLf & strResponse & vbCrLf & vbCrLf & ex.Message & vbCrLf & ex.StackTrace & "|" & System.Environment.UserName & "|" & FormatDateTime(Date.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)
            _log.Log("C:\JOIN\LOG\", msgLog, title)
            _log = Nothing

        End Try
        tonomeiodeumaconversacombubble = False

    End Function
    ''' <summary>
    ''' Same flow for client addresses. They go to the enderecos_cliente bulk object and are matched
    ''' back to cli_local through the clocal value, which serves as both the column and the JSON
    ''' key.
    ''' </summary>
    Public Async Function Adiciona_CLI_LOCAL_BULK(bodystr) As Task
        retornoBulk = False

        Try
            tonomeiodeumaconversacombubble = True
            If Not temInternet Then
                Dim ret = Await CheckForInternetConnectionAsync()
                If ret = False Then
                    retorno = False
                    tonomeiodeumaconversacombubble = False
                    Return
                End If
            End If

            Dim versao As String

            versao = ""
            If versaoTeste Then versao = "version-test/"


            Dim optionsex As New RestClientOptions(My.Settings.Url_app_sincapi)
            optionsex.MaxTimeout = -1
            Dim clientex = New RestClient(optionsex)
            Dim requestex = New RestRequest(My.Settings.Url_app_sincapi & versao & "api/1.1/obj/enderecos_cliente/bulk", Method.Post)
            requestex.AddHeader("Authorization", "Bearer " & My.Settings.ApiToken2)
            requestex.AddHeader("Content-Type", "text/plain")
            Dim body = UmObjetoPorLinha(bodystr)

            requestex.AddParameter("text/plain", body, ParameterType.RequestBody)
            Me.sreponsea = Await clientex.ExecuteAsync(requestex)
            strResponse = sreponsea.Content

            Try
                If Me.sreponsea.IsSuccessful Then
                    If sreponsea.Content.Contains("error") Then
                        Me.retornoBulk = False
                    Else
                        Me.retornoBulk = True
                        ' Only the addresses that were sent, by their clocal, are marked.
                        Dim atualizou = MarcaEnviadosSINC("cli_local", "clocal", bodystr, "clocal")

                    End If
                End If
                ' An exception here is swallowed by the inner Catch, as in the other methods.
                Await TestCorrect()
            Catch ex As Exception

            End Try
        Catch ex As Exception
            _log = New KeyLog
            Wait.BLL.Wait.Close()
            Dim title = "Erros Adiciona_CLI_LOCAL_BULK SINC"
            msgLog = "Erro no processo " & vbCrLf & strResponse & vbCrLf & vbCrLf & ex.Message & vbCrLf & ex.StackTrace & "|" & System.Environment.UserName & "|" & FormatDateTime(Date.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)
            _log.Log("C:\JOIN\LOG\", msgLog, title)
            _log = Nothing

        End Try
        ' Runs last on every path except the early no-internet return, which lowers the flag
        ' itself.
        tonomeiodeumaconversacombubble = False

    End Function
End Class
