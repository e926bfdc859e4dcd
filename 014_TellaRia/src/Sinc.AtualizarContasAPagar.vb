' Pushes local accounts-payable rows to a remote REST object store by sending one multipart PATCH
' per row. Rows need a remote object id. If the row has none, the code resolves one through
' ConsultaApagar_PorID_e_EMPRESA and then reads the shared desSerealizaApagar and retorno fields.
' The class-level flag tonomeiodeumaconversacombubble is raised for the whole run and lowered on
' every normal exit path. Any failure inside the row loop stops the remaining rows and is written
' to a log built from strResponse, msgLog and _log.
Imports System.Data.SqlClient
Imports System.Net
Imports Financeiro.BLL
Imports Generic.BLL
Imports Newtonsoft.Json
Imports Loguin.Entidades
Imports Key.Entidades
Imports Wait.BLL
Imports Extencoes_Solar
Imports Key.LOG
Imports System.Data.OleDb
Imports System.Net.Mail
Imports RestSharp
Partial Public Class Sinc

    Public Async Function AtualizarContasAPagar(Optional ByVal dtDadosAtualizar As DataTable = Nothing) As Task
        Try

            ' These ServicePointManager settings are process-wide. They stay in effect after this
            ' method returns.
            ServicePointManager.Expect100Continue = True
            ' Set for the whole run and reset after the inner Try, or at the early exit for no
            ' connection.
            tonomeiodeumaconversacombubble = True
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

            Try

                ' temInternet acts as a cached result, so the network probe only runs when it is
                ' False. A failed probe reports failure through retorno and lowers the flag before
                ' leaving.
                If Not temInternet Then
                    Dim temConexao = Await CheckForInternetConnectionAsync()
                    If Not temConexao Then
                        retorno = False
                        tonomeiodeumaconversacombubble = False
                        Exit Function
                    End If
                End If

                Dim idFInanceiro As String

                ' A Nothing table (the default) throws here. The inner Catch logs it and no row is
                ' sent.
                For Each rw As DataRow In dtDadosAtualizar.Rows
                    ' Only rows with a positive id_areceber are synchronised. A non-numeric value
                    ' throws, which abandons the whole loop rather than just this row.
                    If CInt(rw("id_areceber").ToString) > 0 Then
                        idFInanceiro = ""

                        Try
                            ' A DBNull value turns into an empty string, and a missing column is
                            ' swallowed. Either way the row falls through to the lookup below.
                            If rw("_idBuuble") IsNot Nothing Then
                                If rw("_idBuuble").ToString IsNot Nothing Then
                                    idFInanceiro = rw("_idBuuble").ToString.Trim
                                End If
                            End If
                        Catch ex As Exception

                        End Try

                        ' This is the fallback for rows that have no remote id yet.
                        If idFInanceiro = "" Then
                            Dim _id_federal As String = ""
                            Dim _id As String = ""
                            Dim _doc As String = ""

                            Try
                                ' If the column holds DBNull, the string assignment throws, so
                                ' _id_federal and idFInanceiro stay empty.
                                _id_federal = rw("_idBuuble")
                                idFInanceiro = _id_federal
                            Catch ex As Exception

                            End Try

                            Try
                                _id = rw("id_areceber")
                            Catch ex As Exception

                            End Try

                            Try
                                _doc = rw("documento")
                            Catch ex As Exception

                            End Try

                            ' _id is compared numerically through late binding. Because it is
                            ' positive, the document is cleared and the first lookup goes by id
                            ' and company alone.
                            If _id > 0 Then
                                _doc = ""
                            End If

                            Await ConsultaApagar_PorID_e_EMPRESA(_id, _doc, _id_federal, False)

                            Dim _id_buubble_cadastrado_que_veio_do_sinc As String = ""

                            Try
                                ' An empty result list makes results(0) throw. The swallowed
                                ' exception leaves the id empty.
                                _id_buubble_cadastrado_que_veio_do_sinc = desSerealizaApagar.response.results(0)._id
                            Catch ex As Exception

                            End Try

                            ' This second lookup searches by document only, with id 0, when the
                            ' first lookup found nothing and a document is still known.
                            If _id_buubble_cadastrado_que_veio_do_sinc.Trim = "" And _doc.Trim <> "" Then
                                Await ConsultaApagar_PorID_e_EMPRESA(0, _doc, _id_federal, False)
                            End If

                            ' The lookup's outcome is only read when it set retorno to True.
                            If retorno = True Then
                                Try
                                    _id_buubble_cadastrado_que_veio_do_sinc = desSerealizaApagar.response.results(0)._id
                                Catch ex As Exception

                                End Try

                                If _id_buubble_cadastrado_que_veio_do_sinc.Trim <> "" Then
                                    idFInanceiro = desSerealizaApagar.response.results(0)._id
                                Else
                                    ' If this retry also returns no results, the id stays as it
                                    ' was and the row is skipped below.
                                    Await ConsultaApagar_PorID_e_EMPRESA(0, _doc, _id_federal, False)
                                    Try
                                        idFInanceiro = desSerealizaApagar.response.results(0)._id
                                    Catch ex As Exception

                                    End Try
                                End If
                            End If

                        End If

                        ' Rows whose remote id could not be resolved are skipped, so no PATCH is
                        ' sent for them.
                        If String.IsNullOrWhiteSpace(idFInanceiro) Then
                            Continue For
                        End If

                        Dim pasta As String = ""
                        ' In test mode "version-test" is placed between the configured base URL
                        ' and "/api/1.1/obj/apagar_erp/", ahead of the object id.
                        If versaoTeste Then
                            pasta = "version-test"
                        End If

                        Dim Options As New RestClientOptions(My.Settings.Url_app_erpsync) With {
                           .MaxTimeout = -1
                       }
                        Dim client As New RestClient(Options)


                        ' The request carries the full absolute URL, built from the same setting
                        ' as the client's base.
                        Dim request As New RestRequest(My.Settings.Url_app_erpsync + pasta + "/api/1.1/obj/apagar_erp/" + idFInanceiro, Method.Patch)

                        request.AddHeader("Authorization", "Bearer " & My.Settings.ApiToken3)
                        ' Forcing multipart means each AddParameter below is sent as a separate
                        ' form field.
                        request.AlwaysMultipartFormData = True

                        'formatação pro lado do servidor
                        Try
                            Dim _dataAjustada = rw("emissao").ToString
                            ' The first 10 characters hold only the date portion, which is
                            ' converted to Date using the current culture. As a result, the time
                            ' part is always midnight.
                            Dim _data As Date = Extencoes_Solar.Solar.Extencao.ExtencaoSolar.Left(_dataAjustada, 10)
                            ' InvariantCulture fixes the month-first, 12-hour layout. For example,
                            ' midnight formats as "MM/dd/yyyy 12:00:00 AM".
                            Dim _dataString As String = _data.ToString("MM/dd/yyyy hh:mm:ss tt", System.Globalization.CultureInfo.InvariantCulture)

                            ' The midnight suffix is swapped for "23:58", giving "MM/dd/yyyy
                            ' 23:58". If the value is unparsable, the exception skips the field
                            ' and the request is sent without it.
                            _dataString = _dataString.Replace("12:00:00 AM", "23:58")
                            request.AddParameter("emissao", _dataString)
                        Catch ex As Exception

                        End Try


                        Try
                            ' Vencimento goes through the same date-only parse, invariant format
                            ' and 23:58 substitution as emissao.
                            Dim _dataAjustada = rw("vencimento").ToString
                            Dim _data As Date = Extencoes_Solar.Solar.Extencao.ExtencaoSolar.Left(_dataAjustada, 10)
                            Dim _dataString As String = _data.ToString("MM/dd/yyyy hh:mm:ss tt", System.Globalization.CultureInfo.InvariantCulture)

                            _dataString = _dataString.Replace("12:00:00 AM", "23:58")

                            request.AddParameter("vencimento", _dataString)
                        Catch ex As Exception

                        End Try


                        Try
                            Dim _saldo As String = rw("saldo").ToString
                            ' A decimal comma becomes a point, so "1234,56" is sent as "1234.56".
                            _saldo = _saldo.Replace(",", ".")
                            request.AddParameter("saldo", _saldo)
                        Catch ex As Exception

                        End Try

                        Try
                            Dim valor As String = rw("valor").ToString
                            valor = valor.Replace(",", ".")
                            request.AddParameter("valor", valor)
                        Catch ex As Exception

                        End Try

                        Try
                            request.AddParameter("codigo_cliente", rw("codigo_cliente").ToString)
                        Catch ex As Exception

                        End Try

                        Try
                            request.AddParameter("nome_cliente", rw("nome_cliente").ToString)
                        Catch ex As Exception

                        End Try

                        Try
                            request.AddParameter("codigo_contagerencial", rw("codigo_contagerencial").ToString)
                        Catch ex As Exception

                        End Try

                        Try
                            ' Spaces are trimmed on both sides before sending.
                            request.AddParameter("descricao_contagerencial", LTrim(RTrim(rw("descricao_contagerencial").ToString)))
                        Catch ex As Exception

                        End Try

                        Try
                            request.AddParameter("documento", rw("documento").ToString)
                        Catch ex As Exception

                        End Try


                        Try
                            ' CStr throws on DBNull, so a null value simply leaves this field out
                            ' of the form.
                            request.AddParameter("id_areceber", CStr(rw("id_areceber")))
                        Catch ex As Exception

                        End Try


                        Try
                            request.AddParameter("observacao", rw("observacao").ToString)
                        Catch ex As Exception

                        End Try

                        Try
                            request.AddParameter("tipo_doc", rw("tipo_doc").ToString)
                        Catch ex As Exception

                        End Try

                        Try
                            ' The sync flags are sent as strings. A null value drops the field in
                            ' the same way as id_areceber.
                            request.AddParameter("sinc_no_servidor", CStr(rw("sinc_no_servidor")))
                        Catch ex As Exception

                        End Try

                        Try
                            request.AddParameter("sinc", CStr(rw("sinc")))
                        Catch ex As Exception

                        End Try

                        ' The response is not inspected, so a rejected PATCH does not stop the
                        ' loop.
                        Dim response = Await client.ExecuteAsync(request)
                        client.Dispose()

                        ' TestCorrect runs once after each row's PATCH, before the next row
                        ' starts.
                        Await TestCorrect()


                    End If
                Next

            Catch ex As Exception
                _log = New KeyLog
                ' The wait dialog is closed so an error does not leave it open.
                Wait.BLL.Wait.Close()
                Dim _pasta As String = "Erros AtualizarContasAPagar SINC"
                ' The log entry combines the last strResponse, the exception message and stack
                ' trace, the user name and the current time.
                msgLog = "Erro no processo " + vbNewLine + strResponse + vbNewLine + vbNewLine + ex.Message + vbNewLine + ex.StackTrace + "|" + Environment.UserName + "|" + FormatDateTime(Date.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)
                _log.Log("C:\ERPSYNC\LOG\", msgLog, _pasta)
                _log = Nothing
            End Try
            ' The flag is reset after the row loop, whether it finished or failed. The outer Catch
            ' silently swallows anything thrown outside the inner Try.
            tonomeiodeumaconversacombubble = False
        Catch ex As Exception

        End Try
    End Function

End Class
