' Looks up a company on a remote sync service by document number and copies the first matching
' record's fields into state shared by the partial class Sinc. Both functions send the same
' filtered GET query. They set tonomeiodeumaconversacombubble while they run, check connectivity
' only when temInternet is False, await TestCorrect after a response arrives, and log exceptions
' to a file instead of rethrowing. The first function either registers a new company through
' AdicionarEmpresa when nothing matches, or loads feature flags, billing and pix values and the
' record id. The second reads only the developer app version. Each returns the class field
' retorno.
Imports System.Net
Imports System.Net.Http
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms
Imports Financeiro.BLL
Imports GENERIC.BLL
Imports Key.Entidades
Imports Key.LOG
Imports Newtonsoft.Json
Imports RestSharp
Imports Wait.BLL

Partial Public Class Sinc

    ''' <summary>
    ''' Returns True only when a matching record was deserialized. Because retorno is a class field
    ''' rather than a local, overlapping calls share it.
    ''' </summary>
    Public Async Function VerificaEmpresa_ExxisteAsync(documento As String, Optional dtDadosAtualizar As DataTable = Nothing) As Task(Of Boolean)
        retorno = False

        ' These ServicePointManager settings are process-wide, so TLS 1.2 applies to every later
        ' connection in the process, not just this request.
        Net.ServicePointManager.Expect100Continue = True
        Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12


        ' The flag is cleared again on the early offline exit and after the Try block, so it is
        ' reset whether the call succeeds or fails.
        tonomeiodeumaconversacombubble = True

        Try
            If Not temInternet Then
                Dim resultadoconnection = Await CheckForInternetConnectionAsync()
                ' The check result goes into a local that shadows the field, so the field
                ' temInternet stays False and the next call checks connectivity again.
                Dim temInternet As Boolean = resultadoconnection
                If Not temInternet Then
                    retorno = False
                    tonomeiodeumaconversacombubble = False
                    Exit Function
                End If
            End If


            Dim url_peraversao As String = ""
            ' In test mode the segment "version-test/" is placed between the base URL and
            ' "api/1.1/...".
            If versaoTeste = True Then
                url_peraversao = "version-test/"
            End If

            Dim options = New RestClientOptions(My.Settings.Url_app_sync_service)
            options.MaxTimeout = -1
            Dim client = New RestClient(options)
            ' "text contains" matches any cnpj_cpf holding the document as a substring. For
            ' example, "1234" can match several companies, and only results(0) is used below.
            Dim request = New RestRequest(My.Settings.Url_app_sync_service & url_peraversao & "api/1.1/obj/empresa?constraints=[{""key"":""cnpj_cpf"",""constraint_type"":""text contains"",""value"":""" & documento & """}]",
            Method.Get)
            request.AddHeader("Authorization", "Bearer " & My.Settings.ApiToken)
            Dim response As RestResponse = Await client.ExecuteAsync(request)

            ' The raw body is kept in strResponse so the Catch block can include it in the log.
            strResponse = response.Content


            ' Any status other than 200 skips all parsing, leaves retorno False and goes straight
            ' on to TestCorrect.
            If response.StatusCode = Net.HttpStatusCode.OK Then

                If response.StatusCode = Net.HttpStatusCode.OK Then

                    ' Serializing the body again turns it into a JSON string literal, with quotes
                    ' escaped as \" and newlines as \n.
                    Dim resultadojson = JsonConvert.SerializeObject(response.Content)

                    If resultadojson IsNot Nothing Then

                        ' Stripping those escapes, the quotes and the four-space indents reduces a
                        ' body like {"response": {"results": [] ...} to text containing "results:
                        ' []", which the next test looks for.
                        resultadojson = resultadojson.Replace("{\n    \", "").Replace("{\n", "").Replace("""", "").Replace("    ", "").Replace("\n\", "").Replace("\", "").Replace("n}n}", "")

                        If resultadojson.Trim.Contains("results: []") Then

                            Dim DadosDaEmpresa As New Empresa.Result
                            ' An empty result means the company is not registered yet. The
                            ' logged-in company is used when it has a non-empty UF. Otherwise the
                            ' first row of dtDadosAtualizar is used, and a missing or empty table
                            ' throws into the Catch block.
                            If DadosEmpresaLogada IsNot Nothing AndAlso DadosEmpresaLogada.UF <> "" Then
                                DadosDaEmpresa.ativa = True
                                DadosDaEmpresa.cidade = Me.DadosEmpresaLogada.Cid
                                DadosDaEmpresa.cnpj_cpf = Me.DadosEmpresaLogada.CGC
                                DadosDaEmpresa.email = Me.DadosEmpresaLogada.email
                                DadosDaEmpresa.integrado_join = True
                                DadosDaEmpresa.nome = Me.DadosEmpresaLogada.NEmpr
                                DadosDaEmpresa.telefone = Me.DadosEmpresaLogada.Fone
                                DadosDaEmpresa.fantasia = Me.DadosEmpresaLogada.Fant.Trim

                                ' After the company is added, retorno stays False, so callers see
                                ' False on the registration path too.
                                Await AdicionarEmpresa(DadosDaEmpresa)

                            Else

                                DadosDaEmpresa.ativa = True
                                DadosDaEmpresa.cidade = dtDadosAtualizar.Rows(0)("cidade").ToString.Trim
                                DadosDaEmpresa.cnpj_cpf = dtDadosAtualizar.Rows(0)("cnpj_cpf").ToString.Trim
                                DadosDaEmpresa.email = dtDadosAtualizar.Rows(0)("email").ToString.Trim
                                DadosDaEmpresa.integrado_join = True
                                DadosDaEmpresa.nome = dtDadosAtualizar.Rows(0)("nome").ToString.Trim
                                DadosDaEmpresa.telefone = dtDadosAtualizar.Rows(0)("telefone").ToString.Trim
                                DadosDaEmpresa.fantasia = dtDadosAtualizar.Rows(0)("fantasia").ToString.Trim

                                Await AdicionarEmpresa(DadosDaEmpresa)

                            End If


                        Else


                            ' The full body is kept in desSerealizaEmprea, so other members of
                            ' Sinc can read the deserialized record.
                            Me.desSerealizaEmprea = JsonConvert.DeserializeObject(Of Empresa.Root)(response.Content)
                            If Me.desSerealizaEmprea IsNot Nothing Then

                                empresa_ativa_app = Me.desSerealizaEmprea.response.results(0).ativa
                                usaoapp = Me.desSerealizaEmprea.response.results(0).usaoapp
                                ' FormatNumber returns a string with two decimals, so 49.9 becomes
                                ' "49.90", using the current culture's separators.
                                valormensal = FormatNumber(Me.desSerealizaEmprea.response.results(0).valormensal, 2)
                                pix = Me.desSerealizaEmprea.response.results(0).pix
                                sinc_orcamentos = Me.desSerealizaEmprea.response.results(0).sinc_orcamentos
                                sinc_os_pedidos = Me.desSerealizaEmprea.response.results(0).sinc_os_pedidos
                                sinc_pagar_pagas = Me.desSerealizaEmprea.response.results(0).sinc_pagar_pagas
                                sinc_receber_recebidas = Me.desSerealizaEmprea.response.results(0).sinc_receber_recebidas
                                sinc_produtos = Me.desSerealizaEmprea.response.results(0).sinc_produtos
                                sinc_fiscal = Me.desSerealizaEmprea.response.results(0).sinc_fiscal
                                sinc_planodecontas = Me.desSerealizaEmprea.response.results(0).sinc_planodecontas
                                sinc_pessoas = Me.desSerealizaEmprea.response.results(0).sinc_pessoas
                                carencia = Me.desSerealizaEmprea.response.results(0).carencia
                                vencimentocarencia = Me.desSerealizaEmprea.response.results(0).vencimentocarencia
                                valordopix = Me.desSerealizaEmprea.response.results(0).valordopix
                                dados_recebedor_pix = Me.desSerealizaEmprea.response.results(0).dados_recebedor_pix
                                ' verificaEmpresaExiste is set True only here, never on the
                                ' registration path.
                                verificaEmpresaExiste = True
                                oIDdaEmpresaBubble = Me.desSerealizaEmprea.response.results(0)._id.ToString
                                ' CBool parses the text "True" or "False". If either field is
                                ' Nothing, ToString throws into the outer Catch and retorno stays
                                ' False.
                                forcar_upgradeLOCAL = CBool(Me.desSerealizaEmprea.response.results(0).forcar_upgrade_local.ToString)
                                xml_contator = CBool(Me.desSerealizaEmprea.response.results(0).xml_contator.ToString)

                                Try
                                    ' If email_contador is Nothing, ToString throws. The inner
                                    ' Catch turns that into "" so a missing accountant email does
                                    ' not abort the load.
                                    If Me.desSerealizaEmprea.response.results(0).email_contador.ToString IsNot Nothing Then
                                        email_contador = Me.desSerealizaEmprea.response.results(0).email_contador.ToString
                                    Else
                                        email_contador = ""
                                    End If
                                Catch ex As Exception
                                    email_contador = ""
                                End Try

                                retorno = True
                            End If


                        End If

                    End If

                End If

            End If

            Console.WriteLine(response.Content)

            ' TestCorrect runs after both 200 and non-200 responses, but not after the offline
            ' exit or an exception.
            Await TestCorrect()

        Catch ex As Exception
            _log = New KeyLog
            ' Any open wait dialog is closed so the UI is not left blocked after a failure.
            Wait.BLL.Wait.Close()
            ' The entry combines the stored response body, the exception message and stack trace,
            ' the Windows user name and the current time.
            msgLog = "Erro no processo " & vbNewLine & strResponse & vbNewLine & vbNewLine & ex.Message & vbNewLine & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Date.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)
            ' The exception is not rethrown. If TestCorrect throws after retorno was set True, the
            ' function still returns True.
            _log.Log("C:\JOIN\LOG\", msgLog, "Erros VerificaEmpresa_ExxisteAsync SINC")
            _log = Nothing
        End Try

        tonomeiodeumaconversacombubble = False

        Return retorno

    End Function


    ''' <summary>
    ''' Sends the same query but reads only versao_app_desenvolvedor. There is no empty-results
    ''' check, so no match makes results(0) throw; that is logged and the function returns False.
    ''' </summary>
    Public Async Function VerificaEmpresa_VersaoAPP_Desenvolvedor(documento As String) As Task(Of Boolean)
        retorno = False

        tonomeiodeumaconversacombubble = True

        Net.ServicePointManager.Expect100Continue = True
        Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

        Try

            If Not temInternet Then
                Dim resultadoconnection = Await CheckForInternetConnectionAsync()
                Dim temInternet As Boolean = resultadoconnection
                If Not temInternet Then
                    retorno = False
                    tonomeiodeumaconversacombubble = False
                    Exit Function
                End If
            End If

            Dim url_peraversao As String = ""
            If versaoTeste = True Then
                url_peraversao = "version-test/"
            End If

            Dim options = New RestClientOptions(My.Settings.Url_app_sync_service)
            options.MaxTimeout = -1
            Dim client = New RestClient(options)
            Dim request = New RestRequest(My.Settings.Url_app_sync_service & url_peraversao & "api/1.1/obj/empresa?constraints=[{""key"":""cnpj_cpf"",""constraint_type"":""text contains"",""value"":""" & documento & """}]",
            Method.Get)
            request.AddHeader("Authorization", "Bearer " & My.Settings.ApiToken)
            Dim response As RestResponse = Await client.ExecuteAsync(request)

            strResponse = response.Content

            If response.StatusCode = Net.HttpStatusCode.OK Then

                If response.StatusCode = Net.HttpStatusCode.OK Then

                    Dim resultadojson = JsonConvert.SerializeObject(response.Content)

                    ' A separate field holds this result, so it does not overwrite
                    ' desSerealizaEmprea from the other lookup.
                    Me.desSerealizaEmprea_Desenvolvedor = JsonConvert.DeserializeObject(Of Empresa.Root)(response.Content)
                    If Me.desSerealizaEmprea_Desenvolvedor IsNot Nothing Then

                        ' If the version field is Nothing, ToString throws into the Catch and
                        ' retorno remains False.
                        versao_app_Desenvolvedor = Me.desSerealizaEmprea_Desenvolvedor.response.results(0).versao_app_desenvolvedor.ToString

                        retorno = True
                    End If
                End If

            End If

            Console.WriteLine(response.Content)

            Await TestCorrect()

        Catch ex As Exception
            _log = New KeyLog
            Wait.BLL.Wait.Close()
            msgLog = "Erro no processo " & vbNewLine & strResponse & vbNewLine & vbNewLine & ex.Message & vbNewLine & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Date.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)
            ' Uses the same log folder as the other function but a different category label, which
            ' tells the two error sources apart.
            _log.Log("C:\JOIN\LOG\", msgLog, "Erros VerificaEmpresa_VersaoAPP_Desenvolvedor SINC")
            _log = Nothing
        End Try

        tonomeiodeumaconversacombubble = False

        Return retorno
    End Function

End Class
