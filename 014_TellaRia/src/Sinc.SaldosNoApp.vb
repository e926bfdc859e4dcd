' Sends balance figures to the app's REST API: the first routine creates a "saldos" record, the
' second updates one by id, and the third updates three balance fields on a "contas" record. All
' three follow the same path. They raise tonomeiodeumaconversacombubble, check connectivity, build
' a RestSharp request with the bearer token from settings, await the reply into strResponse, and
' clear the flag afterwards. Each is an Async Sub, so callers cannot await it and must not assume
' the send has finished when the call returns. Any exception is caught and written as a text log
' under C:\GESTOR\LOG\ instead of reaching the caller.
Imports System.Net
Imports System.Security.Cryptography
Imports Extencoes_Solar
Imports System.Threading.Tasks
Imports Newtonsoft.Json
Imports RestSharp
Imports Key.LOG

Partial Public Class Sinc


    ''' <summary>
    ''' Creates a new saldos record with POST. Every balance argument is untyped and goes straight
    ''' into the form body without being converted or checked here.
    ''' </summary>
    Async Sub Adiciona_SALDOGeralINC(ByVal bancos, ByVal bancos_provisao_pagamento, ByVal bancos_provisao_recebimento, ByVal caixa, ByVal caixa_provisao_pagamento, ByVal caixa_provisao_recebimento, ByVal cheques, ByVal cofre, ByVal empresa, ByVal idSaldo, ByVal cofrepermuta, ByVal saldoChequesGP)
        ' Stays True for the whole request, including the awaited network call, so other code can
        ' tell a sync is in flight.
        tonomeiodeumaconversacombubble = True
        
        Try
            ' The network probe runs only when temInternet is False. If the probe also fails, the
            ' Sub sets retorno to False and returns without sending anything.
            If Not temInternet Then
                If Not Await CheckForInternetConnectionAsync() Then
                    retorno = False
                    ' Exiting here skips the reset at the end of the Sub, because that reset sits
                    ' outside the Try, so tonomeiodeumaconversacombubble is cleared first.
                    tonomeiodeumaconversacombubble = False
                    Exit Sub
                End If
            End If
            Dim versao = ""
            ' With versaoTeste on, the path becomes Url_app_gestao &
            ' "version-test/api/1.1/obj/saldos". Otherwise "api/1.1/obj/saldos" is appended
            ' directly, with no leading slash.
            If versaoTeste = True Then
                versao = "version-test/"
            End If
            Dim options = New RestClientOptions(My.Settings.Url_app_gestao)
            options.MaxTimeout = -1
            Dim client = New RestClient(options)
            Dim request = New RestRequest(My.Settings.Url_app_gestao & versao & "api/1.1/obj/saldos", Method.Post)
            request.AddHeader("Authorization", "Bearer " & My.Settings.ApiToken2)
            ' Forces a multipart/form-data body even though no file is attached, so each
            ' AddParameter below becomes a form field.
            request.AlwaysMultipartFormData = True
            request.AddParameter("bancos", bancos)
            request.AddParameter("bancos_provisao_pagamento", bancos_provisao_pagamento)
            request.AddParameter("bancos_provisao_recebimento", bancos_provisao_recebimento)
            request.AddParameter("caixa", caixa)
            request.AddParameter("caixa_provisao_pagamento", caixa_provisao_pagamento)
            request.AddParameter("caixa_provisao_recebimento", caixa_provisao_recebimento)
            request.AddParameter("cheques", cheques)
            ' Some argument names differ from the API field names: saldoChequesGP goes out as
            ' cheque_perdido and cofrepermuta as cofre_permuta.
            request.AddParameter("cheque_perdido", saldoChequesGP)
            request.AddParameter("cofre", cofre)
            request.AddParameter("cofre_permuta", cofrepermuta)
            request.AddParameter("empresa", empresa)
            Dim response As RestSharp.RestResponse = Await client.ExecuteAsync(request)
            ' strResponse is shared state. It is assigned before TestCorrect is awaited, so
            ' TestCorrect sees this reply.
            strResponse = response.Content
            Await TestCorrect()
        Catch ex As Exception
            _log = New KeyLog
            Wait.BLL.Wait.Close()
            Dim nomeArquivoTXT As String = "Erros AdicionaSaldoGeralINC SINC"
            ' If the failure came before a reply arrived, strResponse still holds the content of
            ' the previous call, and that text is what gets logged. The fields are joined with
            ' line breaks and "|" separators.
            msgLog = "Erro no processo " & vbCrLf & strResponse & vbCrLf & vbCrLf & ex.Message & vbCrLf & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(DateTime.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)
            _log.Log("C:\GESTOR\LOG\", msgLog, nomeArquivoTXT)
            _log = Nothing
        End Try
        ' Sits after End Try, so it also runs when an exception was caught and logged.
        tonomeiodeumaconversacombubble = False
    End Sub


    ''' <summary>
    ''' Updates an existing saldos record with PATCH, using idSaldo as the object id. It sends the
    ''' same fields as Adiciona_SALDOGeralINC.
    ''' </summary>
    Async Sub Atualizo_SALDOGeralINC(ByVal bancos, ByVal bancos_provisao_pagamento, ByVal bancos_provisao_recebimento, ByVal caixa, ByVal caixa_provisao_pagamento, ByVal caixa_provisao_recebimento, ByVal cheques, ByVal cofre, ByVal empresa, ByVal idSaldo, ByVal cofrepermuta, ByVal saldoChequesGP)
        tonomeiodeumaconversacombubble = True
        ' These ServicePointManager settings apply to the whole process, not just this request.
        ' Adiciona_SALDOGeralINC does not set them and runs with whatever the process already has.
        ServicePointManager.Expect100Continue = True
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        Try
            If Not temInternet Then
                If Not Await CheckForInternetConnectionAsync() Then
                    retorno = False
                    tonomeiodeumaconversacombubble = False
                    Exit Sub
                End If
            End If
            Dim versao = ""
            If versaoTeste = True Then
                versao = "version-test"
            End If
            Dim options = New RestClientOptions(My.Settings.Url_app_gestao)
            options.MaxTimeout = -1
            ' idSaldo is untyped. If it cannot be converted to String, the InvalidCastException
            ' lands in the Catch below before any request is sent.
            Dim idObjetoString = CType(idSaldo, String)
            Dim client = New RestClient(options)
            ' Here the slash sits before "api", so with versaoTeste on the path is Url_app_gestao
            ' & "version-test/api/1.1/obj/saldos/" & id. With it off, it is Url_app_gestao &
            ' "/api/1.1/obj/saldos/" & id.
            Dim request = New RestRequest(My.Settings.Url_app_gestao & versao & "/api/1.1/obj/saldos/" & idObjetoString, Method.Patch)
            request.AddHeader("Authorization", "Bearer " & My.Settings.ApiToken2)
            request.AlwaysMultipartFormData = True
            request.AddParameter("bancos", bancos)
            request.AddParameter("bancos_provisao_pagamento", bancos_provisao_pagamento)
            request.AddParameter("bancos_provisao_recebimento", bancos_provisao_recebimento)
            request.AddParameter("caixa", caixa)
            request.AddParameter("caixa_provisao_pagamento", caixa_provisao_pagamento)
            request.AddParameter("caixa_provisao_recebimento", caixa_provisao_recebimento)
            request.AddParameter("cheques", cheques)
            request.AddParameter("cheque_perdido", saldoChequesGP)
            request.AddParameter("cofre", cofre)
            request.AddParameter("cofre_permuta", cofrepermuta)
            request.AddParameter("empresa", empresa)
            Dim response As RestSharp.RestResponse = Await client.ExecuteAsync(request)
            strResponse = response.Content
            Await TestCorrect()
        Catch ex As Exception
            _log = New KeyLog
            Wait.BLL.Wait.Close()
            Dim nomeArquivoTXT As String = "Erros Atualizo_SALDOGeralINC SINC"
            msgLog = "Erro no processo " & vbCrLf & strResponse & vbCrLf & vbCrLf & ex.Message & vbCrLf & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(DateTime.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)
            _log.Log("C:\GESTOR\LOG\", msgLog, nomeArquivoTXT)
            _log = Nothing
        End Try
        tonomeiodeumaconversacombubble = False
    End Sub

    ''' <summary>
    ''' Patches a contas record identified by idBanco with its reconciled balance and its pending
    ''' credit and debit balances.
    ''' </summary>
    Async Sub Atualizo_SALDO_ContaAssinc(ByVal idBanco As String, ByVal saldogeral As String, ByVal saldoprovdeb As String, ByVal saldoprovcred As String)
        tonomeiodeumaconversacombubble = True
        ServicePointManager.Expect100Continue = True
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        Try
            If Not temInternet Then
                If Not Await CheckForInternetConnectionAsync() Then
                    retorno = False
                    tonomeiodeumaconversacombubble = False
                    Exit Sub
                End If
            End If
            Dim versao = ""
            If versaoTeste = True Then
                versao = "version-test"
            End If
            Dim options = New RestClientOptions(My.Settings.Url_app_gestao)
            options.MaxTimeout = -1
            Dim idObjetoString = CType(idBanco, String)
            Dim client = New RestClient(options)
            Dim request = New RestRequest(My.Settings.Url_app_gestao & versao & "/api/1.1/obj/contas/" & idObjetoString, Method.Patch)
            request.AddHeader("Authorization", "Bearer " & My.Settings.ApiToken2)
            request.AlwaysMultipartFormData = True
            ' Note the mapping: saldogeral goes to saldo_conciliado, saldoprovcred to
            ' saldo_conciliar_credito, and saldoprovdeb to saldo_conciliar_debito. The order of
            ' the signature and the order of the fields differ, but field order in a form does not
            ' matter.
            request.AddParameter("saldo_conciliado", saldogeral)
            request.AddParameter("saldo_conciliar_credito", saldoprovcred)
            request.AddParameter("saldo_conciliar_debito", saldoprovdeb)
            Dim response As RestSharp.RestResponse = Await client.ExecuteAsync(request)
            strResponse = response.Content
            ' Only yields briefly. Unlike the two saldos routines, this one stores the reply in
            ' strResponse but does not pass it to TestCorrect.
            Await Task.Delay(1)
        Catch ex As Exception
            _log = New KeyLog
            Wait.BLL.Wait.Close()
            Dim nomeArquivoTXT As String = "Erros Atualizo_SALDO_ContaAssinc SINC"
            msgLog = "Erro no processo " & vbCrLf & strResponse & vbCrLf & vbCrLf & ex.Message & vbCrLf & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(DateTime.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)
            _log.Log("C:\GESTOR\LOG\", msgLog, nomeArquivoTXT)
            _log = Nothing
        End Try
        tonomeiodeumaconversacombubble = False
    End Sub

End Class
