' Three async methods of this partial class work with a remote REST data API at
' My.Settings.Url_app_gestao, using a bearer token from My.Settings.ApiToken. The first reads the
' company-update records whose empresa equals oIDdaEmpresaBubble and stores the parsed result in
' desSerealizaAtualizar_dados_empresa. The other two send PATCH requests: one sets atualizar to
' False on one such record, and one clears the carencia fields on the company record. All three
' raise tonomeiodeumaconversacombubble while they run and lower it on every exit. Each returns
' early when temInternet is False and the connectivity check fails, and each logs exceptions under
' C:\JOIN\LOG\.
Imports System.Net.Http
Imports System.Net.Mail
Imports Financeiro.BLL
Imports GENERIC.BLL
Imports Key.Entidades
Imports Key.LOG
Imports Newtonsoft.Json
Imports RestSharp
Imports Wait.BLL

Imports Extencoes_Solar
Imports QRCoder
Imports System.Drawing.Imaging
Imports System.Data.SqlClient


Imports System.Net

Partial Public Class Sinc


    Async Function Consulta_idSolicitacaoPorEmpresa() As Task(Of Boolean)

        ' retorno is a class field, and it starts as False so that an offline exit or an exception
        ' returns False.
        retorno = False
        Try
            tonomeiodeumaconversacombubble = True
            If Not temInternet Then
                Dim internet As Boolean = Await CheckForInternetConnectionAsync()
                If Not internet Then

                    retorno = False
                    tonomeiodeumaconversacombubble = False
                    Return retorno

                End If
            End If
            Dim teste As String = ""

            ' The prefix ends with a slash because the path appended after it has no leading
            ' slash, unlike the PATCH methods below.
            If versaoTeste = True Then
                teste = "version-test/"
            End If

            Dim client = New HttpClient()
            ' The constraint JSON is built by plain concatenation; for an id of 123 the query
            ' becomes constraints=[{"key":"empresa","constraint_type":"equals","value":"123"}].
            Dim request = New HttpRequestMessage(HttpMethod.Get, My.Settings.Url_app_gestao & teste & "api/1.1/obj/atualizar_dados_empresa?constraints=[{""key"":""empresa"",""constraint_type"":""equals"",""value"":""" & oIDdaEmpresaBubble & """}]")
            request.Headers.Add("Authorization", "Bearer " & My.Settings.ApiToken)
            Dim response = Await client.SendAsync(request)
            ' A non-2xx status throws here and goes to the Catch, so the check below only decides
            ' between 200 and other 2xx codes, which return False.
            response.EnsureSuccessStatusCode()

            If response.StatusCode = HttpStatusCode.OK Then

                ' lemos o stream todo de uma vez para string
                Dim _strResponse = Await response.Content.ReadAsStringAsync()

                ' Quotes, escaped newlines and four-space indents are stripped only for the
                ' emptiness test, so "results": [] reads as results: []. Deserialization still
                ' uses the untouched _strResponse.
                Dim strResponseTeste As String = _strResponse.Replace("{\n    \", "").Replace("{\n", "").Replace("""", "").Replace("    ", "").Replace("\n\", "").Replace("\", "").Replace("n}n}", "")
                If Not strResponseTeste.Trim.Contains("results: []") Then

                    Dim desSerealizaAtualizar_dados_empresa As Atualizar_dados_empresa.Root
                    desSerealizaAtualizar_dados_empresa = JsonConvert.DeserializeObject(Of Atualizar_dados_empresa.Root)(_strResponse)
                    ' The parsed root is kept in the field so later code can read the records
                    ' after this method returns.
                    Me.desSerealizaAtualizar_dados_empresa = desSerealizaAtualizar_dados_empresa

                    retorno = True

                End If

            End If

        Catch ex As Exception
            _log = New KeyLog
            Wait.BLL.Wait.Close()
            Dim erro As String = "Erros Consulta_idSolicitacaoPorEmpresa SINC"

            ' strResponse here is the class field, not the local _strResponse, so the log shows
            ' whatever that field last held.
            msgLog = "Erro no processo " & vbNewLine & strResponse & vbNewLine & vbNewLine & ex.Message & vbNewLine & ex.StackTrace & "|" & System.Environment.UserName & "|" & FormatDateTime(Date.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)
            _log.Log("C:\JOIN\LOG\", msgLog, erro)

            _log = Nothing


        End Try

        ' The Catch does not return, so this reset also runs after an error.
        tonomeiodeumaconversacombubble = False

        Return retorno

    End Function


    Async Function Atualizo_como_atualizado_dadosEmpresa(_uid As String) As Task
        '' VERIFICAR SE ESTA CONECTADO A INTERNET
        System.Net.ServicePointManager.Expect100Continue = True
        tonomeiodeumaconversacombubble = True
        ' This changes the protocol for the whole process, not just this request.
        System.Net.ServicePointManager.SecurityProtocol =
        SecurityProtocolType.Tls12
        Try
            If Not temInternet Then
                Dim internet As Boolean = Await CheckForInternetConnectionAsync()
                If Not internet Then

                    retorno = False
                    tonomeiodeumaconversacombubble = False
                    Return

                End If
            End If

            Dim teste As String = ""

            If versaoTeste = True Then
                ' No trailing slash here because the resource path below begins with "/".
                teste = "version-test"
            End If

            Dim Bubbleoptions As New RestClientOptions(My.Settings.Url_app_gestao)
            Bubbleoptions.MaxTimeout = -1
            Dim restbb As New RestClient(Bubbleoptions)

            ' The full absolute URL is passed as the resource even though the client was also
            ' given the base URL.
            Dim requestVertente = New RestRequest(My.Settings.Url_app_gestao & teste & "/api/1.1/obj/atualizar_dados_empresa/" & _uid, Method.Patch)
            requestVertente.AddHeader("Authorization", "Bearer " & My.Settings.ApiToken)

            requestVertente.AlwaysMultipartFormData = True
            Try

                ' Setting atualizar to False marks the record with id _uid as handled.
                requestVertente.AddParameter("atualizar", False)

            Catch ex As Exception

            End Try


            Dim response = Await restbb.ExecuteAsync(requestVertente)
            Await Task.Delay(1)

            ' The raw response is kept whether it succeeded or not, because ExecuteAsync does not
            ' throw on an HTTP error status.
            Retornoresponse = response 'recebe o response da api para ficar disponível para conferências futuras!

            ' TestCorrect runs after Retornoresponse is assigned, so it sees this response.
            Await TestCorrect()

        Catch ex As Exception
            _log = New KeyLog
            Wait.BLL.Wait.Close()
            Dim erro As String = "Erros Atualizo_como_atualizado_dadosEmpresa SINC"

            msgLog = "Erro no processo " & vbNewLine & strResponse & vbNewLine & vbNewLine & ex.Message & vbNewLine & ex.StackTrace & "|" & System.Environment.UserName & "|" & FormatDateTime(Date.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)
            _log.Log("C:\JOIN\LOG\", msgLog, erro)

            _log = Nothing
        End Try
        ' Reached after both success and a logged exception.
        tonomeiodeumaconversacombubble = False

    End Function

    Async Function Atualizo_Carencia() As Task
        '' VERIFICAR SE ESTA CONECTADO A INTERNET
        System.Net.ServicePointManager.Expect100Continue = True
        tonomeiodeumaconversacombubble = True
        System.Net.ServicePointManager.SecurityProtocol =
        SecurityProtocolType.Tls12
        Try
            If Not temInternet Then
                Dim internet As Boolean = Await CheckForInternetConnectionAsync()
                If Not internet Then

                    retorno = False
                    tonomeiodeumaconversacombubble = False
                    Return

                End If
            End If

            Dim teste As String = ""

            If versaoTeste = True Then
                teste = "version-test"
            End If

            Dim Bubbleoptions As New RestClientOptions(My.Settings.Url_app_gestao)
            Bubbleoptions.MaxTimeout = -1
            Dim restbb As New RestClient(Bubbleoptions)

            ' This request targets the company record itself, identified by oIDdaEmpresaBubble,
            ' rather than an atualizar_dados_empresa record.
            Dim requestVertente = New RestRequest(My.Settings.Url_app_gestao & teste & "/api/1.1/obj/empresa/" & oIDdaEmpresaBubble, Method.Patch)
            requestVertente.AddHeader("Authorization", "Bearer " & My.Settings.ApiToken)

            requestVertente.AlwaysMultipartFormData = True
            Try

                ' carencia is sent as 0 and vencimentocarencia as an empty string in the same
                ' multipart request.
                requestVertente.AddParameter("carencia", 0)

            Catch

            End Try
            Try

                requestVertente.AddParameter("vencimentocarencia", "")

            Catch

            End Try


            Dim response = Await restbb.ExecuteAsync(requestVertente)
            ' Waits one second after the request. Unlike Atualizo_como_atualizado_dadosEmpresa,
            ' this method does not call TestCorrect afterward.
            Await Task.Delay(1000)

            Me.Retornoresponse = response 'recebe o response da api para ficar disponível para conferências futuras!


        Catch ex As Exception
            _log = New KeyLog
            Wait.BLL.Wait.Close()
            Dim erro As String = "Erros Atualizo_Carencia SINC"

            msgLog = "Erro no processo " & vbNewLine & strResponse & vbNewLine & vbNewLine & ex.Message & vbNewLine & ex.StackTrace & "|" & System.Environment.UserName & "|" & FormatDateTime(Date.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)
            _log.Log("C:\JOIN\LOG\", msgLog, erro)

            _log = Nothing
        End Try
        ' The flag drops on both the success path and the error path.
        tonomeiodeumaconversacombubble = False
    End Function

End Class
