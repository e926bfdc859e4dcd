' Settles receivables reported by the app. Each qualifying row of the incoming table is looked up
' and turned into a queued caixa, cofre or banco movement according to its payment form. The
' movement is posted, and the row is then recorded as a receipt followed by a full or partial
' settlement. Baixar_Contas_AReceber drives the batch and passes each row to BaixarContas, which
' uses addCofre or the other builders and finally AddBaixaGrid. The movement lists, the shared
' Sinc flag and the completion flags live on the instance and carry over between calls; failures
' are logged to C:\JOIN\LOG\ at each level.
Imports System.IO.Ports
Imports System.Net.Sockets
Imports Extencoes_Solar.Solar.Extencao
Imports Extencoes_Solar.Solar.Extencao.ExtencaoSolar
Imports GENERIC.BLL.CertificadoBll
Imports Key.BLL
Imports Key.Entidades
Imports Key.Entidades.ProcessamentoDeCertificados
Imports Key.Entidades.TIssue
Imports Key.LOG
Imports Loguin.Entidades
Imports TellaRia.MODULOS.AppEntidades
Imports System.Net.Mail
Imports Key.BLL.CX_BancoBO
Imports MySql.Data.MySqlClient
Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports Key.Entidades.API_Auth
Imports TellaRia.MODULOS.EnvioWhatsapp
Imports QRCoder
Imports Wait.BLL
Imports System.Drawing.Imaging
Imports Financeiro.BLL

Partial Public Class Sinc

#Region "variaveis de Controle de Processo Geral Pix"
    ''' <summary>
    ''' Pending movements that BaixarContas builds for a row and posts right after: AddCaixa results
    ''' go here, addCofre results to dtCofre and AddBoleto results to dtBanco.
    ''' </summary>
    Dim dtCaixa As New List(Of CX_CAIXA)
    Dim dtBanco As New List(Of CX_BANCO)
    Dim dtCofre As New List(Of CX_COFRE)

    ''' <summary>
    ''' Set True only after Baixar_Contas_AReceber finishes its whole row loop; a failing row leaves
    ''' it as it was, since that method reports failures only through the log.
    ''' </summary>
    Public chegouaoFimdoFluxo As Boolean
#End Region

    ''' <summary>
    ''' Builds the cofre record it returns and, on the way, a matching caixa movement that is posted
    ''' at once through AdicionarMovimentoCaixa; the cofre record itself is posted later, when
    ''' BaixarContas drains dtCofre.
    ''' </summary>
    Public Function addCofre(id As Integer, Doc As String, CClifor As Integer, Emissao As Date, Receber As Double,
                          CConta As Integer, DVenc As Date, Optional Compensar As DateTime? = Nothing, Optional dtResultado As DataTable = Nothing, Optional agrup As String = "", Optional forma_rec As String = "", Optional ap As Boolean = False) As CX_COFRE

        ' Raised for the build and lowered before returning; when this throws,
        ' Baixar_Contas_AReceber lowers it after its own catch.
        Sinc.tonomeiodeumaconversacombubble = True
        Dim oDesdobramento As New CX_COFRE
        Dim oCaixa As New CX_CAIXA
        Try

            oDesdobramento.Origem1 = agrup
            oDesdobramento.CCLifor = CClifor
            ' A blank Doc falls back to the Doc column of the first looked-up row, so dtResultado
            ' must be supplied whenever Doc is empty.
            oDesdobramento.Origem2 = If(Doc.Trim <> "", Doc, dtResultado.Rows(0).Item("Doc").ToString)
            oDesdobramento.DMov = FormatDateTime(Emissao, DateFormat.ShortDate)
            ' ap switches the record between a receipt (C) and a payment (D); the caixa side below
            ' follows the same choice.
            oDesdobramento.DC = If(Not ap, "C", "D")
            ' FormatNumber rounds to two decimals in the current culture, e.g. 150.456 becomes
            ' 150.46; the caixa amounts reuse this rounded value.
            oDesdobramento.Valor = FormatNumber(Receber, 2)
            ' Three cases: receivable found and not ap gives a credit of the value, found and ap
            ' gives a debit, and no lookup table gives a standalone debit with a short note.
            If dtResultado IsNot Nothing Then
                oDesdobramento.NClifor = dtResultado.Rows(0).Item("NClifor").ToString()
                If Not ap Then
                    ' The note quotes the receivable's ID and its Origem2 column in upper case and
                    ' is copied to the caixa movement below.
                    oDesdobramento.OBS = ("Recebimento por meio de Baixa do Documento : " & Doc.Trim & ", relacionados aos dados do Contas a Receber ID : " & dtResultado.Rows(0).Item("ID").ToString() & " , Nosso número : " & dtResultado.Rows(0).Item("Origem2").ToString()).ToString().ToUpper
                    oCaixa.Natu = "C"
                    oCaixa.Debito = 0
                    oCaixa.Credito = CDbl(FormatNumber(oDesdobramento.Valor, 2))
                Else
                    oDesdobramento.OBS = ("Pagametno por meio de Baixa do Documento : " & Doc.Trim & ", relacionados aos dados do Contas a Pagar ID : " & dtResultado.Rows(0).Item("ID").ToString() & " , Origem : " & dtResultado.Rows(0).Item("Origem2").ToString()).ToString().ToUpper
                    oCaixa.Natu = "D"
                    oCaixa.Debito = CDbl(FormatNumber(oDesdobramento.Valor, 2))
                    oCaixa.Credito = 0
                End If
            Else
                oDesdobramento.OBS = "Pagametno AVULSO feito pelo APP referente ao Documento : " & Doc.Trim
                oCaixa.Natu = "D"
                oCaixa.Debito = CDbl(FormatNumber(oDesdobramento.Valor, 2))
                oCaixa.Credito = 0
            End If

            oDesdobramento.fechado = False

            'Movimento de Caixa ou Cofre do Desdobramento
            oCaixa.Origem1 = agrup
            oCaixa.CCliFor = CClifor
            oCaixa.Doc = If(Doc.Trim <> "", Doc, dtResultado.Rows(0).Item("Doc").ToString)
            oCaixa.DEmis = FormatDateTime(Emissao, DateFormat.ShortDate)
            oCaixa.Valor = FormatNumber(oDesdobramento.Valor, 2)
            oCaixa.OBS = oDesdobramento.OBS
            oCaixa.Desab = False
            oCaixa.SaldoDisponivelEncerramento = 0
            oCaixa.SaldoTotalEncerramento = 0
            oCaixa.SaldoAbertura = 0
            ' DComp stays unset when no compensation date is passed; BaixarContas always passes
            ' the settlement date.
            If Compensar IsNot Nothing Then
                oCaixa.DComp = FormatDateTime(Compensar, DateFormat.ShortDate)
            End If
            oCaixa.CUsuario = usuario.CUsuario
            oCaixa.Status = "CONCILIADO"
            'Natureza ex: (Dinheiro ou Cheque ou Outros..)
            If Extencoes_Solar.Solar.Extencao.ExtencaoSolar.Left(oDesdobramento.Origem1, 2) = "PT" Then
                oCaixa.Forma = "PERMUTA"
            Else
                oCaixa.Forma = "DINHEIRO"
            End If
            oCaixa.Tipo = "COFRE"
            If ap = False Then
                oCaixa.CDestino = sngCliforCX
            Else
                oCaixa.CDestino = CClifor
            End If

            Dim nSecao As Integer = 0
            nSecao = usuario.CCLifor
            ' Val gives 0 for an empty or non-numeric CCx, in which case CCx takes the logged
            ' user's CCLifor.
            If Val(oCaixa.CCx) = 0 Then
                oCaixa.CCx = usuario.CCLifor
            End If
            oCaixa.HMOv = FormatDateTime(Emissao, DateFormat.ShortDate)
            oCaixa.DMOv = FormatDateTime(Emissao, DateFormat.ShortDate)
            oCaixa.DVenc = FormatDateTime(DVenc, DateFormat.ShortDate)
            oCaixa.CCOnta = CConta
            ' Posted immediately; a False reply becomes an exception, so the caller never queues a
            ' cofre record whose caixa side failed.
            Dim resposta = AdicionarMovimentoCaixa(oCaixa, Doc)
            If resposta = False Then Throw New Exception("Não foi possível efetuar lançamento em Caixa Do Documento : " & Doc & ", do cliente : " & CClifor & vbCrLf & "Contacte o Suporte e informe o erro.")

        Catch ex As Exception
            ' Errors are written to C:\JOIN\LOG\ and rethrown, so no partly filled record is
            ' queued or posted.
            _log = New KeyLog()
            Wait.BLL.Wait.Close
            Dim sCorpoError As String = "Erros addCofre SINC"
            ' The log entry joins message, stack trace, Windows user name and current time,
            ' separated by vertical bars.
            msgLog = "Erro no processo " & vbNewLine & ex.Message & vbNewLine & ex.StackTrace + "|" + Environment.UserName + "|" + FormatDateTime(DateTime.Now, DateFormat.GeneralDate)
            _log.Log("C:\JOIN\LOG\", msgLog, sCorpoError)
            _log = Nothing
            Throw
        End Try
        Sinc.tonomeiodeumaconversacombubble = False
        Return oDesdobramento
    End Function

    ''' <summary>
    ''' Batch entry point: skips rows whose id_areceber is not positive and settles the rest one by
    ''' one through BaixarContas. The first exception ends the loop and is logged here without being
    ''' rethrown, so later rows wait for another run.
    ''' </summary>
    Public Sub Baixar_Contas_AReceber(datos_app As DataTable)
        Try

            Sinc.tonomeiodeumaconversacombubble = True
            Dim verificarNumeroOrigem As New VerificarSeoNumeroOrigemEstaUsadoBo

            Dim nunOrigem1 As String = ""
            Dim formaDr As String = ""
            Dim id_BubDr As String = ""
            Dim idAreceber As Boolean = False
            For Each dt As DataRow In datos_app.Rows()
                If dt.Item("id_areceber") > 0 Then

                    ' Read on every row, so the forma and bubble id passed to BaixarContas are
                    ' always the current row's.
                    formaDr = dt.Item("forma_rec").ToString
                    id_BubDr =  dt.Item("id_areceber")

                    ' Only the first qualifying row fetches a grouping number; every later row
                    ' reuses it as agrup, so all settlements of one call share it.
                    If idAreceber = False Then
                        idAreceber = True
                        formaDr = dt.Item("forma_rec").ToString
                        id_BubDr = dt.Item("id_areceber")
                        Dim eh_perimuta As Boolean = False
                        ' Contains is case-sensitive, so only upper-case forms such as PERMUTA or
                        ' PERMUTA TRANSITÓRIA count, and only the first row's form decides.
                        If formaDr.Trim().Contains("Permuta".ToUpper) Then
                            eh_perimuta = True
                        End If

                        nunOrigem1 = verificarNumeroOrigem.ObterNumeroRandonico("CX_RECEBIDAS", If(eh_perimuta = True, "PT", ""))

                        verificarNumeroOrigem = Nothing
                    End If

                    ' valor, desc and juro pass through isNumero and two-decimal FormatNumber
                    ' before converting to Double; BaixarContas does not read desc or juro.
                    BaixarContas(idAreceber:=dt.Item("id_areceber"),
                                 TipoBaixa:=dt.Item("forma_rec").ToString.Trim,
                                 data:=dt.Item("data").ToString,
                                 agrup:=nunOrigem1,
                                 forma_rec:=formaDr,
                                 id_Bubble:=id_BubDr,
                                 datos_app:=datos_app,
                                 valor:=FormatNumber(Extencoes_Solar.Solar.Extencao.ExtencaoSolar.isNumero(dt.Item("valor").ToString), 2),
                                 desc:=FormatNumber(Extencoes_Solar.Solar.Extencao.ExtencaoSolar.isNumero(dt.Item("desc").ToString), 2),
                                 juro:=FormatNumber(Extencoes_Solar.Solar.Extencao.ExtencaoSolar.isNumero(dt.Item("juros").ToString), 2))

                    Sinc.tonomeiodeumaconversacombubble = False

                End If
            Next
            chegouaoFimdoFluxo = True


        Catch ex As Exception
            _log = New KeyLog()
            Wait.BLL.Wait.Close
            Dim sCorpoError As String = "Erros Baixar_Contas_AReceber SINC"
            msgLog = "Erro no processo " & vbNewLine & ex.Message & vbNewLine & ex.StackTrace + "|" + Environment.UserName + "|" + FormatDateTime(DateTime.Now, DateFormat.GeneralDate)
            _log.Log("C:\JOIN\LOG\", msgLog, sCorpoError)
            _log = Nothing
        End Try
        ' Reached after success and after a logged failure, so the flag ends False either way.
        Sinc.tonomeiodeumaconversacombubble = False
    End Sub

    ''' <summary>
    ''' Set by AddBaixaGrid only after a settlement succeeds, so whenever it is assigned it is True.
    ''' </summary>
    Public baixoucontaareceber As Boolean


    ''' <summary>
    ''' Settles one receivable: looks it up by idAreceber, narrows the app rows to this bubble id
    ''' and queues the movement for its payment form. It then drains the queues and writes the
    ''' receipt and settlement through AddBaixaGrid.
    ''' </summary>
    Public Sub BaixarContas(idAreceber As Integer, TipoBaixa As String, data As String, agrup As String, forma_rec As String, id_Bubble As String, datos_app As DataTable, valor As Double, Optional desc As Double = 0, Optional juro As Double = 0)
        retorno = False
        Try
            Sinc.tonomeiodeumaconversacombubble = True
            'Consultar numero do Contas a Receber
            Dim obterRelacaoAReceberBo = New ObterRelacaoContasAReceberBo()
            Dim dtResultado As DataTable = New DataTable()
            dtResultado = obterRelacaoAReceberBo.ObterContasAReceBer(idAreceber)

            Dim formapv As String = ""

            'deixar somente valores da baixa selecionada

            Dim chave As String = " id_areceber = '" & id_Bubble & "'"
            Dim results() As DataRow
            ' Filters on the bubble id as quoted text, e.g. id_areceber = '42'.
            results = datos_app.Select(chave)

            Dim tbl As DataTable
            tbl = New DataTable
            ' Clone copies only the schema, so the matches are added back one by one. Reassigning
            ' the ByVal parameter leaves the caller's table untouched, while AddBoleto and
            ' AddBaixaGrid see only this receivable's rows.
            tbl = datos_app.Clone
            For Each r As DataRow In results
                tbl.Rows.Add(r.ItemArray)

            Next
            datos_app = tbl

            If dtResultado IsNot Nothing Then
                If dtResultado.Rows.Count > 0 Then

                    Dim tipoBaixa_Minuscula_Maiuscula As String = TipoBaixa.Trim
                    ' Forms are matched against upper-case literals; one matching no case, such as
                    ' PERMUTA TRANSITÓRIA or DINHEIRO CAIXA, queues no movement and goes straight
                    ' to the receipt.
                    Select Case tipoBaixa_Minuscula_Maiuscula
                        Case "Caixa".ToUpper
                            dtCaixa.Add(AddCaixa(Val(dtResultado.Rows(0).Item("ID").ToString()), dtResultado.Rows(0).Item("Doc").ToString(), Val(dtResultado.Rows(0).Item("Areceber.CCLifor").ToString()), data, FormatNumber(valor, 2), Val(dtResultado.Rows(0).Item("CConta").ToString()), dtResultado.Rows(0).Item("DVenc").ToString(), data, dtResultado, agrup, forma_rec, False))
                        Case "Dinheiro Cofre".ToUpper, "COFRE", "Permuta".ToUpper
                            dtCofre.Add(addCofre(id:=Val(dtResultado.Rows(0).Item("ID").ToString()), Doc:=dtResultado.Rows(0).Item("Doc").ToString(), CClifor:=Val(dtResultado.Rows(0).Item("Areceber.CCLifor").ToString()), Emissao:=data, Receber:=FormatNumber(valor, 2), CConta:=Val(dtResultado.Rows(0).Item("CConta").ToString()), DVenc:=dtResultado.Rows(0).Item("DVenc").ToString(), Compensar:=data, dtResultado:=dtResultado, agrup:=agrup, forma_rec:=forma_rec))
                        Case "Boleto".ToUpper, "PIX/Transferência".ToUpper, "Cartão".ToUpper

                            If TipoBaixa.Trim = "PIX/Transferência".ToUpper Then
                                formapv = "PIX/Transferência".ToUpper()
                            End If
                            If TipoBaixa.Trim = "Boleto".ToUpper Then
                                formapv = "Boleto".ToUpper()
                            End If
                            If TipoBaixa.Trim = "Cartão".ToUpper Then
                                formapv = ""
                            End If

                            ' Card leaves formapv empty, which sends 1 as the next argument; PIX
                            ' and boleto send 0. For example, BOLETO gives formapv BOLETO and 0.
                            dtBanco.Add(AddBoleto(Val(dtResultado.Rows(0).Item("ID").ToString()), dtResultado.Rows(0).Item("Doc").ToString(), Val(dtResultado.Rows(0).Item("Areceber.CCLifor").ToString()), data, FormatNumber(valor, 2), Val(dtResultado.Rows(0).Item("CConta").ToString()), data, formapv, If(formapv = "", 1, 0), dtResultado, agrup, forma_rec, False, datos_app))

                    End Select

                Else

                    ' No receivable matched: with a bubble id the remote record is deleted through
                    ' DeletaDadosMysqlAreceber_Async, whose task is not awaited, and Exit Try
                    ' skips posting and the receipt.
                    If id_Bubble.Trim <> "" Then
                        Sinc.tonomeiodeumaconversacombubble = False
                        Dim deletaDadosMysql = DeletaDadosMysqlAreceber_Async(id_Bubble, False)
                        Exit Try
                    End If

                End If
            End If


            'FLUXO DE CAIXA ---  CAIXA ---  INCLUSAO DO MOVIMENTO(ES) 

            If dtCaixa.Count > 0 Then
                ' Queued movements are posted in a fixed order: caixa, then cofre, then banco. A
                ' failed post throws, which skips the remaining lists, the receipt and the
                ' settlement. Each item leaves its list as soon as it posts, so only the items
                ' not yet posted stay queued for the next call.
                For Each itemCaixa As CX_CAIXA In dtCaixa.ToArray()
                    ' oMovimento ends up pointing at the queued object itself; the fresh instance
                    ' is discarded.
                    Dim oMovimento As New CX_CAIXA()
                    oMovimento = itemCaixa
                    Dim resposta = AdicionarMovimentoCaixa(oMovimento, itemCaixa.Doc)
                    If resposta = False Then
                        Throw New Exception("Não foi possível efetuar lançamento em Caixa Do Documento : " & itemCaixa.Doc & ", do cliente : " & itemCaixa.CCliFor & vbCrLf & "Contacte o Suporte e informe o erro.")
                    End If
                    dtCaixa.Remove(itemCaixa)
                Next
            End If
            'FLUXO DE CAIXA ---  COFRE ---  INCLUSAO DO MOVIMENTO(ES)
            If dtCofre.Count > 0 Then
                ' ToArray takes a snapshot so items can be removed inside the loop; removing from
                ' a List while enumerating it directly throws.
                For Each itemCofre As CX_COFRE In dtCofre.ToArray()
                    Dim oMovimento As New CX_COFRE()
                    oMovimento = itemCofre
                    Dim resposta = AdicionarMovimentoCofre(oMovimento, itemCofre.Origem2)
                    If resposta = False Then
                        Throw New Exception("Não foi possível efetuar lançamento em Cofre do Documento : " & itemCofre.Origem2 & ", do cliente : " & itemCofre.CCLifor & vbCrLf & "Contacte o Suporte e informe o erro.")
                    End If
                    dtCofre.Remove(itemCofre)
                Next
            End If
            'FLUXO DE CAIXA ---  BANCO ---  INCLUSAO DO MOVIMENTO(ES)
            If dtBanco.Count > 0 Then
                For Each itemBanco As CX_BANCO In dtBanco.ToArray()
                    Dim oMovimento As New CX_BANCO()
                    oMovimento = itemBanco
                    Dim resposta = AdicionarMovimentoBoleto(oMovimento, itemBanco.Doc)
                    If resposta = False Then
                        Throw New Exception("Não foi possível efetuar lançamento em Boleto do Documento : " & itemBanco.Doc & ", do cliente : " & itemBanco.COrigem & vbCrLf & "Contacte o Suporte e informe o erro.")
                    End If
                    dtBanco.Remove(itemBanco)
                Next
            End If


            Dim formaTermosQueSelecionaCOMOFORMAPG_REF_VALORESdoAREceber As String = ""


            ' Maps the form to the short code stored with the receipt, e.g. PIX/TRANSFERÊNCIA
            ' gives BCO and CARTÃO gives CCD; an unmatched form leaves the code empty.
            Select Case forma_rec.Trim()
                Case "Dinheiro Cofre".ToUpper, "Dinheiro Caixa".ToUpper, "COFRE", "CAIXA"
                    formaTermosQueSelecionaCOMOFORMAPG_REF_VALORESdoAREceber = "DIN"
                Case "PIX/Transferência".ToUpper
                    formaTermosQueSelecionaCOMOFORMAPG_REF_VALORESdoAREceber = "BCO"
                Case "Boleto".ToUpper
                    formaTermosQueSelecionaCOMOFORMAPG_REF_VALORESdoAREceber = "BOL"
                Case "Cartão".ToUpper
                    formaTermosQueSelecionaCOMOFORMAPG_REF_VALORESdoAREceber = "CCD"
                Case "Permuta Transitória".ToUpper
                    formaTermosQueSelecionaCOMOFORMAPG_REF_VALORESdoAREceber = "PT"
            End Select

            ' data is parsed with CDate, turned back into text in the current culture and parsed
            ' again in AddBaixaGrid, so it must be a date that culture can read.
            Me.AddBaixaGrid(formaTermosQueSelecionaCOMOFORMAPG_REF_VALORESdoAREceber, dtResultado, CStr(CDate(data)), agrup, id_Bubble, datos_app)

        Catch ex As Exception
            ' Errors are logged and rethrown, so the batch stops and its queue is kept.
            _log = New KeyLog()
            Wait.BLL.Wait.Close
            Dim sCorpoError As String = "Erros BaixarContas SINC"
            msgLog = "Erro no processo " & vbNewLine & ex.Message & vbNewLine & ex.StackTrace + "|" + Environment.UserName + "|" + FormatDateTime(DateTime.Now, DateFormat.GeneralDate)
            _log.Log("C:\JOIN\LOG\", msgLog, sCorpoError)
            _log = Nothing
            Throw
        End Try
        Sinc.tonomeiodeumaconversacombubble = False
    End Sub
    ''' <summary>
    ''' Writes the receipt from the first filtered app row, then settles the receivable in full or
    ''' in part by comparing that row's valor with the saldo column. Failures become fixed messages
    ''' that are logged here and rethrown, so BaixarContas and the batch log them again.
    ''' </summary>
    Private Function AddBaixaGrid(tipo As String, dtResultado As DataTable, Emissao As String, agrup As String, id_Bubble As String, datos_app As DataTable)
        Sinc.tonomeiodeumaconversacombubble = True
        Try
            'FLUXO DE BAIXA
            'inclusao do CX_Recebias
            Dim result1 As Boolean
            Try
                ' Any exception from building or saving the receipt is swallowed here, leaving
                ' result1 False, so the check below reports it with the fixed message.
                result1 = AdicionoCX_RECEIDAS(addCX_Recebidas(Val(dtResultado.Rows(0).Item("ID").ToString()), dtResultado.Rows(0).Item("Doc").ToString(), Val(dtResultado.Rows(0).Item("Areceber.CCLifor").ToString()), FormatDateTime(CDate(Emissao), DateFormat.ShortDate), isNumero(datos_app.Rows(0).Item("valor").ToString), tipo, 0, 0, "Integral", 0, dtResultado, agrup, datos_app), dtResultado.Rows(0).Item("Doc").ToString())
            Catch ex As Exception
            End Try

            If result1 = False Then Throw New Exception("Não foi possível efetuar a Baixa Integral do Documento : " & dtResultado.Rows(0).Item("Doc").ToString() & ", do cliente : " & dtResultado.Rows(0).Item("NCLifor").ToString() & vbCrLf & "Contacte o Suporte e informe o erro.")

            Dim vlBaixa As Double = isNumero(datos_app.Rows(0).Item("valor").ToString)
            Dim sldBaixa As Double = isNumero(dtResultado.Rows(0).Item("saldo").ToString)

            Dim result3 As Boolean

            ' Example: with saldo 500, a valor of 500 or 600 settles in full, while 200 settles
            ' partially with 500 − 200 = 300 passed as the remaining balance.
            If vlBaixa >= sldBaixa Then
                Try
                    result3 = BaixaIntegral(Val(dtResultado.Rows(0).Item("ID").ToString()), dtResultado.Rows(0).Item("Doc").ToString(), Val(dtResultado.Rows(0).Item("Areceber.CCLifor").ToString()), tipo, id_Bubble, datos_app)
                Catch ex As Exception
                    Throw New Exception("Não foi possível efetuar a Baixa Integral do Documento : " & dtResultado.Rows(0).Item("Doc").ToString() & ", do cliente : " & dtResultado.Rows(0).Item("NCLifor").ToString() & vbCrLf & "Contacte o Suporte e informe o erro.")
                End Try
            Else
                Try
                    ' The remainder uses CDbl on the raw column texts rather than isNumero, so
                    ' both must parse as numbers in the current culture.
                    result3 = BaixaParcial(Val(dtResultado.Rows(0).Item("ID").ToString()), dtResultado.Rows(0).Item("Doc").ToString(), Val(dtResultado.Rows(0).Item("Areceber.CCLifor").ToString()), tipo, id_Bubble, datos_app, CDbl(dtResultado.Rows(0).Item("saldo").ToString) - CDbl(datos_app.Rows(0).Item("valor").ToString))
                Catch ex As Exception
                    Throw New Exception("Não foi possível efetuar a Baixa Parcial do Documento : " & dtResultado.Rows(0).Item("Doc").ToString() & ", do cliente : " & dtResultado.Rows(0).Item("NCLifor").ToString() & vbCrLf & "Contacte o Suporte e informe o erro.")
                End Try
            End If

            If result3 = False Then Throw New Exception("Não foi possível efetuar a Baixa Integral do Documento : " & dtResultado.Rows(0).Item("Doc").ToString() & ", do cliente : " & dtResultado.Rows(0).Item("NCLifor").ToString() & vbCrLf & "Contacte o Suporte e informe o erro.")

            baixoucontaareceber = result3
        Catch ex As Exception
            _log = New KeyLog()
            Wait.BLL.Wait.Close
            Dim sCorpoError As String = "Erros AddBaixaGrid SINC"
            msgLog = "Erro no processo " & vbNewLine & ex.Message & vbNewLine & ex.StackTrace + "|" + Environment.UserName + "|" + FormatDateTime(DateTime.Now, DateFormat.GeneralDate)
            _log.Log("C:\JOIN\LOG\", msgLog, sCorpoError)
            _log = Nothing
            Throw
        End Try
        Sinc.tonomeiodeumaconversacombubble = False
    End Function

End Class
