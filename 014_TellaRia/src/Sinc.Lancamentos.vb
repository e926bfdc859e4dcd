Imports Financeiro.BLL

Partial Public Class Sinc

    ''' <summary>
    ''' Builds the cash (caixa) movement of a receivable or, with ap, a payable settled in cash, or
    ''' of a payment made in the app without one (no dtResultado). Shaped as addCofre; the caller
    ''' queues the movement and posts it through AdicionarMovimentoCaixa.
    ''' </summary>
    Public Function AddCaixa(id As Integer, Doc As String, CClifor As Integer, Emissao As Date, Receber As Double,
                             CConta As Integer, DVenc As Date, Optional Compensar As DateTime? = Nothing, Optional dtResultado As DataTable = Nothing, Optional agrup As String = "", Optional forma_rec As String = "", Optional ap As Boolean = False) As CX_CAIXA
        Sinc.tonomeiodeumaconversacombubble = True
        Dim oCaixa As New CX_CAIXA
        Try
            oCaixa.Origem1 = agrup
            oCaixa.CCliFor = CClifor
            oCaixa.Doc = If(Doc.Trim <> "", Doc, dtResultado.Rows(0).Item("Doc").ToString)
            oCaixa.DEmis = Emissao.Date
            oCaixa.Valor = FormatNumber(Receber, 2)
            ' A receivable is a credit, a payable or a payment made in the app a debit.
            oCaixa.Natu = If(Not ap AndAlso dtResultado IsNot Nothing, "C", "D")
            oCaixa.Credito = If(oCaixa.Natu = "C", oCaixa.Valor, 0)
            oCaixa.Debito = If(oCaixa.Natu = "D", oCaixa.Valor, 0)
            If dtResultado Is Nothing Then
                oCaixa.OBS = "Pagamento AVULSO feito pelo APP referente ao Documento : " & Doc.Trim
            ElseIf Not ap Then
                oCaixa.OBS = ("Recebimento por meio de Baixa do Documento : " & Doc.Trim & ", relacionados aos dados do Contas a Receber ID : " & dtResultado.Rows(0).Item("ID").ToString() & " , Nosso número : " & dtResultado.Rows(0).Item("Origem2").ToString()).ToUpper
            Else
                oCaixa.OBS = ("Pagamento por meio de Baixa do Documento : " & Doc.Trim & ", relacionados aos dados do Contas a Pagar ID : " & dtResultado.Rows(0).Item("ID").ToString() & " , Origem : " & dtResultado.Rows(0).Item("Origem2").ToString()).ToUpper
            End If
            oCaixa.Desab = False
            oCaixa.SaldoDisponivelEncerramento = 0
            oCaixa.SaldoTotalEncerramento = 0
            oCaixa.SaldoAbertura = 0
            If Compensar IsNot Nothing Then oCaixa.DComp = Compensar.Value.Date
            oCaixa.CUsuario = usuario.CUsuario
            oCaixa.Status = "CONCILIADO"
            oCaixa.Forma = If(Extencoes_Solar.Solar.Extencao.ExtencaoSolar.Left(agrup, 2) = "PT", "PERMUTA", "DINHEIRO")
            oCaixa.Tipo = "CAIXA"
            ' On receivables the money goes to sngCliforCX; on payables it goes to the client.
            oCaixa.CDestino = If(ap, CClifor, CInt(sngCliforCX))
            oCaixa.CCx = usuario.CCLifor
            oCaixa.HMOv = FormatDateTime(Emissao, Microsoft.VisualBasic.DateFormat.LongTime)
            oCaixa.DMOv = Emissao.Date
            oCaixa.DVenc = DVenc.Date
            oCaixa.CCOnta = CConta
        Catch ex As Exception
            RegistrarErro("AddCaixa", ex)
            Throw
        End Try
        Sinc.tonomeiodeumaconversacombubble = False
        Return oCaixa
    End Function

    Public Function AdicionarMovimentoCaixa(_mCX_CAIXA As CX_CAIXA, Doc As String) As Boolean
        Return Lancar("Caixa", Doc, Function() New AdicionarCX_CAIXABo With {._CX_CAIXA = _mCX_CAIXA}.AdicionarCX_CAIXA())
    End Function

    Public Function AdicionarMovimentoCofre(_mCX_COFRE As CX_COFRE, Doc As String) As Boolean
        Return Lancar("Cofre", Doc, Function() New AdicionarCX_COFREBo With {._CX_COFRE = _mCX_COFRE}.AdicionarCX_COFRE())
    End Function

    ''' <summary>
    ''' Posts one movement as AdicionarMovimentoBoleto does: the user's log tells of a success, the
    ''' error log of a failure, which returns False.
    ''' </summary>
    Private Function Lancar(onde As String, Doc As String, lancamento As Func(Of Boolean)) As Boolean
        tonomeiodeumaconversacombubble = True
        Dim feito As Boolean = False
        Try
            feito = lancamento()
            If feito Then
                Dim eHr As String = usuario.CUsuario & "-" & usuario.NUsuario & "-" & Extencoes_Solar.Solar.Extencao.ExtencaoSolar.PreparaStringNFe(FormatDateTime(Date.Now, Microsoft.VisualBasic.DateFormat.ShortDate).ToString, True, True)
                msgLog = "Incluiu Movimento de " & onde & " pela baixa feita no APP, Documento : " & Doc & "|" & Environment.UserName & "|" & FormatDateTime(Date.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)
                Call New Key.LOG.KeyLog().Log("C:\JOIN\LOG\", msgLog, eHr)
            End If
        Catch ex As Exception
            RegistrarErro("AdicionarMovimento" & onde, ex)
        End Try
        tonomeiodeumaconversacombubble = False
        Return feito
    End Function

    Private Sub RegistrarErro(metodo As String, ex As Exception)
        Wait.BLL.Wait.Close()
        msgLog = "Erro no processo " & vbNewLine & ex.Message & vbNewLine & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Date.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)
        Call New Key.LOG.KeyLog().Log("C:\JOIN\LOG\", msgLog, "Erros " & metodo & " SINC")
    End Sub

End Class
