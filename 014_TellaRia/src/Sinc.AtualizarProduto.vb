' Sends local product changes to a remote REST API, one PATCH request for each row of the given
' table whose codigo is positive. Each row's remote id comes from
' ConsultaProduto_PorCODIGO_e_EMPRESA, which reports back through the shared retorno and
' desSerealizaProduto fields. The fields for the request are read from the row's columns,
' normalized, and added as multipart form parameters. Failed responses are logged and the loop
' goes on, but any exception outside a field block ends the whole run in the outer Catch. The
' tonomeiodeumaconversacombubble flag is True while the method runs.
Imports System.Data.SqlClient
Imports System.Net
Imports Extencoes_Solar
Imports Extencoes_Solar.Solar.Extencao
Imports Financeiro.BLL
Imports Key
Imports Key.Entidades
Imports Key.LOG
Imports Key.Itens
Imports Newtonsoft.Json
Imports RestSharp
Imports System.Net.Http
Imports System.Globalization
Imports Wait.BLL
Imports GENERIC.BLL
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

Partial Public Class Sinc

    Public Async Function AtualizarProduto(Optional dtDadosAtualizar As DataTable = Nothing) As Task
        ' These ServicePointManager settings are process-wide, so they persist after this method
        ' returns.
        System.Net.ServicePointManager.Expect100Continue = True
        ' Set before any work. It is cleared again on the early no-connection exit and after the
        ' Try block, so every return path resets it.
        tonomeiodeumaconversacombubble = True
        System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12

        Try

            ' The connection probe runs only when the cached temInternet flag is False. A failed
            ' probe reports retorno False and stops before any row is processed.
            If Not temInternet Then
                Dim bolRetorno = Await CheckForInternetConnectionAsync()
                If Not bolRetorno Then
                    retorno = False
                    tonomeiodeumaconversacombubble = False
                    Exit Function
                End If
            End If

            ' A Nothing table, the parameter default, throws here and ends in the outer Catch,
            ' which logs it.
            For Each item As DataRow In dtDadosAtualizar.Rows
                ' Rows whose codigo is zero or negative are skipped. A non-numeric codigo throws
                ' and aborts all remaining rows through the outer Catch.
                If CInt(item("codigo").ToString) > 0 Then

                    Dim idjoin = ""

                    If idjoin = "" Then
                        ' On success the lookup leaves its parsed result in desSerealizaProduto.
                        ' Only the first result's _id is used, and an empty result list throws
                        ' into the outer Catch.
                        Await ConsultaProduto_PorCODIGO_e_EMPRESA(CInt(item("codigo").ToString))
                        If retorno Then
                            idjoin = desSerealizaProduto.response.results(0)._id
                        End If

                    End If
                    ' Rows whose remote record was not found are skipped without sending anything.
                    If idjoin = "" Then Continue For

                    Dim versaoString = ""
                    ' When versaoTeste is set, the URL gets a "version-test" segment between the
                    ' base URL and /api/1.1, so the request targets that path instead.
                    If versaoTeste Then versaoString = "version-test"
                    Dim options = New RestClientOptions(My.Settings.Url_app_erpcloud)
                    options.MaxTimeout = -1
                    Dim client = New RestClient(options)
                    Dim request = New RestRequest($"{My.Settings.Url_app_erpcloud}{versaoString}/api/1.1/obj/produto/{idjoin}", Method.Patch)
                    request.AddHeader("Authorization", "Bearer " & My.Settings.ApiToken)
                    request.AlwaysMultipartFormData = True

                    Dim ultima_compra = ""
                    Dim ultima_venda = ""
                    Dim preco_venda = ""
                    Dim valor_compra = ""
                    Dim estoque_fisico = ""
                    Dim estoque_fiscal = ""

                    ' Each field is added in its own Try block, so a missing column or unparseable
                    ' value leaves out just that parameter and the rest of the request still goes.
                    Try
                        ultima_compra = item("ultima_compra").ToString

                        Dim datacompra As Date
                        ' Only the first 10 characters are parsed, using the current culture. The
                        ' time of day is therefore dropped and the formatted value always ends in
                        ' "12:00:00 AM", which the Replace below turns into "23:58".
                        datacompra = CDate(ExtencaoSolar.Left(ultima_compra, 10))

                        Dim vDateStringElevenInvariant As String
                        vDateStringElevenInvariant = datacompra.ToString("MM/dd/yyyy hh:mm:ss tt", System.Globalization.CultureInfo.InvariantCulture)
                        vDateStringElevenInvariant = vDateStringElevenInvariant.Replace("12:00:00 AM", "23:58")

                        request.AddParameter("ultima_compra", vDateStringElevenInvariant, True)

                    Catch ex As Exception

                    End Try

                    Try
                        ultima_venda = item("ultima_venda").ToString

                        Dim dataUltimaVenda As Date
                        dataUltimaVenda = CDate(ExtencaoSolar.Left(ultima_venda, 10))

                        Dim vDateStringElevenInvariant As String
                        vDateStringElevenInvariant = dataUltimaVenda.ToString("MM/dd/yyyy hh:mm:ss tt", System.Globalization.CultureInfo.InvariantCulture)
                        vDateStringElevenInvariant = vDateStringElevenInvariant.Replace("12:00:00 AM", "23:58")

                        request.AddParameter("ultima_venda", vDateStringElevenInvariant, True)

                    Catch ex As Exception

                    End Try

                    Try
                        ' A comma decimal separator becomes a dot, so "12,5" is sent as "12.5".
                        preco_venda = item("preco_venda").ToString.Replace(",", ".")
                        request.AddParameter("preco_venda", preco_venda, True)
                    Catch ex As Exception

                    End Try
                    Try
                        valor_compra = item("valor_compra").ToString.Replace(",", ".")
                        request.AddParameter("valor_compra", valor_compra, True)
                    Catch ex As Exception

                    End Try
                    Try
                        ' Negative stock is not sent. A DBNull or non-numeric value makes CDbl
                        ' throw, so the field is left out.
                        If CDbl(item("estoque_fisico")) >= 0 Then
                            estoque_fisico = item("estoque_fisico").ToString.Replace(",", ".")
                            request.AddParameter("estoque_fisico", estoque_fisico, True)
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        If CDbl(item("estoque_fiscal")) >= 0 Then
                            estoque_fiscal = item("estoque_fiscal").ToString.Replace(",", ".")
                            request.AddParameter("estoque_fiscal", estoque_fiscal, True)
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        request.AddParameter("descricao", item("descricao").ToString, True)
                    Catch ex As Exception

                    End Try
                    Try
                        request.AddParameter("original", item("original").ToString, True)
                    Catch ex As Exception

                    End Try
                    Try
                        request.AddParameter("ncm", item("ncm").ToString, True)
                    Catch ex As Exception

                    End Try
                    Try
                        request.AddParameter("referencia", item("referencia").ToString, True)
                    Catch ex As Exception

                    End Try
                    Try
                        ' Sent as a Boolean. A value CBool cannot convert leaves the field out.
                        request.AddParameter("ativo", CBool(item("ativo")), True)
                    Catch ex As Exception

                    End Try

                    ' Exceptions and unsuccessful responses reach the log.
                    Dim response = Await client.ExecuteAsync(request)
                    ' A failed response is logged with its status code and body. The loop then
                    ' moves on to the next row.
                    If Not response.IsSuccessful Then
                        _log = New KeyLog
                        _log.Log("C:\ERPCLIENT\LOG\", "Erro no processo " & vbNewLine & CInt(response.StatusCode).ToString & vbNewLine & response.Content & "|" & Environment.UserName & "|" & FormatDateTime(DateTime.Now, Microsoft.VisualBasic.DateFormat.GeneralDate), "Erros AtualizarProduto SINC")
                        _log = Nothing
                    End If

                    ' Yields for a moment between rows.
                    Await Task.Delay(1)

                End If

            Next


        Catch ex As Exception
            _log = New KeyLog
            ' Closes the wait dialog so it does not stay open after the run has been aborted.
            Wait.BLL.Wait.Close()
            Dim contexto As String = "Erros AtualizarProduto SINC"
            ' strResponse is a shared field, so the log shows whatever response text it last held,
            ' which may come from an earlier call.
            msgLog = "Erro no processo " & vbNewLine & strResponse &
                        vbNewLine & vbNewLine & ex.Message &
                        vbNewLine & ex.StackTrace &
                        "|" & Environment.UserName & "|" &
                        FormatDateTime(DateTime.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)
            _log.Log("C:\ERPCLIENT\LOG\", msgLog, contexto)
            _log = Nothing
        End Try
        tonomeiodeumaconversacombubble = False
    End Function

End Class
