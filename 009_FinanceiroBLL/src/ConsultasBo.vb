' Business-layer wrappers that each run one financial query, counter lookup or check through a
' data-access object and return its table, data set, number or flag. Every method builds a fresh
' DAO into an instance field, passes the caller's arguments through unchanged, and checks for an
' empty result where the method does so. It converts any failure into this layer's own exception
' type, carrying only the original message. Finally clears the DAO field after every call. Some
' classes also copy values the DAO exposes after the call onto public fields that callers read
' afterwards.
Imports Financeiro.DAL

Public Class ObterRelacaoCX_ChequeBo
    ''' <summary>
    ''' Holds the DAO only while a call runs. Finally resets it to Nothing, so no DAO is reused
    ''' across calls.
    ''' </summary>
    Private _ObterRelacaoCX_Cheque As DAL.ObterRelacaoCX_ChequeDao
    ''' <summary>
    ''' The empty table created here is replaced by the DAO's result on each call. It never reaches
    ''' the caller as-is.
    ''' </summary>
    Dim dadosResultado As New DataTable

    ''' <summary>
    ''' Passes all seventeen filters to the DAO in the same order. Unset filters arrive as their
    ''' defaults ("", 0, Nothing, "DVenc"). Because ID is an Integer, its Nothing default reaches
    ''' the DAO as 0.
    ''' </summary>
    Public Function ObterRelacaoCX_Cheque(Optional venda As String = "", Optional CCor As String = "",
                                         Optional Doc As String = "", Optional dtInicio As Date? = Nothing, Optional dtFim As Date? = Nothing, Optional porOnde As String = "DVenc",
                                            Optional CEmit As Integer = 0, Optional NEmit As String = "", Optional Banco As String = "", Optional Valor As Double = 0,
                                            Optional CPort As Integer = 0, Optional NPOrt As String = "", Optional CDest As Integer = 0, Optional NDest As String = "",
                                            Optional OBS As String = "", Optional ID As Integer = Nothing, Optional DEnv As Date? = Nothing) As DataTable

        Try
            _ObterRelacaoCX_Cheque = New DAL.ObterRelacaoCX_ChequeDao()
            dadosResultado = _ObterRelacaoCX_Cheque.ObterRelacaoCX_Cheque(venda, CCor, Doc, dtInicio, dtFim, porOnde, CEmit, NEmit, Banco, Valor, CPort, NPOrt, CDest, NDest, OBS, ID, DEnv)

            ' A Nothing result counts as failure. An empty but non-null table is returned
            ' normally.
            If (dadosResultado Is Nothing) Then
                ' This exception is raised inside the Try, so the Catch below also catches it. The
                ' caller therefore receives ObterClientesVencidosExceptions carrying this
                ' exception's message, not this type.
                Throw New ObterRelacaoCX_BancoExceptions()
            End If
            Return dadosResultado
        Catch ce As System.Exception
            ' Any DAO failure becomes this type with only the message kept. The original exception
            ' type and stack are not passed on.
            Throw New ObterClientesVencidosExceptions(ce.Message)
        Finally
            ' Runs on both success and failure, so the DAO reference is released even when the
            ' Catch rethrows.
            _ObterRelacaoCX_Cheque = Nothing
        End Try

    End Function

End Class
Public Class ObterRelacaoCX_CofreBo
    Private _ObterRelacaoCX_Caixa_CF As DAL.ObterRelacaoCX_CofreDao
    Dim dadosResultado As New DataTable

    ''' <summary>
    ''' Forwards eighteen filters, in order, to the cash-box DAO. Nullable fechado and the dates
    ''' stay Nothing when omitted, and bytTipoCofre defaults to 0, leaving the DAO to decide how
    ''' unset values filter.
    ''' </summary>
    Public Function ObterRelacaoCX_Caixa_Cofre(Optional Origem1 As String = "",
                                               Optional Origem2 As String = "",
                                               Optional dtInicio As Date? = Nothing,
                                               Optional dtFim As Date? = Nothing,
                                               Optional CClifor As Integer = 0,
                                               Optional NClifor As String = "",
                                               Optional fechado As Boolean? = Nothing,
                                               Optional Valor As Double = 0,
                                               Optional OBS As String = "",
                                               Optional ID As Integer = 0,
                                               Optional DC As String = "",
                                               Optional JoinComCaixa As Boolean = False,
                                               Optional CCx As Integer = 0,
                                               Optional CUsuario As Integer = 0,
                                               Optional Status As String = "",
                                               Optional IDCX As Integer = 0,
                                               Optional ordemMenorParaoMaior As Boolean = False,
                                               Optional bytTipoCofre As Byte = 0) As DataTable

        Try
            _ObterRelacaoCX_Caixa_CF = New DAL.ObterRelacaoCX_CofreDao()
            dadosResultado = _ObterRelacaoCX_Caixa_CF.ObterRelacaoCX_Caixa_Cofre(Origem1, Origem2, dtInicio, dtFim, CClifor,
                                                                                     NClifor, fechado, Valor, OBS, ID, DC, JoinComCaixa, CCx, CUsuario, Status, IDCX, ordemMenorParaoMaior,
                                                                                     bytTipoCofre)

            ' As in the cheque query, this throw is caught by the Catch below and reaches the
            ' caller as ObterClientesVencidosExceptions.
            If (dadosResultado Is Nothing) Then
                Throw New ObterRelacaoCX_BancoExceptions()
            End If
            Return dadosResultado
        Catch ce As System.Exception
            Throw New ObterClientesVencidosExceptions(ce.Message)
        Finally
            _ObterRelacaoCX_Caixa_CF = Nothing
        End Try

    End Function

End Class
Public Class ObterRelacaoOrdemDePagamentoBo
    Private _ObterRelacaoOrdemDePagamento As DAL.ObterRelacaoOrdemDePagamentoDao
    Dim relacao As New DataTable
    ''' <summary>
    ''' Forwards the date range and payment-order filters to the DAO. Omitted dates stay Nothing,
    ''' while numeroop and valor arrive as 0.
    ''' </summary>
    Public Function ObterRelacaoOrdemDePagamento(Optional ByVal dInicio As Date? = Nothing,
                                                 Optional ByVal dTFim As Date? = Nothing,
                                                 Optional ByVal clientebanco As String = "",
                                                 Optional ByVal numeroop As Integer = 0,
                                                 Optional ByVal valor As Double = 0,
                                                 Optional ByVal autorizou As String = "") As DataTable

        Try
            _ObterRelacaoOrdemDePagamento = New DAL.ObterRelacaoOrdemDePagamentoDao()
            relacao = _ObterRelacaoOrdemDePagamento.ObterRelacaoOrdemDePagamento(dInicio, dTFim, clientebanco, numeroop, valor, autorizou)
            ' A missing table is reported with the same exception type the Catch uses, so callers
            ' see ObterRelacaoContasAReceberExceptions either way.
            If (relacao Is Nothing) Then
                Throw New ObterRelacaoContasAReceberExceptions()
            End If
            Return relacao
        Catch ce As System.Exception
            Throw New ObterRelacaoContasAReceberExceptions(ce.Message)
        Finally
            _ObterRelacaoOrdemDePagamento = Nothing
        End Try


    End Function
End Class

Public Class ObterRelacaoRecibosBo
    Private _ObterRelacaoRecibos As DAL.ObterRelacaoRecibosDao
    Dim relacaoDocumentos As New DataTable

    ''' <summary>
    ''' Forwards the receipt filters unchanged. dtFinal and dtInicio keep Nothing when omitted, so
    ''' the DAO receives the nullable values as given.
    ''' </summary>
    Public Function ObterRelacaoRecibos(Optional Tipo As String = "",
                                       Optional Doc As String = "",
                                       Optional NClifor As String = "",
                                       Optional dtInicio As Date? = Nothing,
                                       Optional dtFinal As Date? = Nothing,
                                       Optional valor As Double = 0) As DataTable

        Try
            _ObterRelacaoRecibos = New DAL.ObterRelacaoRecibosDao()
            relacaoDocumentos = _ObterRelacaoRecibos.ObterRelacaoRecibos(Tipo, Doc, NClifor, dtInicio, dtFinal, valor)

            If (relacaoDocumentos Is Nothing) Then
                Throw New ObterRelacaoRecibosExceptions()
            End If
            Return relacaoDocumentos
        Catch ce As System.Exception
            Throw New ObterRelacaoRecibosExceptions(ce.Message)
        Finally
            _ObterRelacaoRecibos = Nothing
        End Try

    End Function

End Class
Public Class ObterSaldoDisponivelGeralBo
    Private _ObterSaldoDisponivelGeral As DAL.ObterSaldoDisponivelGeralDao
    Dim dtValor As New DataSet

    ''' <summary>
    ''' AteAData is turned into text with CStr, so the DAO receives it formatted by the current
    ''' culture. For a date at midnight, only the date part appears. cbco defaults to 0 when
    ''' omitted.
    ''' </summary>
    Public Function ObterSaldoDisponivelGeral(ByVal AteAData As Date, Optional ByVal cbco As Integer = 0) As DataSet
        Try
            _ObterSaldoDisponivelGeral = New DAL.ObterSaldoDisponivelGeralDao()
            dtValor = _ObterSaldoDisponivelGeral.ObterSaldoDisponivelGeral(CStr(AteAData), cbco)
            ' Only a Nothing data set is rejected. A data set with no tables or rows passes
            ' through.
            If (dtValor Is Nothing) Then
                Throw New ObterSaldoDisponivelGeralExceptions()
            End If
            Return dtValor
        Catch ce As System.Exception
            Throw New ObterSaldoDisponivelGeralExceptions(ce.Message)
        Finally
            _ObterSaldoDisponivelGeral = Nothing
        End Try

    End Function
    ''' <summary>
    ''' Runs the same synchronous DAO call on a thread-pool task and awaits it. The Try, Catch and
    ''' Finally still cover failures raised during the await. Because the DAO lives in a shared
    ''' field, one instance should serve one call at a time.
    ''' </summary>
    Public Async Function ObterSaldoDisponivelGeralAsync(ByVal AteAData As Date, Optional ByVal cbco As Integer = 0) As Task(Of DataSet)
        Try
            _ObterSaldoDisponivelGeral = New DAL.ObterSaldoDisponivelGeralDao()
            ' The lambda reads the _ObterSaldoDisponivelGeral field when the task runs. This is
            ' why the field is set before Task.Run and cleared only in Finally, after the await
            ' has finished.
            dtValor = Await Task.Run(Function() _ObterSaldoDisponivelGeral.ObterSaldoDisponivelGeral(CStr(AteAData), cbco))
            If (dtValor Is Nothing) Then
                Throw New ObterSaldoDisponivelGeralExceptions()
            End If
            Return dtValor
        Catch ce As System.Exception
            Throw New ObterSaldoDisponivelGeralExceptions(ce.Message)
        Finally
            _ObterSaldoDisponivelGeral = Nothing
        End Try

    End Function
End Class
Public Class ObterUltimaRemessaBcoBo

    Private _ObterUltimaRemessaBco As DAL.ObterUltimaRemessaBcoDao
    ''' <summary>
    ''' Starts at 1 but is overwritten by every successful DAO call. The initial value is never
    ''' returned.
    ''' </summary>
    Dim ultimo As Integer = 1

    ''' <summary>
    ''' Returns the DAO's last remittance number for bank cbco.
    ''' </summary>
    Public Function ObterUltimaRemessaBco(cbco As Integer) As Integer

        Try
            _ObterUltimaRemessaBco = New DAL.ObterUltimaRemessaBcoDao()
            ultimo = _ObterUltimaRemessaBco.ObterUltimaRemessaBco(cbco)
            ' Zero and negative counts count as failure. For example, a DAO result of 0 throws
            ' here, and the Catch then rewraps the exception with the same type and its message.
            If ultimo <= 0 Then
                Throw New ObterUltimaRemessaBcoExceptions()
            End If

            Return ultimo
        Catch ce As System.Exception
            Throw New ObterUltimaRemessaBcoExceptions(ce.Message)
        Finally
            _ObterUltimaRemessaBco = Nothing
        End Try
    End Function

End Class
Public Class ObterUltimoCX_CARTAoBo
    Private _ultimo As DAL.ObterUltimoCX_CARTAoDao
    Dim ultimo As Integer = 1
    ''' <summary>
    ''' Returns the DAO's latest card cash-entry number. Any value of 0 or below is treated as an
    ''' error.
    ''' </summary>
    Public Function ObterUltimoCX_CArtao() As Integer

        Try
            _ultimo = New DAL.ObterUltimoCX_CARTAoDao()
            ultimo = _ultimo.ObterUltimoCX_CArtao()
            If ultimo <= 0 Then
                ' This throw and the one in the Catch share a type, so the caller sees
                ' ObterUltimoIDContasAReceberExceptions whether the count was non-positive or the
                ' DAO failed.
                Throw New ObterUltimoIDContasAReceberExceptions()
            End If

            Return ultimo
        Catch ce As System.Exception
            Throw New ObterUltimoIDContasAReceberExceptions(ce.Message)
        Finally
            _ultimo = Nothing
        End Try
    End Function
End Class
Public Class ObterUltimoIDContasAReceberBo
    Private _ObterUltimoIDContasAReceber As DAL.ObterUltimoIDContasAReceberDao
    Dim ultimo As Integer = 1
    ''' <summary>
    ''' Returns the DAO's latest receivable ID. It must be positive to be returned.
    ''' </summary>
    Public Function ObterUltimoIDContasAReceber() As Integer

        Try
            _ObterUltimoIDContasAReceber = New DAL.ObterUltimoIDContasAReceberDao()
            ultimo = _ObterUltimoIDContasAReceber.ObterUltimoIDContasAReceber()
            If ultimo <= 0 Then
                Throw New ObterUltimoIDContasAReceberExceptions()
            End If

            Return ultimo
        Catch ce As System.Exception
            Throw New ObterUltimoIDContasAReceberExceptions(ce.Message)
        Finally
            _ObterUltimoIDContasAReceber = Nothing
        End Try
    End Function
End Class
Public Class ObterUltimoReciboBo
    ''' <summary>
    ''' The receipt counter comes from the receipt-insertion DAO rather than a dedicated lookup DAO.
    ''' </summary>
    Private _ultimo As DAL.Adicionar_ReciboDao
    Dim ultimo As Integer = 1
    ''' <summary>
    ''' Returns the highest receipt number reported by the DAO. A value of 0 or less raises
    ''' ObterUltimoIDContasAReceberExceptions.
    ''' </summary>
    Public Function ObterUltimoRecibo() As Integer

        Try
            _ultimo = New DAL.Adicionar_ReciboDao()
            ultimo = _ultimo.ObterUltimoRecibo()
            If ultimo <= 0 Then
                Throw New ObterUltimoIDContasAReceberExceptions()
            End If

            Return ultimo
        Catch ce As System.Exception
            Throw New ObterUltimoIDContasAReceberExceptions(ce.Message)
        Finally
            _ultimo = Nothing
        End Try
    End Function
End Class
Public Class ObterVencimentosPeriodoBo
    Private _Vencimentos As DAL.ObterVencimentosPeriodoDao
    Dim Vencimentos As New DataSet

    ''' <summary>
    ''' Takes no filters, so the period queried is whatever the DAO itself selects.
    ''' </summary>
    Public Function ObterVencimentoPeriodo() As DataSet
        Try
            _Vencimentos = New DAL.ObterVencimentosPeriodoDao()
            Vencimentos = _Vencimentos.ObterVencimentoPeriodo()

            If (Vencimentos Is Nothing) Then
                Throw New ObterVencimentosPeriodoExceptions()
            End If
            Return Vencimentos
        Catch ce As System.Exception
            Throw New ObterVencimentosPeriodoExceptions(ce.Message)
        Finally
            _Vencimentos = Nothing
        End Try

    End Function
End Class

Public Class UltimoCaixaFechadoUsuarioBo
    Private _caixas As DAL.UltimoCaixaFechadoUsuarioDao

    ''' <summary>
    ''' Returns the DAO's value for cash box CCx without validating it. A 0 result comes back as 0,
    ''' and only a DAO exception is converted.
    ''' </summary>
    Public Function UltimoCaixaFechadoUsuario(CCx As Integer) As Double
        ' The default 0 is never returned after a failure, because the Catch rethrows before the
        ' Return below runs.
        Dim print As Double = 0
        Try
            _caixas = New DAL.UltimoCaixaFechadoUsuarioDao()
            print = _caixas.UltimoCaixaFechadoUsuario(CCx)
        Catch ce As System.Exception
            Throw New ObterFinanceirodoDiaExceptions(ce.Message)
        Finally
            _caixas = Nothing
        End Try
        Return print
    End Function
End Class

Public Class VerificaCaixasAbertoUsuarioBo
    Private _caixas As DAL.VerificaCaixasAbertoUsuarioDao

    ''' <summary>
    ''' Passes CCx and the nullable deHoje flag straight to the DAO. Unlike the query classes above,
    ''' a Nothing table is not rejected and would be returned as Nothing.
    ''' </summary>
    Public Function VerificaCaixasAbertoUsuarioBo(CCx As Integer, Optional deHoje As Boolean? = Nothing) As DataTable
        Dim print As New DataTable
        Try
            _caixas = New DAL.VerificaCaixasAbertoUsuarioDao()
            print = _caixas.VerificaCaixasAbertoUsuarioBo(CCx, deHoje)
        Catch ce As System.Exception
            Throw New ObterFinanceirodoDiaExceptions(ce.Message)
        Finally
            _caixas = Nothing
        End Try
        Return print
    End Function
End Class
Public Class VerificarSeCaixadoUsuarioEstaFechadoBo

    Private _VerificarSeCaixadoUsuarioEstaFechado As DAL.VerificarSeCaixadoUsuarioEstaFechadoDao
    ''' <summary>
    ''' Keeps the last flag returned by the DAO. It is overwritten on each successful call.
    ''' </summary>
    Private jaTem As Boolean = False
    ''' <summary>
    ''' Callers read this after the check returns. If the DAO throws, it keeps the value from the
    ''' previous call, because it is assigned only after the check succeeds.
    ''' </summary>
    Public Origem1 As String = ""

    ''' <summary>
    ''' CCx defaults to Nothing, which for an Integer means 0. The operador and opcao values are
    ''' passed through unchanged, so the DAO decides how they shape the check.
    ''' </summary>
    Public Function VerificarSeCaixadoUsuarioEstaFechado(Optional ByVal CCx As Integer = Nothing,
                                                ByVal Optional dtCaixa As String = "",
                                                Optional ByVal cUsuario As Integer = 0,
                                                Optional ByVal DOC As String = "",
                                                Optional operador As String = "=",
                                           Optional opcao As Byte = 0) As Boolean

        Try
            _VerificarSeCaixadoUsuarioEstaFechado = New VerificarSeCaixadoUsuarioEstaFechadoDao()
            jaTem = _VerificarSeCaixadoUsuarioEstaFechado.VerificarSeCaixadoUsuarioEstaFechado(CCx, dtCaixa, cUsuario, DOC, operador, opcao)
            ' Must follow the check, because the DAO sets Origem1 during that call and this copy
            ' preserves it before Finally drops the DAO.
            Origem1 = _VerificarSeCaixadoUsuarioEstaFechado.Origem1
            Return jaTem
        Catch ex As Exception
            Throw New ObterFinanceirodoDiaExceptions(ex.Message)
        Finally
            _VerificarSeCaixadoUsuarioEstaFechado = Nothing
        End Try

    End Function
End Class
Public Class VerificarSeCaixadoUsuarioEstaAbertoBo

    Private _VerificarSeCaixadoUsuarioEstaAberto As DAL.VerificarSeCaixadoUsuarioEstaAbertoDao
    Private jaTem As Boolean = False
    ''' <summary>
    ''' Filled from the DAO after each successful check, for callers that need the opening amount.
    ''' It is left unchanged when the DAO throws.
    ''' </summary>
    Public valorAberturaCaixaUsuario As Double = 0
    Public Origem1 As String = ""

    Public Function VerificarSeCaixadoUsuarioEstaAberto(CCx As Integer, Optional ByVal dtCaixa As String = "",
                                                Optional ByVal cUsuario As Integer = 0) As Boolean

        Try
            _VerificarSeCaixadoUsuarioEstaAberto = New VerificarSeCaixadoUsuarioEstaAbertoDao()
            ' The check runs first so that the DAO's Origem1 and opening value are populated
            ' before they are copied below.
            jaTem = _VerificarSeCaixadoUsuarioEstaAberto.VerificarSeCaixadoUsuarioEstaAberto(CCx, dtCaixa, cUsuario)
            Origem1 = _VerificarSeCaixadoUsuarioEstaAberto.Origem1
            valorAberturaCaixaUsuario = _VerificarSeCaixadoUsuarioEstaAberto.valorAberturaCaixaUsuario
            Return jaTem
        Catch ex As Exception
            Throw New ObterFinanceirodoDiaExceptions(ex.Message)
        Finally
            _VerificarSeCaixadoUsuarioEstaAberto = Nothing
        End Try

    End Function
End Class
Public Class VerificarSeoNumeroOrigemEstaUsadoBo
    Private _NumeroUsado As DAL.VerificarSeoNumeroOrigemEstaUsadoDao
    ''' <summary>
    ''' Shared by both number-generation overloads and the async variant. It holds the last
    ''' generated number until the next call replaces it.
    ''' </summary>
    Private sNUMERONOVO As String = ""

    ''' <summary>
    ''' Returns the DAO's answer on whether strNumero is already used in strTabela. It defaults to
    ''' False only until the DAO answers, because failures are rethrown.
    ''' </summary>
    Public Function VerificarSeoNumeroOrigemEstaUsado(strNumero As String, strTabela As String) As Boolean
        Dim retorno As Boolean = False
        Try
            _NumeroUsado = New VerificarSeoNumeroOrigemEstaUsadoDao()
            retorno = _NumeroUsado.VerificarSeoNumeroOrigemEstaUsado(strNumero, strTabela)
        Catch ce As System.Exception
            Throw New ObterFinanceirodoDiaExceptions(ce.Message)
        Finally
            _NumeroUsado = Nothing
        End Try
        Return retorno
    End Function

    ''' <summary>
    ''' With a single argument, VB overload resolution prefers this overload over the one below,
    ''' since it omits no optional parameter. Both end up calling the DAO with an empty permuta.
    ''' </summary>
    Public Function ObterNumeroRandonico(strTabela As String) As String
        Try
            _NumeroUsado = New VerificarSeoNumeroOrigemEstaUsadoDao()
            sNUMERONOVO = _NumeroUsado.ObterNumeroRandonico(strTabela, "")
        Catch ce As System.Exception
            Throw New ObterFinanceirodoDiaExceptions(ce.Message)
        Finally
            _NumeroUsado = Nothing
        End Try
        Return sNUMERONOVO
    End Function
    ''' <summary>
    ''' Handles calls that supply permuta. Its result is stored in sNUMERONOVO before being
    ''' returned, like the single-argument overload.
    ''' </summary>
    Public Function ObterNumeroRandonico(strTabela As String, Optional ByVal permuta As String = "") As String
        Try
            _NumeroUsado = New VerificarSeoNumeroOrigemEstaUsadoDao()
            sNUMERONOVO = _NumeroUsado.ObterNumeroRandonico(strTabela, permuta)
        Catch ce As System.Exception
            Throw New ObterFinanceirodoDiaExceptions(ce.Message)
        Finally
            _NumeroUsado = Nothing
        End Try
        Return sNUMERONOVO
    End Function

    Public Async Function ObterNumeroRandonicoAsync(strTabela As String, Optional ByVal permuta As String = "") As Task(Of String)
        Try
            _NumeroUsado = New VerificarSeoNumeroOrigemEstaUsadoDao()
            ' Starts the DAO's asynchronous number generator from a thread-pool task and awaits
            ' the outcome. Exceptions raised there surface in the Catch below.
            sNUMERONOVO = Await Task.Run(Function() _NumeroUsado.ObterNumeroRandonicoAsync(strTabela, permuta))
        Catch ce As System.Exception
            Throw New ObterFinanceirodoDiaExceptions(ce.Message)
        Finally
            _NumeroUsado = Nothing
        End Try
        Return sNUMERONOVO
    End Function

End Class

Public Class VerificaseSequenciaExisteRemessaBo

    Private _VerificaseSequenciaExisteRemessaBo As DAL.VerificaseSequenciaExisteRemessaDao
    Private jaTem As Boolean = False

    ''' <summary>
    ''' Both parameters default to Nothing, which becomes 0 for Integer. Omitting them passes
    ''' sequence 0 and bank 0 to the DAO.
    ''' </summary>
    Public Function VerificaseSequenciaExisteRemessa(Optional SeqRemessa As Integer = Nothing, Optional CBco As Integer = Nothing) As Boolean
        Try
            _VerificaseSequenciaExisteRemessaBo = New DAL.VerificaseSequenciaExisteRemessaDao()
            jaTem = _VerificaseSequenciaExisteRemessaBo.VerificaseSequenciaExisteRemessa(SeqRemessa, CBco)
            Return jaTem
        Catch ex As Exception
            Throw New ObterFinanceirodoDiaExceptions(ex.Message)
        Finally
            _VerificaseSequenciaExisteRemessaBo = Nothing
        End Try

    End Function
End Class
Public Class ExcluirAPagarBo
    ''' <summary>
    ''' Callers must set this entity before calling ExcluirAPagar. Finally clears it, so it has to
    ''' be assigned again before every deletion.
    ''' </summary>
    Public _APagar As Key.Entidades.Apagar
    Private _ExcluirAPagar As DAL.ExcluirAPagarDao
    Public Function ExcluirAPagar() As Boolean
        Try
            _ExcluirAPagar = New DAL.ExcluirAPagarDao()
            ' Passes the entity to the DAO, which reads it during its own deletion call instead of
            ' receiving it as an argument.
            _ExcluirAPagar._APagar = _APagar
            Dim retorno As Boolean = _ExcluirAPagar.ExcluirAPagar()
            Return retorno
        Catch ce As System.Exception
            Throw New ExcluirApagarExceptions(ce.Message)
        Finally
            ' Cleared on both success and failure, so a failed deletion cannot be retried without
            ' reassigning _APagar.
            _APagar = Nothing
            _ExcluirAPagar = Nothing
        End Try
    End Function

End Class
