' Builds and records paired bank (CX_BANCO) and cash (CX_CAIXA) movements for a received or paid
' document. AddMovBanc turns the first row of an app table into a transfer between accounts and
' looks up the bank by account number. It then saves the cash movement through
' AdicionarMovimentoCaixa and the bank movement through AdicionarMovimentoBoleto, which wraps
' AdicionarCX_BancoBO and writes an audit entry on success. AddBoleto builds the same pair, either
' from a document result row or, when _idBubble_ is set, from the movement date alone. It saves
' only the cash movement and hands the bank movement back to its caller. Callers must set usuario,
' idCliforPadrao and nomePessoaPadrao first, and every method raises the shared flag
' tonomeiodeumaconversacombubble while it runs.
Imports Key.Entidades
Imports Loguin.Entidades
Imports Financeiro.BLL
Imports GENERIC.BLL
Imports Extencoes_Solar
Imports Extencoes_Solar.Solar.Extencao

Partial Public Class Sinc
    ''' <summary>
    ''' Result of the last AdicionarMovimentoBoleto call; it is reset to False on entry, so a failed
    ''' insert or an uncaught exception leaves it False.
    ''' </summary>
    Public retorno As Boolean
    Private _ConsultaGenericaBo As New GENERIC.BLL.ConsultaGenericaBo
    ''' <summary>
    ''' In AddBoleto, when no dtResultado is passed, a non-blank value selects custom mode: dates
    ''' come from Emissao and no party or document is read from a result row. It must not be Nothing
    ''' in that case, or Trim throws and AddBoleto logs and rethrows.
    ''' </summary>
    Public _idBubble_ As String
    ''' <summary>
    ''' Cash movement last built by AddMovBanc or AddBoleto; unlike the bank movement it is a field
    ''' and is not cleared afterwards.
    ''' </summary>
    Private _CX_CAIXA As CX_CAIXA
    Private _CX_BANCO As CX_BANCO
    Private _AdicionarCX_BancoBO As AdicionarCX_BancoBO
    Public usuario As Key_Usuario
    ''' <summary>
    ''' Converted with CInt into the cash destination of receipts in AddBoleto, so it must hold a
    ''' whole number.
    ''' </summary>
    Public sngCliforCX As String
    ''' <summary>
    ''' Default party used as destination of receipts and origin of payments; nomePessoaPadrao is
    ''' the matching name.
    ''' </summary>
    Public idCliforPadrao As Integer
    Public nomePessoaPadrao As String
    Private _log As Key.LOG.KeyLog
    Private msgLog As String
    ''' <summary>
    ''' Shared across all instances and set True on entry and False on exit of each method, nested
    ''' calls included. So once AddMovBanc has called AdicionarMovimentoBoleto, the flag is already
    ''' False before AddMovBanc returns.
    ''' </summary>
    Public Shared tonomeiodeumaconversacombubble As Boolean

    ''' <summary>
    ''' Saves a prepared bank movement through a new AdicionarCX_BancoBO and returns its result; Doc
    ''' is used only in the audit text.
    ''' </summary>
    Public Function AdicionarMovimentoBoleto(_mCX_BANCO As CX_BANCO, Doc As String) As Boolean
        tonomeiodeumaconversacombubble = True
        retorno = False
        Try
            _AdicionarCX_BancoBO = New AdicionarCX_BancoBO()
            _CX_BANCO = _mCX_BANCO
            _AdicionarCX_BancoBO._CX_BANCO = _CX_BANCO
            retorno = _AdicionarCX_BancoBO.AdicionarCX_BANCO()
        Catch ex As AdicionarCX_CAIXAExceptions
            _log = New Key.LOG.KeyLog()
            Wait.BLL.Wait.Close()
            Dim eHoraLog As String = "Erros AdicionarMovimentoBoleto SINC"
            msgLog = "Erro no processo " & vbNewLine & ex.Message & vbNewLine & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Date.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)
            _log.Log("C:\JOIN\LOG\", msgLog, eHoraLog)
            _log = Nothing
        Finally
            ' The audit entry is written only on success; its header joins the user's code, name
            ' and today's date prepared by PreparaStringNFe, so usuario must be set.
            If retorno = True Then
                _log = New Key.LOG.KeyLog()
                Wait.BLL.Wait.Close()
                Dim eHr As String = usuario.CUsuario & "-" & usuario.NUsuario & "-" & Extencoes_Solar.Solar.Extencao.ExtencaoSolar.PreparaStringNFe(FormatDateTime(Date.Now, Microsoft.VisualBasic.DateFormat.ShortDate).ToString, True, True)
                msgLog = "Incluiu Movimento Bancário pelo recebimento do boleto / cartão" & " da parcela da " & "Operação" & " Documento : " & Doc & "|" & Environment.UserName & "|" & FormatDateTime(Date.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)
                _log.Log("C:\JOIN\LOG\", msgLog, eHr)
                _log = Nothing
            End If
            ' Clearing the field does not touch the movements held by AddMovBanc or AddBoleto,
            ' which build their own local CX_BANCO.
            _AdicionarCX_BancoBO = Nothing
            _CX_BANCO = Nothing
            tonomeiodeumaconversacombubble = False
        End Try
        Return retorno
    End Function

    ''' <summary>
    ''' Builds a balance transfer from the first row of dt: qual 0 reads conta_entrar and records a
    ''' credit, while any other value reads conta_sair and records a debit. The cash movement is
    ''' saved before the bank movement, and any failure is logged and yields Nothing.
    ''' </summary>
    Public Function AddMovBanc(nns As String, dt As DataTable, qual As Integer) As CX_BANCO
        tonomeiodeumaconversacombubble = True
        ' Local that shadows the _CX_BANCO field, so AdicionarMovimentoBoleto clearing the field
        ' leaves the returned object intact.
        Dim _CX_BANCO As New CX_BANCO
        Try
            _CX_BANCO.Origem = nns
            Dim cob As String = ""
            Dim data As String = ""
            Dim qcl As String = ""
            Dim sngCobranca As String = ""
            ' Failures in this lookup are swallowed and CBco keeps its initial value. If dt has no
            ' rows, data is never assigned, so the CDate conversions below fail and the outer
            ' Catch returns Nothing.
            Try
                If dt.Rows.Count > 0 Then
                    Dim dtResN As New DataTable
                    _ConsultaGenericaBo = New ConsultaGenericaBo()
                    data = dt.Rows(0)("dtcpmp").ToString
                    If qual = 0 Then
                        cob = dt.Rows(0)("conta_entrar").ToString
                        ' The part returned by PegarParteDeUmaString, stripped of dashes, is
                        ' removed below together with its leading dash. For example, a part "6"
                        ' taken from "12345-6" makes the lookup use CCor Like '12345'.
                        sngCobranca = cob.PegarParteDeUmaString("-").Replace("-", "")
                    Else
                        cob = dt.Rows(0)("conta_sair").ToString
                        sngCobranca = cob.PegarParteDeUmaString("-").Replace("-", "")
                    End If
                    cob = cob.Replace("-" & sngCobranca, "")
                    ' Single quotes in the account are doubled so the text stays one SQL literal;
                    ' when no Bco row matches, CBco is left unset.
                    dtResN = _ConsultaGenericaBo.ConsultaGenerica("Select * from Bco where CCor Like '" & cob.Replace("'", "''") & "'")
                    If dtResN.Rows.Count > 0 Then
                        _CX_BANCO.CBco = Val(dtResN.Rows(0)("CBco").ToString)
                    End If
                End If
            Catch ex As Exception
            End Try
            _CX_BANCO.Doc = nns
            ' Each date is formatted as short-date text and parsed back with CDate to drop the
            ' time part, so a data value with a time of 14:30 gives midnight of the same day.
            _CX_BANCO.DMov = CDate(FormatDateTime(CDate(data), DateFormat.ShortDate))
            _CX_BANCO.DEmis = CDate(FormatDateTime(_CX_BANCO.DMov, DateFormat.ShortDate))
            _CX_BANCO.DVenc = CDate(FormatDateTime(_CX_BANCO.DMov, DateFormat.ShortDate))
            _CX_BANCO.OBS = "AJUSTE/TRANSFERENCIA DE SALDO ENTRE CONTAS FEITO PELO APP."
            ' qual 0 is a credit on account 99999 and anything else a debit on 88888; in both
            ' cases origin and destination are the default party.
            If qual = 0 Then
                _CX_BANCO.Natu = "C"
                _CX_BANCO.CConta = 99999
                _CX_BANCO.Debito = 0  'Aqui
                ' The value passes through FormatNumber's two-decimal text before being stored,
                ' and a non-numeric valor throws, so the Catch returns Nothing.
                _CX_BANCO.Credito = FormatNumber(dt.Rows(0)("valor").ToString, 2) 'Aqui
                _CX_BANCO.COrigem = idCliforPadrao  'Aqui
                _CX_BANCO.NOrigem = nomePessoaPadrao
                _CX_BANCO.CDestino = idCliforPadrao
                _CX_BANCO.NDestino = nomePessoaPadrao
            Else
                _CX_BANCO.Natu = "D"
                _CX_BANCO.CConta = 88888
                _CX_BANCO.Debito = FormatNumber(dt.Rows(0)("valor").ToString, 2) 'Aqui
                _CX_BANCO.Credito = 0  'Aqui
                _CX_BANCO.COrigem = idCliforPadrao
                _CX_BANCO.NOrigem = nomePessoaPadrao
                _CX_BANCO.CDestino = idCliforPadrao
                _CX_BANCO.NDestino = nomePessoaPadrao
            End If
            _CX_BANCO.Valor = FormatNumber(dt.Rows(0)("valor").ToString, 2) 'Aqui

            _CX_BANCO.DComp = CDate(FormatDateTime(CDate(data), DateFormat.ShortDate))
            _CX_BANCO.Desab = False
            _CX_BANCO.Venda = nns
            ' The cash movement mirrors the bank one, with the same nature, value, observation,
            ' account and due date, stored as a reconciled bank transfer with zero balances.
            _CX_CAIXA = New CX_CAIXA
            _CX_CAIXA.Origem1 = nns
            _CX_CAIXA.CCliFor = idCliforPadrao
            _CX_CAIXA.Doc = nns
            _CX_CAIXA.DEmis = CDate(FormatDateTime(CDate(data), DateFormat.ShortDate))
            _CX_CAIXA.Natu = _CX_BANCO.Natu
            If qual = 0 Then
                _CX_CAIXA.Debito = 0
                _CX_CAIXA.Credito = FormatNumber(_CX_BANCO.Valor, 2)
            Else
                _CX_CAIXA.Debito = FormatNumber(_CX_BANCO.Valor, 2)
                _CX_CAIXA.Credito = 0
            End If
            _CX_CAIXA.Valor = FormatNumber(_CX_BANCO.Valor, 2)
            _CX_CAIXA.OBS = _CX_BANCO.OBS
            _CX_CAIXA.Desab = False
            _CX_CAIXA.SaldoDisponivelEncerramento = 0
            _CX_CAIXA.SaldoTotalEncerramento = 0
            _CX_CAIXA.SaldoAbertura = 0
            _CX_CAIXA.DComp = CDate(FormatDateTime(CDate(data), DateFormat.ShortDate))
            _CX_CAIXA.CUsuario = usuario.CUsuario
            _CX_CAIXA.Status = "CONCILIADO"
            _CX_CAIXA.Forma = "TRANSFERÊNCIA BANCÁRIA"
            _CX_CAIXA.Tipo = "BANCO"
            If qual = 0 Then
                _CX_CAIXA.CDestino = idCliforPadrao
            Else
                _CX_CAIXA.CDestino = idCliforPadrao
            End If
            Dim So As Integer = 0
            So = usuario.CCLifor
            _CX_CAIXA.CCx = So
            If Val(_CX_CAIXA.CCx) = 0 Then _CX_CAIXA.CCx = usuario.CCLifor
            ' HMOv keeps the time part of data, while DMOv and DComp keep only its date.
            _CX_CAIXA.HMOv = FormatDateTime(CDate(data), DateFormat.LongTime)
            _CX_CAIXA.DMOv = CDate(FormatDateTime(CDate(data), DateFormat.ShortDate))
            _CX_CAIXA.DVenc = CDate(FormatDateTime(_CX_BANCO.DVenc, DateFormat.ShortDate))
            _CX_CAIXA.CCOnta = _CX_BANCO.CConta
            ' The cash result is held in teste, but only a failed bank insertion raises the
            ' exception that makes this method return Nothing.
            Dim teste As Boolean = AdicionarMovimentoCaixa(_CX_CAIXA, nns)
            If Not AdicionarMovimentoBoleto(_CX_BANCO, nns) Then Throw New Exception("Não foi possível efetuar lançamento em Banco do Documento : " & nns & vbCrLf & "Contacte o Suporte e informe o erro.")
        Catch ex As Exception
            _log = New Key.LOG.KeyLog()
            Wait.BLL.Wait.Close()
            Dim eHoraLog As String = "Erros AddMovBanc SINC"
            msgLog = "Erro no processo " & vbNewLine & ex.Message & vbNewLine & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Date.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)
            _log.Log("C:\JOIN\LOG\", msgLog, eHoraLog)
            _log = Nothing
            _CX_BANCO = Nothing
        End Try
        tonomeiodeumaconversacombubble = False
        ' Nothing is returned when the Catch ran, so a returned movement was saved.
        Return _CX_BANCO
    End Function

    ''' <summary>
    ''' Builds a bank movement for a received (ap False, credit) or paid (ap True, debit) document
    ''' and saves only the matching cash movement; the bank movement is returned unsaved. Either a
    ''' one-row dtResultado or a non-blank _idBubble_ is required, and any failure is logged and
    ''' rethrown.
    ''' </summary>
    Public Function AddBoleto(id As Integer, Doc As String, CClifor As Integer, Emissao As Date, Receber As Double, CConta As Integer, Optional Compensar As Date? = Nothing, Optional tpBaixa As String = "", Optional ByVal CCD As Boolean = False, Optional dtResultado As DataTable = Nothing, Optional agrup As String = "", Optional forma_rec As String = "", Optional ap As Boolean = False, Optional datos_app As DataTable = Nothing) As CX_BANCO
        Dim _CX_BANCO As New CX_BANCO
        tonomeiodeumaconversacombubble = True
        Try
            _CX_BANCO.Origem = agrup
            Dim isCCustom As Boolean = False
            If dtResultado IsNot Nothing Then
                ' With a result row, the bank code comes from COutro, and the account lookup below
                ' runs only when that value is not positive.
                _CX_BANCO.CBco = Val(dtResultado.Rows(0)("COutro").ToString)
            Else
                If _idBubble_.Trim <> "" Then
                    isCCustom = True
                End If
            End If
            ' Errors here, including a missing datos_app, are swallowed and CBco stays as it was.
            ' The account is split and looked up as in AddMovBanc, but only outside custom mode is
            ' conta read from datos_app.
            Try
                If _CX_BANCO.CBco <= 0 Then
                    If datos_app.Rows.Count > 0 Then
                        If datos_app.Rows(0)("conta").ToString <> "" Then
                            Dim dtResN As New DataTable
                            _ConsultaGenericaBo = New ConsultaGenericaBo()
                            Dim cob, data, bco, sngCobranca As String
                            cob = ""
                            data = ""
                            bco = ""
                            sngCobranca = ""
                            If isCCustom = False Then
                                cob = datos_app.Rows(0)("conta").ToString
                                data = datos_app.Rows(0)("dcomp").ToString
                                bco = datos_app.Rows(0)("banco").ToString
                                sngCobranca = cob.PegarParteDeUmaString("-").Replace("-", "")
                            End If
                            cob = cob.Replace("-" & sngCobranca, "")
                            dtResN = _ConsultaGenericaBo.ConsultaGenerica("Select * from Bco where CCor Like '" & cob.Replace("'", "''") & "'")
                            If dtResN.Rows.Count > 0 Then
                                _CX_BANCO.CBco = Val(dtResN.Rows(0)("CBco").ToString)
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
            End Try
            _CX_BANCO.Doc = Doc
            _CX_BANCO.DMov = CDate(FormatDateTime(Emissao, DateFormat.ShortDate))
            ' Outside custom mode dtResultado is read from here on, so it must hold at least one row
            ' with DEmis and DVenc. Otherwise the outer Catch logs and returns the partial
            ' movement.
            If isCCustom = False Then
                _CX_BANCO.DEmis = CDate(FormatDateTime(CDate(dtResultado.Rows(0)("DEmis").ToString), DateFormat.ShortDate))
                _CX_BANCO.DVenc = CDate(FormatDateTime(CDate(dtResultado.Rows(0)("DVenc").ToString), DateFormat.ShortDate))
            Else
                _CX_BANCO.DEmis = CDate(FormatDateTime(_CX_BANCO.DMov, DateFormat.ShortDate))
                _CX_BANCO.DVenc = CDate(FormatDateTime(_CX_BANCO.DMov, DateFormat.ShortDate))
            End If
            _CX_BANCO.CConta = CConta

            ' ap False credits Receber from the row's CCLifor to the default party; ap True debits
            ' it from the default party to the row's CCLifor and adds an upper-case note with the
            ' document, payable ID and Origem2. In custom mode the row's party is skipped.
            _CX_BANCO.Natu = If(Not ap, "C", "D")
            If Not ap Then
                _CX_BANCO.Debito = 0
                _CX_BANCO.Credito = FormatNumber(Receber, 2)
                If isCCustom = False Then
                    _CX_BANCO.COrigem = CInt(dtResultado.Rows(0)("CCLifor").ToString)
                    _CX_BANCO.NOrigem = dtResultado.Rows(0)("NCLifor").ToString
                End If
                _CX_BANCO.CDestino = idCliforPadrao
                _CX_BANCO.NDestino = nomePessoaPadrao
            Else
                _CX_BANCO.Debito = FormatNumber(Receber, 2)
                _CX_BANCO.Credito = 0
                _CX_BANCO.COrigem = idCliforPadrao
                _CX_BANCO.NOrigem = nomePessoaPadrao
                If isCCustom = False Then
                    _CX_BANCO.CDestino = CInt(dtResultado.Rows(0)("CCLifor").ToString)
                    _CX_BANCO.NDestino = dtResultado.Rows(0)("NCLifor").ToString
                    _CX_BANCO.OBS = ("Pagamento por meio de Baixa do Documento : " & Doc.Trim & ", relacionados aos dados do Contas a Pagar ID : " & dtResultado.Rows(0)("ID").ToString & " , Origem : " & dtResultado.Rows(0)("Origem2").ToString).ToString.ToUpper
                End If
            End If
            _CX_BANCO.Valor = FormatNumber(Receber, 2)
            ' DComp is set only when Compensar is given, on both movements; otherwise it keeps the
            ' property's default.
            If Compensar IsNot Nothing Then
                _CX_BANCO.DComp = CDate(FormatDateTime(Compensar.Value, DateFormat.ShortDate))
            End If
            _CX_BANCO.Desab = False
            _CX_BANCO.Venda = agrup
            _CX_CAIXA = New CX_CAIXA
            _CX_CAIXA.Origem1 = agrup
            _CX_CAIXA.CCliFor = CClifor
            ' In custom mode the cash movement's Doc is left unset.
            If isCCustom = False Then
                _CX_CAIXA.Doc = dtResultado.Rows(0)("Doc").ToString
            End If
            _CX_CAIXA.DEmis = CDate(FormatDateTime(Emissao, DateFormat.ShortDate))
            _CX_CAIXA.Natu = If(Not ap, "C", "D")
            If Not ap Then
                _CX_CAIXA.Debito = 0
                _CX_CAIXA.Credito = FormatNumber(_CX_BANCO.Valor, 2)
            Else
                _CX_CAIXA.Debito = FormatNumber(_CX_BANCO.Valor, 2)
                _CX_CAIXA.Credito = 0
            End If
            _CX_CAIXA.Valor = FormatNumber(_CX_BANCO.Valor, 2)
            _CX_CAIXA.OBS = _CX_BANCO.OBS
            _CX_CAIXA.Desab = False
            _CX_CAIXA.SaldoDisponivelEncerramento = 0
            _CX_CAIXA.SaldoTotalEncerramento = 0
            _CX_CAIXA.SaldoAbertura = 0
            If Compensar IsNot Nothing Then
                _CX_CAIXA.DComp = CDate(FormatDateTime(Compensar.Value, DateFormat.ShortDate))
            End If
            _CX_CAIXA.CUsuario = usuario.CUsuario
            _CX_CAIXA.Status = "CONCILIADO"
            ' CCD True marks a debit card; otherwise a blank tpBaixa means a boleto and any other
            ' text a bank transfer.
            If CCD = False Then
                If tpBaixa.Trim = "" Then
                    _CX_CAIXA.Forma = "BOLETO BANCÁRIO"
                    _CX_CAIXA.Tipo = "BOLETO"
                Else
                    _CX_CAIXA.Forma = "TRANSFERÊNCIA BANCÁRIA"
                    _CX_CAIXA.Tipo = "BANCO"
                End If

            Else
                _CX_CAIXA.Forma = "CARTÃO DE DÉBITO"
                _CX_CAIXA.Tipo = "CARTÃO"
            End If
            ' A receipt sends the cash movement to sngCliforCX, converted with CInt, and a payment
            ' sends it to CClifor.
            If Not ap Then
                _CX_CAIXA.CDestino = CInt(sngCliforCX)
            Else
                _CX_CAIXA.CDestino = CClifor
            End If
            Dim So As Integer = 0
            So = usuario.CCLifor
            _CX_CAIXA.CCx = So
            If Val(_CX_CAIXA.CCx) = 0 Then _CX_CAIXA.CCx = usuario.CCLifor
            _CX_CAIXA.HMOv = FormatDateTime(Emissao, DateFormat.LongTime)
            _CX_CAIXA.DMOv = CDate(FormatDateTime(Emissao, DateFormat.ShortDate))
            _CX_CAIXA.DVenc = CDate(FormatDateTime(_CX_BANCO.DVenc, DateFormat.ShortDate))
            _CX_CAIXA.CCOnta = CConta
            Dim teste As Boolean = AdicionarMovimentoCaixa(_CX_CAIXA, Doc)
            ' A failed cash insertion becomes an exception naming the document and client, which
            ' the Catch logs and rethrows.
            If teste = False Then Throw New Exception("Não foi possível efetuar lançamento em Caixa Do Documento : " & Doc & ", do cliente : " & CClifor & vbCrLf & "Contacte o Suporte e informe o erro.")
        Catch ex As Exception
            _log = New Key.LOG.KeyLog()
            Wait.BLL.Wait.Close()
            Dim eHoraLog As String = "Erros AddBoleto SINC"
            msgLog = "Erro no processo " & vbNewLine & ex.Message & vbNewLine & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Date.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)
            _log.Log("C:\JOIN\LOG\", msgLog, eHoraLog)
            _log = Nothing
            ' Because the exception is rethrown, the flag reset after the Try is not reached on
            ' failure, and tonomeiodeumaconversacombubble stays True.
            Throw
        End Try
        tonomeiodeumaconversacombubble = False
        Return _CX_BANCO
    End Function

End Class
