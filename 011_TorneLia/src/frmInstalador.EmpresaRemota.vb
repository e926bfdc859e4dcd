' Registers and looks up a company record on a remote REST service, and fetches public
' registration data for a tax number from a configured lookup URL. VerificaEmpresa_ExxisteAsync
' queries the service by document. When nothing matches, it builds a record from the logged-in
' company data or from the first row of a supplied table, calls AdicionarEmpresa, and then reads
' the shared retornoBulk flag that call sets. When a record exists, its flags and id are copied
' into form-level fields. The Extensions module runs a delegate on a control's UI thread when
' called from another thread.
Imports EmailUnidanfe.BLL
Imports System.Net.Http
Imports System.Security.Cryptography
Imports System.Data.Odbc
Imports Newtonsoft.Json
Imports Key.BLL
Imports System.IO.Compression
Imports System.Runtime.Remoting
Imports Ionic.Zip
Imports StringDeConecao
Imports TellaRia
Imports MetroFramework
Imports System.Data.Sql
Imports System.Net
Imports RestSharp
Imports System.Net.WebClient
Imports Solar.Core.Consulta.CNPJ.Models


Partial Public Class frmInstalador
    Inherits MetroFramework.Forms.MetroForm


    ''' <summary>
    ''' Creates the company on the cloud service with the plan fixed to erp_basico and
    ''' integrado_join set to true. retornoBulk tells the caller whether the service accepted it.
    ''' </summary>
    Public Async Function AdicionarEmpresa(Empresa As Empresa.Result) As Task

        ' retornoBulk ends False when there is no connection or any exception occurs, so callers
        ' must read it only after awaiting this method.
        Try
            Dim cs As Boolean = Await CheckForInternetConnectionAsync()

            If cs = True Then
                Dim versao As String = ""
                ' versaoTeste inserts the service's test path segment into the URL.
                If versaoTeste = True Then versao = "version-test/"

                Dim options = New RestClientOptions(My.Settings.UrlApp)
                options.MaxTimeout = -1
                Dim client = New RestClient(options)
                ' Field values are concatenated into the query string as they are, and the same
                ' values are sent again below as form fields.
                Dim request = New RestRequest(My.Settings.UrlApp & versao & "/api/1.1/obj/empresa?ativa=" & Empresa.ativa & "&cidade=" & Empresa.cidade & "&cnpj_cpf=" & Empresa.cnpj_cpf & "&email=" & Empresa.email & "&integrado_join=true&nome=" & Empresa.nome & "&plano=erp_basico&telefone=" & Empresa.telefone, Method.[Post])

                request.AddHeader("Authorization", "Bearer <API_TOKEN>")
                ' This makes RestSharp send the parameters as multipart/form-data even though no
                ' files are attached.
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
                ' IsSuccessful requires a 2xx status and no transport error, and it is the only
                ' outcome a caller can see.
                retornoBulk = response.IsSuccessful
                If response IsNot Nothing Then
                    ' Serializing the content string produces it as a quoted, escaped JSON string;
                    ' the Replace chain then strips escapes, quotes and indentation so that a
                    ' plain substring test works.
                    Dim teste As String = JsonConvert.SerializeObject(response.Content)
                    teste = teste.Replace("{\n    \", "").Replace("{\n", "").Replace("""", "").Replace("    ", "").Replace("\n\", "").Replace("\", "").Replace("n}n}", "")
                    If teste.Trim.Contains("success") Then
                        teste = "success"
                    End If
                End If
            Else
                retornoBulk = False
            End If
        Catch ex As Exception
            retornoBulk = False
        End Try

    End Function
    ''' <summary>
    ''' Returns True when a company matching documento already exists on the service or was just
    ''' created there, otherwise False. dtDadosAtualizar is read only when DadosEmpresaLogada is
    ''' Nothing or has an empty UF; in that case its first row must hold the columns cidade,
    ''' cnpj_cpf, email, nome, telefone and fantasia.
    ''' </summary>
    Public Async Function VerificaEmpresa_ExxisteAsync(documento As String, Optional dtDadosAtualizar As DataTable = Nothing) As Task(Of Boolean)

        ' retorno is a shared field, so it is reset here to keep an earlier call's result from
        ' leaking into this one.
        retorno = False
        ServicePointManager.Expect100Continue = True
        ' This setting is process-wide and applies to later ServicePointManager-based connections
        ' too.
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        Try
            Dim cs As Boolean = Await CheckForInternetConnectionAsync()

            If cs = True Then
                Dim versao As String = ""
                If versaoTeste = True Then versao = "version-test/"

                Dim options = New RestClientOptions(My.Settings.UrlApp)
                options.MaxTimeout = -1
                Dim client = New RestClient(options)
                ' The constraints value is a JSON array that asks for records whose cnpj_cpf
                ' contains documento as text, so a partial number can match several companies;
                ' only the first result is read below.
                Dim request = New RestRequest(My.Settings.UrlApp & versao & "api/1.1/obj/empresa?constraints=[{""key"":""cnpj_cpf"",""constraint_type"":""text contains"",""value"":""" & documento & """}]", Method.[Get])
                request.AddHeader("Authorization", "Bearer <API_TOKEN>")

                Dim response = Await client.ExecuteAsync(request)

                If response.StatusCode = System.Net.HttpStatusCode.OK Then
                    If response.StatusCode = System.Net.HttpStatusCode.OK Then
                        Dim teste As String = JsonConvert.SerializeObject(response.Content)

                        If teste IsNot Nothing Then


                            ' After this flattening, an empty match list reads as "results: []",
                            ' which selects the create branch.
                            teste = teste.Replace("{\n    \", "").Replace("{\n", "").Replace("""", "").Replace("    ", "").Replace("\n\", "").Replace("\", "").Replace("n}n}", "")
                            If teste.Trim.Contains("results: []") Then
                                Dim dados As New Empresa.Result
                                ' The logged-in company's data is used when it has a UF; otherwise
                                ' the table's first row supplies every field, so that table must
                                ' have at least one row.
                                If DadosEmpresaLogada IsNot Nothing AndAlso DadosEmpresaLogada.UF <> "" Then
                                    dados.ativa = True
                                    dados.cidade = DadosEmpresaLogada.Cid
                                    dados.cnpj_cpf = DadosEmpresaLogada.CGC
                                    dados.email = DadosEmpresaLogada.email
                                    dados.integrado_join = True
                                    dados.nome = DadosEmpresaLogada.NEmpr
                                    dados.telefone = DadosEmpresaLogada.Fone
                                    dados.fantasia = DadosEmpresaLogada.Fant
                                    Await AdicionarEmpresa(dados)
                                    ' True only when the service accepted the registration.
                                    retorno = retornoBulk
                                Else
                                    dados.ativa = True
                                    dados.cidade = dtDadosAtualizar.Rows(0).Item("cidade").ToString.Trim
                                    dados.cnpj_cpf = dtDadosAtualizar.Rows(0).Item("cnpj_cpf").ToString.Trim
                                    dados.email = dtDadosAtualizar.Rows(0).Item("email").ToString.Trim
                                    dados.integrado_join = True
                                    dados.nome = dtDadosAtualizar.Rows(0).Item("nome").ToString.Trim
                                    dados.telefone = dtDadosAtualizar.Rows(0).Item("telefone").ToString.Trim
                                    dados.fantasia = dtDadosAtualizar.Rows(0).Item("fantasia").ToString.Trim

                                    Await AdicionarEmpresa(dados)
                                    retorno = retornoBulk
                                End If

                            Else
                                ' The raw content, not the flattened text, is deserialized here,
                                ' and only the first result is used.
                                desSerealizaEmprea = JsonConvert.DeserializeObject(Of Empresa.Root)(response.Content)
                                If desSerealizaEmprea IsNot Nothing Then


                                    ' These form fields hold the company's app status and its
                                    ' per-area sync flags for later use by the installer.
                                    empresa_ativa_app = desSerealizaEmprea.response.results(0).ativa
                                    ' FormatNumber with 2 yields a string with two decimals using
                                    ' the current culture's separators, for example 150 becomes
                                    ' 150.00 or 150,00.
                                    valormensal = FormatNumber(desSerealizaEmprea.response.results(0).valormensal, 2)
                                    pix = (desSerealizaEmprea.response.results(0).pix)
                                    sinc_orcamentos = (desSerealizaEmprea.response.results(0).sinc_orcamentos)
                                    sinc_os_pedidos = (desSerealizaEmprea.response.results(0).sinc_os_pedidos)
                                    sinc_pagar_pagas = (desSerealizaEmprea.response.results(0).sinc_pagar_pagas)
                                    sinc_receber_recebidas = (desSerealizaEmprea.response.results(0).sinc_receber_recebidas)
                                    sinc_produtos = (desSerealizaEmprea.response.results(0).sinc_produtos)
                                    sinc_fiscal = (desSerealizaEmprea.response.results(0).sinc_fiscal)
                                    sinc_planodecontas = (desSerealizaEmprea.response.results(0).sinc_planodecontas)
                                    sinc_pessoas = (desSerealizaEmprea.response.results(0).sinc_pessoas)

                                    ' verificaEmpresaExiste and the service-side id are set only
                                    ' on this branch; a newly created company leaves both
                                    ' untouched.
                                    verificaEmpresaExiste = True
                                    oIDdaEmpresaBubble = (desSerealizaEmprea.response.results(0)._id.ToString)
                                    retorno = True
                                End If
                            End If
                        End If
                    End If
                End If
                ' This logs the body of every response that came back, including responses with a
                ' status other than OK.
                Console.WriteLine(response.Content)
            Else
                retorno = False
                ' Exit Function in an Async Function completes the task with the default Boolean,
                ' which is False.
                Exit Function
            End If
        Catch ex As Exception

        End Try

        ' After a swallowed exception, the value returned is whatever retorno held at that point,
        ' which is False unless it was set before the failure.
        Return retorno
    End Function

    ''' <summary>
    ''' Appends the trimmed number to the configured lookup URL and deserializes the JSON body into
    ''' CNPJResult, storing the result in the ConsultarCPNJ field as well. A non-success status
    ''' returns Nothing, while an exception returns the field's previous value.
    ''' </summary>
    Public Async Function ConsultarCPNJAsync(cnpj As String) As Task(Of CNPJResult)
        ' Force o serviço a usar TLS 1.2
        ServicePointManager.Expect100Continue = True
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

        ' O URL onde a API é consumida
        Dim apiUrl = My.Settings.UrlConsultaCnpj & cnpj.Trim

        Try
            ' A new HttpClient is created and disposed on each call, together with the response
            ' and its content.
            Using client As New HttpClient
                Using response As HttpResponseMessage = Await client.GetAsync(apiUrl)

                    Using content As HttpContent = response.Content

                        If response.IsSuccessStatusCode Then
                            Dim result As String = Await response.Content.ReadAsStringAsync
                            ConsultarCPNJ = JsonConvert.DeserializeObject(Of Solar.Core.Consulta.CNPJ.Models.CNPJResult)(result)
                            Return ConsultarCPNJ
                        Else
                            Return Nothing
                        End If


                    End Using
                End Using
            End Using

        Catch ex As Exception

        End Try

        Return ConsultarCPNJ
    End Function


End Class


''' <summary>
''' Provides a helper that marshals a delegate call onto the thread that owns a Windows Forms
''' control.
''' </summary>
Public Module Extensions

    ''' <summary>
    ''' Executes the Delegate on the main thread of the control.
    ''' Also enables to pass parameters to the method that will be invoked.
    ''' The method will be executed upon the control if invoke is required (if we're on a different thread).
    ''' </summary>
    ''' <param name="Control">The control.</param>
    ''' <param name="Method">The anonymous delegate.</param>
    ''' <param name="Parameters">Optional parameters for the method we'd like to pass.</param>
    <System.Runtime.CompilerServices.Extension>
    Public Sub InvokeIfRequired(Control As System.Windows.Forms.Control, Method As [Delegate], ParamArray Parameters As Object())
        'No parameters? Assign null to allow the method be invoked without a parameter.
        If Parameters Is Nothing OrElse Parameters.Length = 0 Then
            Parameters = Nothing
        End If
        ' InvokeRequired is True when the caller is not on the thread that created the control's
        ' handle; Invoke then blocks until the UI thread has run the delegate.
        If Control.InvokeRequired Then
            Control.Invoke(Method, Parameters)
        Else
            ' On the owning thread, the delegate runs directly through late-bound DynamicInvoke,
            ' which wraps any exception it throws in a TargetInvocationException.
            Method.DynamicInvoke(Parameters)
        End If
    End Sub
End Module
