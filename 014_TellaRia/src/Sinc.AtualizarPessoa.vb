' Pushes local data to a remote REST data API as PATCH requests. One method writes the developer
' app version onto the company record, and the other updates person records row by row from a
' DataTable. Both methods set the shared flag tonomeiodeumaconversacombubble to True while they
' run and back to False on every exit path, and they check connectivity only when temInternet is
' False. Each URL is built from Url_app_orbita, an optional "version-test" segment and an object
' path, and carries the bearer token from settings. Person updates rely on
' ConsultaPessoas_PorCClifor_e_EMPRESA setting retorno and desSerealizaPessoas before each PATCH.
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports System.Data.OleDb
Imports RestSharp
Imports GENERIC.BLL
Partial Public Class Sinc


    ''' <summary>
    ''' PATCHes the company record identified by oIDdaEmpresaBubble with the given version text,
    ''' then awaits TestCorrect.
    ''' </summary>
    Public Async Function Atualizo_Versao_App_Desenvolvedor(versao_app_desenvolvedor As String) As Task
        ' ServicePointManager settings are process-wide, so forcing TLS 1.2 here also affects
        ' every later connection the program opens.
        System.Net.ServicePointManager.Expect100Continue = True
        ' Raised before the first Await so other code can see that a remote exchange is in
        ' progress; it is cleared both on the offline exit and at the end of the method.
        tonomeiodeumaconversacombubble = True
        System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12

        Try

            ' The remote connectivity probe only runs when the cached temInternet is False; when
            ' offline, retorno is set to False and nothing is sent.
            If temInternet = False Then
                Dim b_Inter = Await Me.CheckForInternetConnectionAsync()
                If b_Inter = False Then
                    Me.retorno = False
                    tonomeiodeumaconversacombubble = False
                    Exit Function
                End If
            End If

            Dim versao_Bubble As String = ""
            ' Left empty, the URL targets the live data; with versaoTeste the "version-test"
            ' segment is inserted between the base URL and "/api/1.1".
            If versaoTeste = True Then versao_Bubble = "version-test"

            Dim options2 As New RestClientOptions(My.Settings.Url_app_orbita) With {
            .MaxTimeout = -1
        }
            Dim userClient As New RestClient(options2)


            Dim postUserRequest As New RestRequest(My.Settings.Url_app_orbita & versao_Bubble & "/api/1.1/obj/empresa/" & oIDdaEmpresaBubble, Method.Patch)
            postUserRequest.AddHeader("Authorization", "Bearer " & My.Settings.ApiToken)
            ' Sends the fields as multipart form data instead of a JSON body.
            postUserRequest.AlwaysMultipartFormData = True
            Try
                ' Only the first 30 characters are sent, so a 35-character version loses its last
                ' 5. If the argument is Nothing, ToString throws, the inner Catch swallows it, and
                ' the PATCH goes out without the field.
                postUserRequest.AddParameter("versao_app_desenvolvedor", Extencoes_Solar.Solar.Extencao.ExtencaoSolar.Left(versao_app_desenvolvedor.ToString(), 30), True)
            Catch ex As Exception
            End Try

            ' The response is not inspected, so a rejected PATCH still continues to TestCorrect.
            Dim postUserResponse As RestResponse = Await userClient.ExecuteAsync(postUserRequest)

            Await Me.TestCorrect


        Catch ex As Exception
            ' Any failure is appended to a log under C:\ORBITA\LOG\ together with strResponse, the
            ' stack trace, the Windows user name and the current time; the wait screen is closed
            ' first.
            _log = New Key.LOG.KeyLog
            Wait.BLL.Wait.Close()

            Dim msgTitulo As String = "Erros Atualizo_Versao_App_Desenvolvedor SINC"
            msgLog = "Erro no processo " & vbNewLine & Me.strResponse & vbNewLine & vbNewLine & ex.Message & vbNewLine & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Date.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)
            _log.Log("C:\ORBITA\LOG\", msgLog, msgTitulo)
            _log = Nothing
        End Try

        ' Reached after both success and a caught error, so the flag never stays raised.
        tonomeiodeumaconversacombubble = False
    End Function

    ''' <summary>
    ''' Each row is matched to a remote person id, first by code and then by name, and the matched
    ''' record is PATCHed with the row's fields. If no table is passed, reading Rows throws and the
    ''' outer Catch logs it.
    ''' </summary>
    Public Async Function AtualizarPessoa(Optional dtDadosAtualizar As DataTable = Nothing) As Task

        System.Net.ServicePointManager.Expect100Continue = True
        tonomeiodeumaconversacombubble = True
        System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12

        Try

            If temInternet = False Then
                Dim b_Inter = Await Me.CheckForInternetConnectionAsync()
                If b_Inter = False Then
                    Me.retorno = False
                    tonomeiodeumaconversacombubble = False
                    Exit Function
                End If
            End If

            ' Any exception escaping a row ends the whole loop at the outer Catch, so the rows
            ' after it are not sent.
            For Each oDadosAtualizar As DataRow In dtDadosAtualizar.Rows

                ' A non-numeric or empty cclifor counts as 0. Rows with no code and no name are
                ' skipped.
                If Val(oDadosAtualizar("cclifor").ToString) > 0 OrElse oDadosAtualizar("Nclifor").ToString <> "" Then

                    ' Always empty at this point, so the lookup below runs for every row.
                    Dim idPessoa As String = ""
                    '// Get the id for the data you want to update
                    '// Only supports existing Bubble users at the moment
                    If idPessoa = "" Then
                        ' The first lookup is by numeric code with an empty name; Val reads the
                        ' leading digits, so "123abc" searches for 123.
                        Await Me.ConsultaPessoas_PorCClifor_e_EMPRESA(Val(oDadosAtualizar("cclifor").ToString), "")
                        If Me.retorno = True Then
                            ' Only the first match's _id is used, even when several records match.
                            idPessoa = Me.desSerealizaPessoas.response.results(0)._id
                        Else

                            ' The fallback lookup searches by name with code 0.
                            Await Me.ConsultaPessoas_PorCClifor_e_EMPRESA(0, oDadosAtualizar("Nclifor").ToString)
                            If Me.retorno = True Then
                                idPessoa = Me.desSerealizaPessoas.response.results(0)._id
                            End If

                        End If

                    End If

                    ' Rows with no remote match are skipped without creating a record.
                    If idPessoa <> "" Then

                        Dim versao_Bubble As String = ""
                        If versaoTeste = True Then versao_Bubble = "version-test"

                        ' A fresh client is built for each row and disposed right after its
                        ' request.
                        Dim options2 As New RestClientOptions(My.Settings.Url_app_orbita) With {
                         .MaxTimeout = -1
                        }
                        Dim userClient As New RestClient(options2)


                        Dim postUserRequest As New RestRequest(My.Settings.Url_app_orbita & versao_Bubble & "/api/1.1/obj/pessoas/" & idPessoa, Method.Patch)
                        postUserRequest.AddHeader("Authorization", "Bearer " & My.Settings.ApiToken)
                        postUserRequest.AlwaysMultipartFormData = True
                        Try
                            ' Only the first 10 characters are parsed, and CDate uses the current
                            ' culture. The date is then written in invariant US format, for
                            ' example MM/dd/yyyy 12:00:00 AM. A value that cannot be parsed leaves
                            ' the field out of the request.
                            Dim data As String = oDadosAtualizar("ultima_negociacao").ToString
                            Dim datahora_data = CDate(Extencoes_Solar.Solar.Extencao.ExtencaoSolar.Left(data, 10))
                            Dim data_ultima_negociacao = datahora_data.ToString("MM/dd/yyyy hh:mm:ss tt", System.Globalization.CultureInfo.InvariantCulture)
                            ' Because only the date part is parsed, the time is normally midnight,
                            ' so it is sent as "MM/dd/yyyy 23:58".
                            data_ultima_negociacao = data_ultima_negociacao.Replace("12:00:00 AM", "23:58")
                            postUserRequest.AddParameter("ultima_negociacao", data_ultima_negociacao, True)
                        Catch ex As Exception
                        End Try

                        Try
                            ' Each field has its own Try, so a missing column drops only that
                            ' field and not the whole request.
                            postUserRequest.AddParameter("cclifor", oDadosAtualizar("cclifor").ToString, True)
                        Catch ex As Exception
                        End Try

                        Try
                            postUserRequest.AddParameter("bairro", oDadosAtualizar("bairro").ToString, True)
                        Catch ex As Exception
                        End Try

                        Try
                            postUserRequest.AddParameter("cidade", oDadosAtualizar("cidade").ToString, True)
                        Catch ex As Exception
                        End Try

                        Try
                            ' Surrounding spaces are removed from the company value before it is
                            ' sent.
                            postUserRequest.AddParameter("empresa", LTrim(RTrim(oDadosAtualizar("empresa").ToString)), True)
                        Catch ex As Exception
                        End Try

                        Try
                            postUserRequest.AddParameter("cpf_cnpj", oDadosAtualizar("cpf_cnpj").ToString, True)
                        Catch ex As Exception
                        End Try

                        Try
                            postUserRequest.AddParameter("endereco", oDadosAtualizar("endereco").ToString, True)
                        Catch ex As Exception
                        End Try

                        Try
                            postUserRequest.AddParameter("fant", oDadosAtualizar("fant").ToString, True)
                        Catch ex As Exception
                        End Try

                        Try
                            postUserRequest.AddParameter("fone1", oDadosAtualizar("fone1").ToString, True)
                        Catch ex As Exception
                        End Try

                        Try
                            postUserRequest.AddParameter("fone2", oDadosAtualizar("fone2").ToString, True)
                        Catch ex As Exception
                        End Try

                        Try
                            postUserRequest.AddParameter("fone3", oDadosAtualizar("fone3").ToString, True)
                        Catch ex As Exception
                        End Try

                        Try
                            postUserRequest.AddParameter("ie", oDadosAtualizar("ie").ToString, True)
                        Catch ex As Exception
                        End Try

                        Try
                            postUserRequest.AddParameter("nclifor", oDadosAtualizar("nclifor").ToString, True)
                        Catch ex As Exception
                        End Try

                        Try
                            postUserRequest.AddParameter("rg", oDadosAtualizar("rg").ToString, True)
                        Catch ex As Exception
                        End Try


                        ' The response status is not checked, so a failed update for one row does
                        ' not stop the next row.
                        Dim postUserResponse As RestResponse = Await userClient.ExecuteAsync(postUserRequest)
                        userClient.Dispose()
                        ' A one-second pause spaces out the PATCH requests, one per matched row.
                        Await Task.Delay(1000)

                    Else
                        ' A row that cannot be matched is skipped.
                        Continue For
                    End If


                End If

            Next

        Catch ex As Exception
            ' The log entry has the same shape as in Atualizo_Versao_App_Desenvolvedor, but with
            ' its own title.
            _log = New Key.LOG.KeyLog

            Wait.BLL.Wait.Close()
            Dim msgTitulo As String = "Erros AtualizarPessoa SINC"
            msgLog = "Erro no processo " & vbNewLine & Me.strResponse & vbNewLine & vbNewLine & ex.Message & vbNewLine & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Date.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)
            _log.Log("C:\ORBITA\LOG\", msgLog, msgTitulo)
            _log = Nothing
        End Try

        ' Cleared after both normal completion and a logged error.
        tonomeiodeumaconversacombubble = False
    End Function

End Class
