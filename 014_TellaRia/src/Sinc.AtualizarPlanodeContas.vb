' Sends chart-of-accounts rows to a cloud REST API as one PATCH per row. For each row it first
' calls ConsultaPlanoDeContas_PorCConta_e_EMPRESA, which fills the shared retorno and
' desSerealizaPlanodeContas fields, and reads the remote _id from them. The shared
' tonomeiodeumaconversacombubble flag stays raised for the whole run. Any exception stops the
' remaining rows and is logged, not rethrown.
Imports System.Data.SqlClient
Imports System.Linq
Imports System.Net
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports RestSharp

Partial Public Class Sinc

    Public Async Function AtualizarPlanodeContas(Optional dtDadosAtualizar As DataTable = Nothing) As Task
        System.Net.ServicePointManager.Expect100Continue = True
        tonomeiodeumaconversacombubble = True
        System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

        Try
            Dim bRetur As Boolean

            ' The connectivity probe runs only when temInternet is false; if it fails, retorno
            ' becomes False and no row is sent.
            If Not temInternet Then

                bRetur = Await CheckForInternetConnectionAsync()
                If Not bRetur Then
                    retorno = False
                    tonomeiodeumaconversacombubble = False
                    Exit Function

                End If 'Verificação de internet	
            End If 'Verificação de internet	

            For Each rowDados As DataRow In dtDadosAtualizar.Rows

                ' Rows with cconta of zero or less are skipped; a non-integer value throws and
                ' ends the whole loop.
                If CInt(rowDados("cconta").ToString) > 0 Then

                    Dim id As String = ""
                    If id = "" Then
                        Await Me.ConsultaPlanoDeContas_PorCConta_e_EMPRESA(CInt(rowDados("cconta").ToString))
                        If retorno AndAlso desSerealizaPlanodeContas.response.results.Any() Then
                            ' Takes the first match only; an empty result list leaves the id empty.
                            id = desSerealizaPlanodeContas.response.results(0)._id
                        End If 'If retorno Then
                    End If 'If id = "" Then
                    ' A row with no remote record is skipped without a request.
                    If id = "" Then Continue For

                    Dim tipoAmbiente As String = ""
                    ' With versaoTeste set, the path is base URL + "version-test" +
                    ' "/api/1.1/obj/plano_de_contas/" + id.
                    If versaoTeste Then
                        tipoAmbiente = "version-test"
                    End If
                    Dim options = New RestClientOptions(My.Settings.Url_app_erp_cloud) With {
              .MaxTimeout = -1
            }
                    Dim client = New RestClient(options)
                    Dim request = New RestRequest(My.Settings.Url_app_erp_cloud & tipoAmbiente & "/api/1.1/obj/plano_de_contas/" & id, Method.Patch)
                    request.AddHeader("Authorization", "Bearer " & My.Settings.ApiToken)
                    request.AlwaysMultipartFormData = True

                    ' Each field is wrapped separately, so a missing column drops only that field
                    ' from the form.
                    Try
                        request.AddParameter("cconta", rowDados("cconta").ToString)
                    Catch ex As Exception
                    End Try

                    Try
                        request.AddParameter("natu", rowDados("natu").ToString)
                    Catch ex As Exception
                    End Try

                    Try
                        request.AddParameter("nconta", rowDados("nconta").ToString)
                    Catch ex As Exception
                    End Try

                    Dim response As RestResponse = Await client.ExecuteAsync(request)
                    client.Dispose()
                    ' Rows are spaced one second apart, so 10 qualifying rows take at least 10
                    ' seconds.
                    Await Task.Delay(1000)
                End If 'If CInt(rowDados("cconta").ToString) > 0 Then

            Next 'For Each rowDados As DataRow In dtDadosAtualizar.Rows

        Catch ex As Exception
            ' The log entry holds the last strResponse, the message, the stack trace, the Windows
            ' user and the time.
            _log = New Key.LOG.KeyLog
            Wait.BLL.Wait.Close()
            Dim tipoLog As String = "Erros AtualizarPlanodeContas SINC"
            msgLog = "Erro no processo " & Chr(13) & Chr(10) & strResponse & Chr(13) & Chr(10) & Chr(13) & Chr(10) & ex.Message & Chr(13) & Chr(10) & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Date.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)
            _log.Log("C:\JOIN\LOG\", msgLog, tipoLog)
            _log = Nothing
        End Try


        ' This line is reached after both normal completion and a logged exception.
        tonomeiodeumaconversacombubble = False

    End Function 'AtualizarPlanodeContas

End Class 'Partial Public Class Sinc
