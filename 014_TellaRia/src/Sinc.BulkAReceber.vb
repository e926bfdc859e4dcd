' Uploads records in bulk to three remote object endpoints: products, receivables and received
' payments. Each method checks connectivity, builds an authenticated POST, sends the body through
' UmObjetoPorLinha, and judges the reply. Only when the reply is a success with no "error" text
' does it call MarcaEnviadosSINC. The methods share class state: tonomeiodeumaconversacombubble
' stays True while a call runs, retornoBulk holds the outcome, and sreponsea and strResponse hold
' the last reply. TestCorrect is awaited after every reply, whatever its outcome, and the outer
' Catch logs anything else that fails.
Imports Key.Entidades
Imports Key.LOG
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Net
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports RestSharp


Partial Public Class Sinc


    ''' <summary>
    ''' Posts product records from bodystr to the produto bulk endpoint and sets retornoBulk to True
    ''' only on an accepted reply.
    ''' </summary>
    Public Async Function Adiciona_Produtos_BULK(bodystr) As Task

        ' Reset first so that any early exit or exception leaves the result False.
        retornoBulk = False

        Try
            ' Raised before the connectivity check, so each exit path must lower it again, as the
            ' early exit below and the final line both do.
            tonomeiodeumaconversacombubble = True
            ' The network check runs only when temInternet is already False, so a True value skips
            ' it entirely.
            If temInternet = False Then
                Dim conectado As Boolean = Await CheckForInternetConnectionAsync()
                If conectado = False Then
                    retorno = False
                    tonomeiodeumaconversacombubble = False
                    Exit Function
                End If
            End If

            Dim versaoUrl As String = ""

            ' In test mode the path gains a segment, e.g. base & "version-test/" &
            ' "api/1.1/obj/produto/bulk".
            If versaoTeste = True Then
                versaoUrl = "version-test/"
            End If
            Dim options = New RestClientOptions(My.Settings.Url_app_cloudvendor) With {
                          .MaxTimeout = -1
                          }
            Dim client = New RestClient(options)
            ' The resource is a full absolute URL, so it is used as given rather than joined to
            ' the base passed in options.
            Dim request = New RestRequest(My.Settings.Url_app_cloudvendor & versaoUrl & "api/1.1/obj/produto/bulk", Method.Post)
            request.AddHeader("Authorization", "Bearer " & My.Settings.ApiToken)
            request.AddHeader("Content-Type", "text/plain")

            ' The raw body is sent as text/plain after UmObjetoPorLinha reshapes it, which suits a
            ' bulk endpoint that takes one record per line.
            request.AddParameter("text/plain", UmObjetoPorLinha(bodystr), ParameterType.RequestBody)

            sreponsea = Await client.ExecuteAsync(request)

            Try

                If sreponsea.IsSuccessful Then

                    ' A 2xx reply still counts as a failure if the text "error" appears anywhere
                    ' in its content, even inside a single record's result.
                    If sreponsea.Content.Contains("error") Then
                        retornoBulk = False
                    Else
                        retornoBulk = True

                        ' Receives the original bodystr, not the reshaped text, along with the
                        ' names that identify which records to mark.
                        Dim ret2 = MarcaEnviadosSINC("PRODUTO", "Cprod", bodystr, "codigo")
                    End If
                End If

                ' Awaited after every reply, whether or not the upload succeeded.
                Await TestCorrect()
            Catch ex As Exception

            End Try
        Catch ex As Exception
            _log = New KeyLog()
            Wait.BLL.Wait.Close()
            Dim origemLogErro = "Erros Adiciona_Produtos_BULK SINC"
            ' strResponse is read here but is not assigned in this method, so it holds whatever an
            ' earlier call left in it.
            msgLog = "Erro no processo " & vbNewLine & strResponse & vbNewLine & vbNewLine & ex.Message & vbNewLine & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(DateTime.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)
            _log.Log("C:\SISTEMA\LOG\", msgLog, origemLogErro)
            _log = Nothing
        End Try
        tonomeiodeumaconversacombubble = False
    End Function


    ''' <summary>
    ''' Same flow as Adiciona_Produtos_BULK, aimed at the areceber_erp endpoint, with different
    ''' marking arguments.
    ''' </summary>
    Public Async Function Adiciona_AReceber_BULK(bodystr) As Task

        retornoBulk = False

        Try
            tonomeiodeumaconversacombubble = True
            If temInternet = False Then
                Dim conectado As Boolean = Await CheckForInternetConnectionAsync()
                If conectado = False Then
                    retorno = False
                    tonomeiodeumaconversacombubble = False
                    Exit Function
                End If
            End If

            Dim versaoUrl As String = ""

            If versaoTeste = True Then
                versaoUrl = "version-test/"
            End If
            Dim options = New RestClientOptions(My.Settings.Url_app_cloudvendor) With {
                          .MaxTimeout = -1
                          }
            Dim client = New RestClient(options)
            Dim request = New RestRequest(My.Settings.Url_app_cloudvendor & versaoUrl & "api/1.1/obj/areceber_erp/bulk", Method.Post)
            request.AddHeader("Authorization", "Bearer " & My.Settings.ApiToken)
            request.AddHeader("Content-Type", "text/plain")

            request.AddParameter("text/plain", UmObjetoPorLinha(bodystr), ParameterType.RequestBody)

            sreponsea = Await client.ExecuteAsync(request)
            ' Stores the reply body so that the error log below includes this call's response.
            Me.strResponse = Me.sreponsea.Content
            Try

                If sreponsea.IsSuccessful Then

                    If sreponsea.Content.Contains("error") Then
                        retornoBulk = False
                    Else
                        retornoBulk = True

                        ' Marks the receivable records as sent, keyed by ID and id_areceber.
                        Dim ret2 = MarcaEnviadosSINC("Areceber", "ID", bodystr, "id_areceber")
                    End If
                End If

                Await TestCorrect()
            Catch ex As Exception

            End Try
        Catch ex As Exception
            _log = New KeyLog()
            Wait.BLL.Wait.Close()
            Dim origemLogErro = "Erros Adiciona_AReceber_BULK SINC"
            msgLog = "Erro no processo " & vbNewLine & strResponse & vbNewLine & vbNewLine & ex.Message & vbNewLine & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(DateTime.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)
            _log.Log("C:\SISTEMA\LOG\", msgLog, origemLogErro)
            _log = Nothing
        End Try
        tonomeiodeumaconversacombubble = False
    End Function


    ''' <summary>
    ''' Same flow, aimed at the recebidas_erp endpoint; successful records are marked through
    ''' CX_RECEBIDAS.
    ''' </summary>
    Public Async Function Adiciona_Recebidas_BULK(bodystr) As Task

        '/api/1.1/obj/recebidas_erp/bulk

        retornoBulk = False

        Try
            tonomeiodeumaconversacombubble = True
            If temInternet = False Then
                Dim conectado As Boolean = Await CheckForInternetConnectionAsync()
                If conectado = False Then
                    retorno = False
                    tonomeiodeumaconversacombubble = False
                    Exit Function
                End If
            End If

            Dim versaoUrl As String = ""

            If versaoTeste = True Then
                versaoUrl = "version-test/"
            End If
            Dim options = New RestClientOptions(My.Settings.Url_app_cloudvendor) With {
                          .MaxTimeout = -1
                          }
            Dim client = New RestClient(options)
            Dim request = New RestRequest(My.Settings.Url_app_cloudvendor & versaoUrl & "api/1.1/obj/recebidas_erp/bulk", Method.Post)
            request.AddHeader("Authorization", "Bearer " & My.Settings.ApiToken)
            request.AddHeader("Content-Type", "text/plain")

            request.AddParameter("text/plain", UmObjetoPorLinha(bodystr), ParameterType.RequestBody)

            sreponsea = Await client.ExecuteAsync(request)
            ' Stores the reply body before it is inspected, so the log below can include it.
            Me.strResponse = Me.sreponsea.Content
            Try

                If sreponsea.IsSuccessful Then

                    If sreponsea.Content.Contains("error") Then
                        retornoBulk = False
                    Else
                        retornoBulk = True

                        ' Marking happens only after an accepted reply, so rejected records stay
                        ' unmarked for a later attempt.
                        Dim ret2 = MarcaEnviadosSINC("CX_RECEBIDAS", "ID", bodystr, "id_recebidas")
                    End If
                End If

                Await TestCorrect()
            Catch ex As Exception

            End Try
        Catch ex As Exception
            _log = New KeyLog()
            Wait.BLL.Wait.Close()
            Dim origemLogErro = "Erros Adiciona_Recebidas_BULK SINC"
            msgLog = "Erro no processo " & vbNewLine & strResponse & vbNewLine & vbNewLine & ex.Message & vbNewLine & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(DateTime.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)
            _log.Log("C:\SISTEMA\LOG\", msgLog, origemLogErro)
            _log = Nothing
        End Try
        ' Lowered on both the normal path and the logged-exception path.
        tonomeiodeumaconversacombubble = False
    End Function


End Class
