' Pushes local data to a remote REST API over HTTPS with PATCH requests sent as multipart form
' data, and logs any failure to a file. AtualizarCLI_LOCAL looks up the remote id of each positive
' clocal row and then patches that address record. Atualizo_Ultimo_Loguin_eVersao_App patches the
' company record with a last-connection timestamp and a version string. Both methods share class
' fields: temInternet caches connectivity, versaoTeste selects the test path, retorno reports
' outcomes, and tonomeiodeumaconversacombubble is True while a call is running.
Imports Key.LOG
Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Net
Imports RestSharp
Imports Newtonsoft.Json

Imports Extencoes_Solar.Solar.Extencao.ExtencaoSolar
Imports System.Math
Imports System.Net.Http
Imports System.Threading.Tasks
Imports TellaRia.Sinc


Partial Public Class Sinc

    <System.Diagnostics.DebuggerStepThrough()>
    Public Async Function AtualizarCLI_LOCAL(Optional ByVal dtDadosAtualizar As DataTable = Nothing) As Task

        ' The protocol settings are process-wide in ServicePointManager, so they also apply to any
        ' other HTTP calls in the process.
        ServicePointManager.Expect100Continue = True
        tonomeiodeumaconversacombubble = True
        'Habilitador  usado para http/s requisição para address web.
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

        Try
            ' Connectivity is only checked again while temInternet is False, so a True value is
            ' reused from earlier calls. With no connection, the method leaves early and must
            ' clear the busy flag itself.
            If temInternet = False Then
                temInternet = Await CheckForInternetConnectionAsync()
                If temInternet = False Then
                    retorno = False
                    tonomeiodeumaconversacombubble = False
                    Exit Function
                End If
            End If


            For Each dtrow As DataRow In dtDadosAtualizar.Rows

                ' CInt throws on a non-numeric clocal, which jumps to the outer Catch and ends the
                ' loop for all remaining rows.
                If CInt(dtrow("clocal").ToString) > 0 Then

                    Dim codigoApp As String = ""
                    If codigoApp = "" Then
                        ' The lookup reports success through the shared retorno field. The remote
                        ' id is then read from the first result it deserialized.
                        Await Consultacli_LOCAL_PorCODIGO_e_EMPRESA(CInt(dtrow("clocal").ToString))
                        If retorno = True Then
                            codigoApp = desSerealizaenderecos_cliente.response.results(0)._id
                        End If
                    End If
                    ' A row with no matching remote record is skipped instead of being sent.
                    If codigoApp = "" Then
                        Continue For
                    End If

                    Dim raizVersao As String = ""
                    ' When versaoTeste is set, "version-test" is placed between the base URL and
                    ' "/api/1.1", so requests go to the test path.
                    If versaoTeste = True Then
                        raizVersao = "version-test"
                    End If

                    Dim options = New RestClientOptions(My.Settings.Url_app_erp_sync)
                    options.MaxTimeout = -1
                    Dim client = New RestClient(options)
                    Dim request As New RestRequest(My.Settings.Url_app_erp_sync & raizVersao & "/api/1.1/obj/enderecos_cliente/" & codigoApp, Method.Patch)
                    request.AddHeader("Authorization", "Bearer " & My.Settings.ApiToken)
                    ' The API receives the fields as multipart form parts, not as a JSON body.
                    request.AlwaysMultipartFormData = True

                    ' Each field has its own Try, so a column missing from the table drops only
                    ' that field, and the PATCH still goes out with the rest.
                    Try
                        request.AddParameter("cclifor", dtrow("cclifor").ToString, True)
                    Catch ex As Exception
                    End Try

                    Try
                        request.AddParameter("clocal", dtrow("clocal").ToString, True)
                    Catch ex As Exception

                    End Try

                    Try
                        request.AddParameter("cidade_local", dtrow("cidade_local").ToString, True)
                    Catch ex As Exception

                    End Try

                    Try
                        request.AddParameter("cep_local", dtrow("cep_local").ToString, True)
                    Catch ex As Exception

                    End Try

                    Try
                        request.AddParameter("ie_local", dtrow("ie_local").ToString, True)
                    Catch ex As Exception

                    End Try

                    Try
                        request.AddParameter("logradouro_local", dtrow("logradouro_local").ToString, True)
                    Catch ex As Exception

                    End Try

                    Try
                        request.AddParameter("nome_local", dtrow("nome_local").ToString, True)
                    Catch ex As Exception

                    End Try

                    Try
                        request.AddParameter("uf_local", dtrow("uf_local").ToString, True)
                    Catch ex As Exception

                    End Try

                    Try
                        request.AddParameter("bairro_local", dtrow("bairro_local").ToString, True)
                    Catch ex As Exception

                    End Try

                    ' The response is not inspected. A rejected PATCH does not stop the loop or
                    ' set retorno.
                    Dim response As RestResponse = Await client.ExecuteAsync(request)
                    Await Task.Delay(1)
                End If

            Next

        Catch ex As Exception
            ' The log entry includes strResponse, a shared field that this method never sets,
            ' together with the exception details and the Windows user name.
            _log = New KeyLog()
            Wait.BLL.Wait.Close()

            Dim operacao As String = "Erros AtualizarCLI_LOCAL SINC"
            msgLog = "Erro no processo " & vbNewLine _
                 & strResponse & vbNewLine & vbNewLine _
                 & ex.Message & vbNewLine _
                 & ex.StackTrace & "|" _
                 & Environment.UserName & "|" & FormatDateTime(Date.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)

            _log.Log("C:\JOIN\LOG\", msgLog, operacao)

            _log = Nothing
        End Try
        ' This line runs after a normal finish and after a logged error, so the busy flag is
        ' cleared in both cases.
        tonomeiodeumaconversacombubble = False

    End Function

    ''' <summary>
    ''' Patches the company record named by oIDdaEmpresaBubble and stores the raw response in
    ''' Retornoresponse for the caller.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Async Function Atualizo_Ultimo_Loguin_eVersao_App(ByVal ultima_conexao_join_erp As String, versao_join As String) As Task

        ServicePointManager.Expect100Continue = True
        tonomeiodeumaconversacombubble = True
        'Habilitador  usado para http/s requisição para address web.
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

        Try
            If temInternet = False Then
                temInternet = Await CheckForInternetConnectionAsync()
                If temInternet = False Then
                    retorno = False
                    tonomeiodeumaconversacombubble = False
                    Exit Function
                End If
            End If

            Dim raizVersao As String = ""
            If versaoTeste = True Then
                raizVersao = "version-test"
            End If

            Dim options = New RestClientOptions(My.Settings.Url_app_erp_sync)
            options.MaxTimeout = -1
            Dim client = New RestClient(options)
            Dim request As New RestRequest(My.Settings.Url_app_erp_sync & raizVersao & "/api/1.1/obj/empresa/" & oIDdaEmpresaBubble, Method.Patch)
            request.AddHeader("Authorization", "Bearer " & My.Settings.ApiToken)
            request.AlwaysMultipartFormData = True

            Try
                Dim datahora As String = ultima_conexao_join_erp
                ' Only the first 10 characters are converted to a Date, so any time part of the
                ' input is dropped and the time becomes midnight.
                Dim data As Date = Left(datahora, 10)
                ' Midnight formats as "12:00:00 AM", which becomes the marker "23:58". The next
                ' step then swaps in the local time plus four hours, so a local time of 10:15 is
                ' sent as 14:15 after the date.
                Dim dataultimologinJoin As String = data.ToString("MM/dd/yyyy hh:mm:ss tt", CultureInfo.InvariantCulture).Replace("12:00:00 AM", "23:58")
                Dim horaAcertadoUltimoLogindeAcesso As String = FormatDateTime(DateAdd("h", 4, Date.Now), Microsoft.VisualBasic.DateFormat.ShortTime)
                dataultimologinJoin = dataultimologinJoin.Replace("23:58", horaAcertadoUltimoLogindeAcesso)

                ' If the date conversion fails, this Catch leaves the timestamp out of the PATCH.
                request.AddParameter("ultima_conexao_join_erp", dataultimologinJoin, True)
            Catch ex As Exception
            End Try

            Try
                ' The version is cut to at most 30 characters. A Nothing value throws here, and
                ' the field is simply left out.
                request.AddParameter("versao_join", Left(versao_join.ToString, 30), True)
            Catch ex As Exception

            End Try

            Dim response As RestResponse = Await client.ExecuteAsync(request)
            Await Task.Delay(1)
            ' The response is stored without checking its status, so callers must read
            ' Retornoresponse to find out whether the update succeeded.
            Retornoresponse = response
        Catch ex As Exception
            _log = New KeyLog()
            Wait.BLL.Wait.Close()

            Dim operacao As String = "Erros Atualizo_Ultimo_Loguin_eVersao_App SINC"
            msgLog = "Erro no processo " & vbNewLine _
                 & strResponse & vbNewLine & vbNewLine _
                 & ex.Message & vbNewLine _
                 & ex.StackTrace & "|" _
                 & Environment.UserName & "|" & FormatDateTime(Date.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)

            _log.Log("C:\JOIN\LOG\", msgLog, operacao)

            _log = Nothing
        End Try
        tonomeiodeumaconversacombubble = False

    End Function

End Class
