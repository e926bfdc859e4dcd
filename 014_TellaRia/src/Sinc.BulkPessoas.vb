' Sends records from Sinc to a remote REST API: people and chart-of-accounts rows in bulk, and one
' company record per call. Each method first checks connectivity through temInternet or
' CheckForInternetConnectionAsync. It then builds the endpoint from My.Settings.Url_app_obralin
' plus an optional version-test/ segment, adds a bearer token and awaits the reply. Outcomes land
' in shared class fields: retornoBulk or retorno for success, and sreponsea and strResponse for
' the raw reply. tonomeiodeumaconversacombubble is True while a call runs. Failures are logged
' with KeyLog under C:\JOIN\LOG\ after Wait.BLL.Wait.Close is called.
Imports System.Data.SqlClient
Imports System.Net
Imports System.Runtime.InteropServices.ComTypes
Imports System.Threading
Imports Empresa.BLL
Imports Key.Data
Imports Key.LOG
Imports MySql.Data.MySqlClient
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports RestSharp
Imports RestSharp.Authenticators
Imports Wait.BLL

Partial Public Class Sinc

    ''' <summary>
    ''' bodystr is the serialized list of people. It is used both to build the request body and to
    ''' find which rows to flag once the send succeeds.
    ''' </summary>
    Public Async Function Adiciona_Pessoas_BULK(bodystr) As Threading.Tasks.Task

        ' Reset before anything else, so an early exit or an exception leaves retornoBulk False.
        retornoBulk = False
        Try
            tonomeiodeumaconversacombubble = True
            ' The connectivity probe is awaited only when temInternet is False. When the probe
            ' fails, the exit clears tonomeiodeumaconversacombubble itself, because it skips the
            ' reset at the end.
            If Not temInternet Then
                Dim conectado As Boolean = Await CheckForInternetConnectionAsync()
                If Not conectado Then
                    retorno = False
                    tonomeiodeumaconversacombubble = False
                    Exit Function
                End If
            End If


            Dim vers As String = ""
            ' With versaoTeste True, the resource becomes the base URL followed by
            ' version-test/api/1.1/obj/pessoas/bulk. Otherwise it is the base URL followed
            ' directly by api/1.1/obj/pessoas/bulk.
            If versaoTeste = True Then vers = "version-test/"

            Dim options = New RestClientOptions(My.Settings.Url_app_obralin) With {
                    .MaxTimeout = -1
                }
            Dim client = New RestClient(options)
            Dim request = New RestRequest(My.Settings.Url_app_obralin & vers & "api/1.1/obj/pessoas/bulk", Method.Post)
            request.AddHeader("Authorization", "Bearer " & My.Settings.ApiToken)
            request.AddHeader("Content-Type", "text/plain")

            ' Serializing the list gives a JSON array. Writing each element on its own line
            ' turns it into one object per line, which is what this
            ' text/plain bulk body carries. For example, [{"a":1},{"b":2}] becomes {"a":1} and
            ' {"b":2} on two lines.
            Dim body = UmObjetoPorLinha(bodystr)

            request.AddParameter("text/plain", body, ParameterType.RequestBody)
            ' sreponsea is a shared field, so later callers can read the last bulk reply through
            ' it.
            sreponsea = Await client.ExecuteAsync(request)

            strResponse = sreponsea.Content

            ' This inner Try swallows exceptions raised by MarcaEnviadosSINC or TestCorrect, so
            ' the outer handler does not log them.
            Try

                If sreponsea.IsSuccessful Then
                    ' A reply counts as success only when the HTTP status succeeds and the body
                    ' has no case-sensitive "error" substring. A 200 reply whose body mentions
                    ' error therefore leaves retornoBulk False and marks nothing.
                    If sreponsea.Content.Contains("error") Then
                        retornoBulk = False
                    Else

                        retornoBulk = True


                        ' Flags the rows actually sent, by their cclifor.
                        Dim ok = MarcaEnviadosSINC("CLifor", "cclifor", bodystr, "cclifor")


                    End If
                End If
                ' Awaited whether or not the send succeeded, as long as a reply arrived without an
                ' exception.
                Await TestCorrect()


            Catch ex As Exception

            End Try

        Catch ex As Exception

            _log = New KeyLog
            Wait.BLL.Wait.Close()
            Dim nomeProcesso As String = "Erros Adiciona_Pessoas_BULK SINC"
            ' strResponse is shared. If the failure happens before a reply is assigned, the log
            ' carries whatever text that field held from an earlier call.
            msgLog = "Erro no processo " & vbNewLine & strResponse & vbNewLine & vbNewLine & ex.Message & vbNewLine & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Date.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)
            _log.Log("C:\JOIN\LOG\", msgLog, nomeProcesso)
            _log = Nothing
        End Try
        ' Reached after a normal finish and after the outer catch, so the flag is cleared on both
        ' paths.
        tonomeiodeumaconversacombubble = False

    End Function
    ''' <summary>
    ''' Follows the same flow as Adiciona_Pessoas_BULK but posts to the plano_de_contas bulk
    ''' endpoint.
    ''' </summary>
    Public Async Function Adiciona_PlanodeContas_BULK(bodystr) As Threading.Tasks.Task

        retornoBulk = False
        Try
            tonomeiodeumaconversacombubble = True
            If Not temInternet Then
                Dim conectado As Boolean = Await CheckForInternetConnectionAsync()
                If Not conectado Then
                    retorno = False
                    tonomeiodeumaconversacombubble = False
                    Exit Function
                End If
            End If


            Dim vers As String = ""
            If versaoTeste = True Then vers = "version-test/"

            Dim options = New RestClientOptions(My.Settings.Url_app_obralin) With {
                    .MaxTimeout = -1
                }
            Dim client = New RestClient(options)
            Dim request = New RestRequest(My.Settings.Url_app_obralin & vers & "api/1.1/obj/plano_de_contas/bulk", Method.Post)
            request.AddHeader("Authorization", "Bearer " & My.Settings.ApiToken)
            request.AddHeader("Content-Type", "text/plain")

            ' Uses the same one-object-per-line conversion as the people bulk send.
            Dim body = UmObjetoPorLinha(bodystr)

            request.AddParameter("text/plain", body, ParameterType.RequestBody)
            sreponsea = Await client.ExecuteAsync(request)

            strResponse = sreponsea.Content

            Try

                If sreponsea.IsSuccessful Then
                    If sreponsea.Content.Contains("error") Then
                        retornoBulk = False
                    Else

                        retornoBulk = True


                        ' Same rule as for people: the accounts sent, by their cconta.
                        Dim ok = MarcaEnviadosSINC("CX_CONTA", "CConta", bodystr, "cconta")

                    End If
                End If
                ' Runs after both success and an "error" reply, just as in the people send.
                Await TestCorrect()


            Catch ex As Exception

            End Try

        Catch ex As Exception

            _log = New KeyLog
            Wait.BLL.Wait.Close()
            Dim nomeProcesso As String = "Erros Adiciona_PlanodeContas_BULK SINC"
            msgLog = "Erro no processo " & vbNewLine & strResponse & vbNewLine & vbNewLine & ex.Message & vbNewLine & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Date.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)
            _log.Log("C:\JOIN\LOG\", msgLog, nomeProcesso)
            _log = Nothing
        End Try
        tonomeiodeumaconversacombubble = False

    End Function

    ''' <summary>
    ''' Creates a single company, not a bulk batch. It reports through retorno, not retornoBulk.
    ''' </summary>
    Public Async Function AdicionarEmpresa(Empresa As Empresa.Result) As Threading.Tasks.Task
        Try
            tonomeiodeumaconversacombubble = True
            If Not temInternet Then
                Dim conectado As Boolean = Await CheckForInternetConnectionAsync()
                If Not conectado Then
                    retorno = False
                    tonomeiodeumaconversacombubble = False
                    Exit Function
                End If
            End If

            Dim vers As String = ""
            If versaoTeste = True Then vers = "version-test/"
            Dim options = New RestClientOptions(My.Settings.Url_app_obralin) With {
                    .MaxTimeout = -1
                }
            Dim client = New RestClient(options)
            ' The same fields are sent twice: in this query string and again as multipart form
            ' parameters below. plano is fixed to erp_basico and integrado_join to true.
            Dim request = New RestRequest(My.Settings.Url_app_obralin & vers & "/api/1.1/obj/empresa?ativa=" & Empresa.ativa & "&cidade=" & Empresa.cidade & "&cnpj_cpf=" & Empresa.cnpj_cpf & "&email=" & Empresa.email & "&integrado_join=true&nome=" & Empresa.nome & "&plano=erp_basico&telefone=" & Empresa.telefone, Method.Post)

            request.AddHeader("Authorization", "Bearer " & My.Settings.ApiToken)
            ' Forces a multipart/form-data body even though every parameter is a plain value.
            request.AlwaysMultipartFormData = True
            request.AddParameter("ativa", Empresa.ativa)
            request.AddParameter("cidade", Empresa.cidade)
            request.AddParameter("cnpj_cpf", Empresa.cnpj_cpf)
            request.AddParameter("email", Empresa.email)
            request.AddParameter("integrado_join", True)
            request.AddParameter("nome", Empresa.nome)
            request.AddParameter("plano", "erp_basico")
            request.AddParameter("telefone", Empresa.telefone)

            Dim response = Await client.ExecuteAsync(request)
            ' Here success depends only on the HTTP status. Unlike the bulk methods, there is no
            ' "error" substring check.
            retorno = response.IsSuccessful

            strResponse = response.Content
            If response IsNot Nothing Then
                ' Serializing Content as a JSON string escapes its quotes and newlines. The
                ' Replace chain then strips those escapes and the indentation. Any text that still
                ' contains success is collapsed to the single word success.
                Dim sinc_Retorno As String = JsonConvert.SerializeObject(response.Content)
                sinc_Retorno = sinc_Retorno.Replace("{\n    \", "").Replace("{\n", "").Replace("""", "").Replace("    ", "").Replace("\n\", "").Replace("\", "").Replace("n}n}", "")
                If sinc_Retorno.Trim.Contains("success") Then
                    sinc_Retorno = "success"
                End If
            End If
            Await TestCorrect()
        Catch ex As Exception
            _log = New KeyLog
            Wait.BLL.Wait.Close()
            ' Set explicitly here because an exception may occur after retorno was already set
            ' True from the HTTP status.
            retorno = False
            Dim nomeProcesso As String = "Erros AdicionarEmpresa SINC"
            msgLog = "Erro no processo " & vbNewLine & strResponse & vbNewLine & vbNewLine & ex.Message & vbNewLine & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Date.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)
            _log.Log("C:\JOIN\LOG\", msgLog, nomeProcesso)
            _log = Nothing
        End Try
        tonomeiodeumaconversacombubble = False
    End Function

End Class
