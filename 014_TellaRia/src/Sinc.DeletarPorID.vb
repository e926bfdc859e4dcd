' Two async routines that each delete one remote record through a REST DELETE call: one for an
' apagar_erp entry and one for a client address in enderecos_cliente. Each first ensures
' connectivity, then awaits a lookup whose outcome it reads from a shared field
' (desSerealizaApagar or desSerealizaenderecos_cliente) to get the first result's _id. It deletes
' that id on the cloud API, then awaits TestCorrect. The shared tonomeiodeumaconversacombubble
' flag is raised for the whole run and lowered on every exit path. Errors are written to a log
' file.
Imports System.Net
Imports Wait.BLL
Imports Key.Entidades
Imports Key.LOG
Imports MySql.Data.MySqlClient
Imports QRCoder
Imports System.Drawing.Imaging
Imports System.Net.Sockets
Imports RestSharp
Imports Newtonsoft.Json
Imports Extencoes_Solar.ext

Partial Public Class Sinc

    Public Async Function Deletar_ApagarporID(Optional id As Integer = 0, Optional DOC As String = "", Optional deletarmysql As Boolean = False) As Task
        tonomeiodeumaconversacombubble = True
        Try
            ' A probe runs only when temInternet is False; if it also fails, retorno becomes False
            ' and the flag is lowered before leaving, because the final reset below is skipped by
            ' Exit Function.
            If temInternet = False Then
                Dim resp As Boolean = Await CheckForInternetConnectionAsync()
                If resp = False Then
                    retorno = False
                    tonomeiodeumaconversacombubble = False
                    Exit Function
                End If
            End If


            Await ConsultaApagar_PorID_e_EMPRESA(id, DOC, "", deletarmysql)

            Dim idretorno As String = ""
            Try
                ' An empty or missing result list throws here, and the empty Catch leaves
                ' idretorno as "", which drives the fallback below.
                idretorno = desSerealizaApagar.response.results(0)._id

            Catch ex As Exception

            End Try

            ' When lookup by id finds nothing but a DOC was given, it retries by DOC alone,
            ' passing id 0. Otherwise it jumps straight to the delete path.
            If idretorno.Trim = "" And Not DOC.Trim = "" Then
                Await ConsultaApagar_PorID_e_EMPRESA(0, DOC, "", deletarmysql)
            Else
                GoTo pulo
            End If


            Try
                idretorno = desSerealizaApagar.response.results(0)._id
            Catch ex As Exception

            End Try

            ' If even the DOC lookup gave no id, the delete is skipped and control falls through
            ' to testar.
            If Not idretorno.Trim = "" Then
pulo:
                Try
                    ' This re-check covers the jump from above. A blank DOC with an empty lookup
                    ' lands here, throws, and goes to testar without sending a DELETE.
                    If desSerealizaApagar.response.results(0)._id Is Nothing Then
                        tonomeiodeumaconversacombubble = False
                        GoTo testar
                    End If
                Catch ex As Exception
                    tonomeiodeumaconversacombubble = False
                    GoTo testar
                End Try
                Dim options = New RestClientOptions(My.Settings.Url_app_erp_cloud)
                options.MaxTimeout = -1

                Dim vVR As String = ""
                ' For example, with versaoTeste True the path becomes
                ' "version-test/api/1.1/obj/apagar_erp/" followed by the looked-up _id.
                If versaoTeste = True Then
                    vVR = "version-test/"
                End If

                Dim client = New RestClient(options)
                Dim request = New RestRequest(My.Settings.Url_app_erp_cloud & vVR & "api/1.1/obj/apagar_erp/" & desSerealizaApagar.response.results(0)._id, Method.Delete)
                request.AddHeader("Authorization", "Bearer " & My.Settings.ApiToken2)

                Dim response As RestResponse = Await client.ExecuteAsync(request)


            End If

testar:
            ' Runs after a delete and after any skipped delete alike.
            Await TestCorrect()

        Catch ex As Exception
            ' Closes the wait window and writes the last strResponse, the exception details, the
            ' Windows user and the time under C:\SISTEMA\LOG\. The exception is not rethrown.
            _log = New KeyLog
            Wait.BLL.Wait.Close()
            Dim origem As String = "Erros Deletar_ApagarporID SINC"
            msgLog = "Erro no processo " & vbCrLf & strResponse & vbCrLf & vbCrLf & ex.Message & vbCrLf & ex.StackTrace() & "|" & Environment.UserName & "|" & FormatDateTime(DateTime.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)
            _log.Log("C:\SISTEMA\LOG\", msgLog, origem)
            _log = Nothing

        End Try
        tonomeiodeumaconversacombubble = False
    End Function


    Public Async Function Deletar_CLI_LOCAL_porID(clocal As Integer) As Task
        tonomeiodeumaconversacombubble = True
        Try
            If temInternet = False Then
                Dim resp As Boolean = Await CheckForInternetConnectionAsync()
                If resp = False Then
                    retorno = False
                    tonomeiodeumaconversacombubble = False
                    Exit Function
                End If
            End If


            ' This variant has no DOC fallback: a single lookup by local code decides whether
            ' anything is deleted.
            Await Consultacli_LOCAL_PorCODIGO_e_EMPRESA(clocal)

            Dim idretorno As String = ""
            Try
                idretorno = desSerealizaenderecos_cliente.response.results(0)._id

            Catch ex As Exception

            End Try


            Try
                ' A missing or null _id skips the DELETE but still reaches TestCorrect.
                If desSerealizaenderecos_cliente.response.results(0)._id Is Nothing Then
                    tonomeiodeumaconversacombubble = False
                    GoTo testar
                End If
            Catch ex As Exception
                tonomeiodeumaconversacombubble = False
                GoTo testar
            End Try
            Dim options = New RestClientOptions(My.Settings.Url_app_erp_cloud)
            options.MaxTimeout = -1

            Dim vVR As String = ""
            If versaoTeste = True Then
                vVR = "version-test/"
            End If

            Dim client = New RestClient(options)
            ' The same URL layout as above, but targeting the enderecos_cliente object.
            Dim request = New RestRequest(My.Settings.Url_app_erp_cloud & vVR & "api/1.1/obj/enderecos_cliente/" & desSerealizaenderecos_cliente.response.results(0)._id, Method.Delete)
            request.AddHeader("Authorization", "Bearer " & My.Settings.ApiToken2)

            Dim response As RestResponse = Await client.ExecuteAsync(request)

testar:
            Await TestCorrect()

        Catch ex As Exception
            _log = New KeyLog
            Wait.BLL.Wait.Close()
            Dim origem As String = "Erros Deletar_CLI_LOCAL_porID SINC"
            msgLog = "Erro no processo " & vbCrLf & strResponse & vbCrLf & vbCrLf & ex.Message & vbCrLf & ex.StackTrace() & "|" & Environment.UserName & "|" & FormatDateTime(DateTime.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)
            _log.Log("C:\SISTEMA\LOG\", msgLog, origem)
            _log = Nothing

        End Try
        ' The flag is reset here after both success and a logged error.
        tonomeiodeumaconversacombubble = False
    End Function


End Class
