' Checks one company's record in a remote customer table and, when the logged company's CGC is
' 17065710000100, also walks the local receivables to set each customer's remote status. For that
' CGC it first inserts or updates its own remote record. For any other company it only compares
' that company's stored app version and sincronizando flag with the reference values, rewrites its
' record if they differ, and returns. The receivables pass reads each customer's remote record,
' totals the overdue balances, and may generate a PIX charge, block the customer, and send e-mail
' notices. Lookups fill the shared Sinc.dtDadosClienteMysql tables, and tonomeiodeumprocesso stays
' True while the work runs.
Imports Extencoes_Solar.Solar.Extencao.ExtencaoSolar
Imports RestSharp
Imports GENERIC.BLL
Imports Financeiro.BLL
Imports Key.Entidades
Imports Newtonsoft.Json
Imports System.Net.Mail
Imports System.Security.Cryptography.X509Certificates
Imports Wait.BLL

Partial Public Class Sinc

    ''' <summary>
    ''' Returns True when the work completes and False on early exits. sincronizando is written to
    ''' the remote sincronizando/ativa fields, usuariosIni overrides the stored usuario_pode_sinc
    ''' when it is not empty, and forcaratt_sinc is passed through to the update calls.
    ''' </summary>
    Public Async Function Atualiza_Cliente_PeloContasAReceberdoJOIN_Async(Optional enviaremailsobreparcelas As Boolean = True, Optional ByVal usuariosIni As String = "", Optional ByVal sincronizando As Boolean = False, Optional ByVal forcaratt_sinc As Boolean = True) As Task(Of Boolean)
        ' DoEvents calls here and throughout let the WinForms message loop run between the long
        ' awaits and loop iterations.
        Application.DoEvents()

        ' A logged company with no CGC cannot be looked up remotely, so the method stops before
        ' setting the busy flag. When DadosEmpresaLogada is Nothing, the method continues.
        If Me.DadosEmpresaLogada IsNot Nothing Then
            If Me.DadosEmpresaLogada.CGC Is Nothing Then
                tonomeiodeumprocesso = False
                Return False
            End If
        End If

        Application.DoEvents()
        ' Marks a process as running. Each Return below clears this flag first.
        tonomeiodeumprocesso = True

        Dim tentativa As Integer = 0
' Retry point. The catch blocks jump back here, up to 3 attempts in total, only when the error
' text is the Portuguese null-reference message.
TENTARDNV:
        tentativa = tentativa + 1

        ' Recreated on every attempt, so a retry starts from empty local state.
        Dim Ds As DataSet = New DataSet

        Dim iraenviaremails As Boolean = True
        ' E-mails and the version-check branch below are disabled only for CGC 17065710000100.
        If Me.DadosEmpresaLogada.CGC = "17065710000100" Then iraenviaremails = False
        Dim _vtt As String = ""

        Dim atualizarsomentecampos As Boolean = True
        ' The Windows account name is sent to the remote record in the slot filled from
        ' an_versao_pc further down.
        Dim userrede = System.Security.Principal.WindowsIdentity.GetCurrent().Name

        Dim vs As String = ""
        If Me.DadosEmpresaLogada.CGC = "17065710000100" Then
            Dim Ver = My.Application.Info.Version
            vs = "Versão " & Ver.Major & "." & Ver.Minor & " (Compilação " & Ver.Build & "." & Ver.Revision & ")      "
            vs = vs.Left(30)
            Ver = Nothing
        End If

        Try

            Try
                'sempre que ele for atualizar, na empresa principal, ele tbm atualiza o proprio cadastro, assim ele vai ver se está sincronizando em dia.
                If Me.DadosEmpresaLogada.CGC = "17065710000100" Then
CONSULTARJOIN:
                    ' The shared JOIN table is recreated before the lookup, and the row count
                    ' below is read from it after the await.
                    Sinc.dtDadosClienteMysql_JOIN = New DataTable
                    Application.DoEvents()
                    Await Me.ObterDadosMysql_Verifico_se_Empresa_EstaCadastrada_JOIN_Async("17065710000100")
                    Application.DoEvents()

                    If Sinc.dtDadosClienteMysql_JOIN.Rows.Count = 0 Then
                        ' When no record exists for this CGC, one is inserted, and the lookup is
                        ' run again so that the update branch runs against the new row.
                        Await Me.IncluirDadosMysql_EMPRESA_cliente_Async("", "17065710000100", "NORTEVALE SOFTWARE", "NORTEVALE SOFTWARE - FULANO DE TAL", 0, sincronizando, "", True, FormatDateTime(Date.Now, Microsoft.VisualBasic.DateFormat.GeneralDate), userrede, True, True, True, True, False, usuariosIni, Me._status_, Me._situacao_, vs, FormatDateTime(Now, Microsoft.VisualBasic.DateFormat.GeneralDate), "Loop", "65912345678", "contato@nortevale.example")
                        GoTo CONSULTARJOIN
                    Else
                        Application.DoEvents()
                        ' The record already exists, so it is refreshed with the current time, the
                        ' Windows user and the version label.
                        Await Me.AtualizaDadosMysql_Empresa_cliente_Async("", "17065710000100", "NORTEVALE SOFTWARE", "NORTEVALE SOFTWARE - FULANO DE TAL", 0, True, "", True, FormatDateTime(Date.Now, Microsoft.VisualBasic.DateFormat.GeneralDate), userrede, True, True, True, True, False, usuariosIni, "", Me._situacao_, Me._status_, vs, forcaratt_sinc, 0, False)
                    End If

                End If

            Catch exxxxx As Exception
                ' Errors from the self-registration are rethrown, so they reach the outer catch
                ' and propagate instead of producing a False result.
                Throw New Exception("Erro não esperado: " & exxxxx.Message & vbCrLf & exxxxx.StackTrace.ToString)

            End Try

            Dim _vttt As String = ""
            'ANTES DE CARREGAR OS DADOS DE LICENCA, VERIFICO SE __ESTHA NO MYSQLDO CLIENTE__ E VEIFICA A VERSAO QUE ELE USA E COMPARA COM A DO APP, SE NAO FOR IGUAL ATUALIZA OS DOIS.
            Try

                ' For every CGC other than 17065710000100, this block runs and then returns True,
                ' so the receivables pass below never runs for them.
                If iraenviaremails = True Then

                    Try
                        Application.DoEvents()
                        ' Reads the reference record again, and vs becomes its stored
                        ' versao_app_cliente. Lookup failures here are ignored, and vs keeps its
                        ' previous value.
                        Await Me.ObterDadosMysql_Verifico_se_Empresa_EstaCadastrada_JOIN_Async("17065710000100")
                        Application.DoEvents()
                        If Sinc.dtDadosClienteMysql_JOIN.Rows.Count > 0 Then
                            vs = Sinc.dtDadosClienteMysql_JOIN.Rows(0).Item("versao_app_cliente").ToString
                        End If
                    Catch ex As Exception
                    End Try

                    _vttt = ""
                    Sinc.dtDadosClienteMysql = New DataTable
                    ' Loads the logged company's own remote record into the shared
                    ' Sinc.dtDadosClienteMysql.
                    Await Me.ObterDadosMysql_Verifico_se_Empresa_EstaCadastrada_Async(Me.DadosEmpresaLogada.CGC)
                    If Sinc.dtDadosClienteMysql.Rows.Count > 0 Then
                        _vtt = Sinc.dtDadosClienteMysql.Rows(0).Item("versao_app_cliente").ToString

                        ' The stored flag is converted implicitly to Boolean, and a value that
                        ' cannot be converted ends up in the catch below.
                        Dim _sinc__atualizando As Boolean = Sinc.dtDadosClienteMysql.Rows(0).Item("sincronizando")
                        If Sinc.dtDadosClienteMysql.Rows(0).Item("cnpj_cpf_cliente").ToString = "18998196000110" Then
                            _sinc__atualizando = _sinc__atualizando
                        End If

                        ' The record is rewritten when the stored version differs from the
                        ' reference one or when the stored sincronizando flag differs from the
                        ' argument.
                        If _vtt <> vs OrElse _sinc__atualizando <> sincronizando Then
                            Dim Ver = My.Application.Info.Version
                            ' The stored version is replaced with the running application's
                            ' version, built with the same 30-character rule as above.
                            _vtt = "Versão " & Ver.Major & "." & Ver.Minor & " (Compilação " & Ver.Build & "." & Ver.Revision & ")      "
                            _vtt = _vtt.Left(30)
                            Ver = Nothing

                            Application.DoEvents()
                            _vttt = Sinc.dtDadosClienteMysql.Rows(0).Item("cnpj_cpf_cliente").ToString.Trim
                            ' Writes back every stored field unchanged, except for the sync flag,
                            ' access time, Windows user, version and, when given, usuariosIni.
                            Await AtualizaDadosMysql_Empresa_cliente_Async(Sinc.dtDadosClienteMysql.Rows(0).Item("oIDdaEmpresaBubble").ToString.Trim, Sinc.dtDadosClienteMysql.Rows(0).Item("cnpj_cpf_cliente").ToString.Trim, Sinc.dtDadosClienteMysql.Rows(0).Item("nome").ToString.Trim, Sinc.dtDadosClienteMysql.Rows(0).Item("apelido").ToString.Trim, FormatNumber(Sinc.dtDadosClienteMysql.Rows(0).Item("valor_mensal").ToString.Trim, 2), sincronizando, Sinc.dtDadosClienteMysql.Rows(0).Item("chave_pix").ToString.Trim, Sinc.dtDadosClienteMysql.Rows(0).Item("ativa").ToString.Trim, FormatDateTime(Date.Now, Microsoft.VisualBasic.DateFormat.GeneralDate), userrede, Sinc.dtDadosClienteMysql.Rows(0).Item("usaapp").ToString.Trim, Sinc.dtDadosClienteMysql.Rows(0).Item("sinc_financeiro").ToString.Trim, Sinc.dtDadosClienteMysql.Rows(0).Item("sinc_cadastros").ToString.Trim, Sinc.dtDadosClienteMysql.Rows(0).Item("sinc_vendas").ToString.Trim, Sinc.dtDadosClienteMysql.Rows(0).Item("trial").ToString.Trim, IIf(usuariosIni <> "", usuariosIni, Sinc.dtDadosClienteMysql.Rows(0).Item("usuario_pode_sinc").ToString.Trim), Sinc.dtDadosClienteMysql.Rows(0).Item("qrcode_pix").ToString.Trim, Sinc.dtDadosClienteMysql.Rows(0).Item("situacao").ToString.Trim, Sinc.dtDadosClienteMysql.Rows(0).Item("status").ToString.Trim, _vtt, forcaratt_sinc, 0, False)
                            Application.DoEvents()
                        End If
                    End If

                    tonomeiodeumprocesso = False
                    Return True
                End If

            Catch ex As Exception

                ' The shared JOIN table is Nothing when no lookup ever created it. The method then
                ' gives up without retrying, as the original comment explains for connectivity
                ' failures.
                If Sinc.dtDadosClienteMysql_JOIN Is Nothing Then
                    'se eu nao tenha acesso a internet, não posso tentar fazer sinc, pois perco dados
                    'mostrar o erro ao verificar empresa pode conferir
                    tonomeiodeumprocesso = False
                    Return False 'sai fora de tudo e nao sincroniza nada
                End If

                ' Only a null-reference error on the first or second attempt goes back to
                ' TENTARDNV. Any other error, or a third failure, returns False.
                If tentativa < 3 Then
                    If ex.Message.Contains("Referência de objeto não definida para uma instância de um objeto.") Then
                        GoTo TENTARDNV
                    Else
                        tonomeiodeumprocesso = False
                        Return False 'sai fora de tudo e nao sincroniza nada
                    End If
                End If
                tonomeiodeumprocesso = False
                Return False 'sai fora de tudo e nao sincroniza nada
            End Try

            '##################################################################################################################################################################################################################
            'aqui é a verificação de pontualidade de pagamento, quais clientes regularizaram e quais não
            '##################################################################################################################################################################################################################
            Dim obtendotodascontattchadasdollar As Boolean = False
            ' Counts processed rows. It has no effect on the control flow.
            Dim _jarodou As Integer = 0

            Try
                Me._ConsultaGenericaBo = New ConsultaGenericaBo
                Application.DoEvents()
                ' Loads every receivable joined to its customer. oCPFCJPJ is the CGC when it is
                ' not empty and the CPF otherwise, and the results are sorted by it so that a
                ' customer's installments arrive together.
                Dim dth As DataTable = Await Me._ConsultaGenericaBo.ConsultaGenericaAsync("SELECT ARECEBER.*, CLIFOR.* , iif(CLIFOR.CGC <> '',CLIFOR.CGC, CLIFOR.CPF) as oCPFCJPJ, iif(CLIFOR.fone1 <> '',CLIFOR.fone1, CLIFOR.fone1) as telefone,iif(CLIFOR.email <> '',CLIFOR.email, CLIFOR.email) as email FROM ARECEBER LEFT JOIN CLIFOR ON ARECEBER.CCliFor = CLIFOR.CCliFor order by iif(CLIFOR.CGC <> '',CLIFOR.CGC, CLIFOR.CPF)")
                If dth.Rows.Count > 0 Then
                    atualizarsomentecampos = True
                    Dim associndocaixa = 0
                    ' Each customer is processed once, on its first row. Its later rows are
                    ' grouped again below through the DataView filter.
                    For Each rloop As DataRow In dth.Rows

                        obtendotodascontattchadasdollar = False
                        Application.DoEvents()

                        Try
                            If rloop.Item("oCPFCJPJ").ToString = "53724950000125" Then
                                obtendotodascontattchadasdollar = True
                                _jarodou = _jarodou
                            End If
                        Catch ex As Exception
                        End Try
                        Try
                            ' Customers without any document cannot be matched to a remote record,
                            ' so they are skipped entirely, including the e-mail step.
                            If rloop.Item("oCPFCJPJ").ToString = "" Then
                                Continue For
                            End If
                        Catch ex As Exception
                        End Try

                        _jarodou = _jarodou + 1
                        ' associndocaixa holds the code of the last customer that was processed. A
                        ' following row with the same code jumps to PROXIMACONTA, because that
                        ' customer's installments were already handled together.
                        If associndocaixa > 0 Then
                            If associndocaixa = CInt(rloop.Item("Clifor.CClifor")) Then
                                GoTo PROXIMACONTA
                            End If
                        End If

                        Application.DoEvents()
                        associndocaixa = rloop.Item("Clifor.CClifor")

                        Dim Contparcelasvencidas As Integer = 0
                        Dim payamensage As Boolean = False

                        Dim an_chave_pix As String = ""
                        Dim an_oIDdaEmpresaBubble As String = ""
                        Dim an_nome As String = ""
                        Dim an_cnpj_cpf_cliente As String = ""
                        Dim an_apelido As String = ""
                        Dim an_valor_mensal As Double = 0
                        ' Starts from the sincronizando argument and becomes True once a remote
                        ' record is found.
                        Dim an_ativa As Boolean = sincronizando
                        '########################################################
                        '#####SINCRONIZAR PARCELAS PARA ABAIXAR NO CLIENTES
                        '########################################################

                        Dim an_ativaP As Boolean = False
                        Dim an_ultimoacessodeopal As String = ""
                        Dim an_versao_pc As String = ""
                        Dim an_usaappP As Boolean = False
                        Dim an_sinc_financeiroP As Boolean = False
                        Dim an_sinc_cadastrosP As Boolean = False
                        Dim an_sinc_vendasP As Boolean = False
                        Dim an_trialP As Boolean = False
                        Dim an_usuario_pode_sincP As String = ""
                        Dim an_qrcode_pixP As String = ""
                        Dim an_telefoneP As String = ""
                        Dim an_emailP As String = ""
                        Dim an_contavencidasP As Integer = 0

                        ' These are default messages for a customer with nothing overdue. They are
                        ' set again after the remote values are read.
                        Me._status_ = "Ativa"
                        Me._situacao_ = "Sua empresa não possui parcelas em aberto com NORTEVALE."
' Re-entry point after a missing remote record has been inserted.
GERARNOVAMENTE:
                        Application.DoEvents()

                        Sinc.dtDadosClienteMysql = New DataTable
                        ' The remote record is looked up by the customer's CGC/CPF, and the result
                        ' lands in the shared Sinc.dtDadosClienteMysql.
                        Await Me.ObterDadosMysql_Verifico_se_Empresa_EstaCadastrada_Async(rloop.Item("oCPFCJPJ"))
                        Application.DoEvents()

                        If Sinc.dtDadosClienteMysql.Rows.Count = 0 Then
                            'se nao tiver cadastro então não pode
                            Application.DoEvents()

                            ' For any CGC other than 17065710000100, _vtt is set to the running
                            ' version before the insert. Otherwise _vtt keeps whatever value it
                            ' had.
                            If Me.DadosEmpresaLogada.CGC <> "17065710000100" Then
                                Dim Ver = My.Application.Info.Version
                                _vtt = "Versão " & Ver.Major & "." & Ver.Minor & " (Compilação " & Ver.Build & "." & Ver.Revision & ")      "
                                _vtt = _vtt.Left(30)
                                Ver = Nothing
                            End If

                            Application.DoEvents()

                            ' Creates the remote record with zero monthly value, every sync option
                            ' off, and the customer's name, trade name, phone and e-mail taken
                            ' from the local row. The code then jumps back to read the record.
                            Await Me.IncluirDadosMysql_EMPRESA_cliente_Async("", rloop.Item("oCPFCJPJ"), rloop.Item("cLIFOR.NCLifor").ToString.Trim, rloop.Item("fant").ToString.Trim, 0, sincronizando, "cobranca@nortevale.example", True, "", userrede, False, False, False, False, False, usuariosIni, Me._status_, Me._situacao_, _vtt, FormatDateTime(Now, Microsoft.VisualBasic.DateFormat.GeneralDate), "Loop", rloop.Item("telefone").ToString, rloop.Item("email").ToString)

                            Application.DoEvents()
                            GoTo GERARNOVAMENTE
                        Else
                            'achei o cara , atualizo os dados dele aqui pra considerar daqui pra frente

                            an_chave_pix = Sinc.dtDadosClienteMysql.Rows(0).Item("chave_pix").ToString.Trim
                            ' Copies the stored remote fields, so the updates below write them
                            ' back unchanged unless the overdue logic replaces them.
                            an_oIDdaEmpresaBubble = Sinc.dtDadosClienteMysql.Rows(0).Item("oIDdaEmpresaBubble").ToString.Trim
                            an_nome = Sinc.dtDadosClienteMysql.Rows(0).Item("nome").ToString.Trim
                            an_cnpj_cpf_cliente = Sinc.dtDadosClienteMysql.Rows(0).Item("cnpj_cpf_cliente").ToString.Trim
                            an_apelido = Sinc.dtDadosClienteMysql.Rows(0).Item("apelido").ToString.Trim
                            ' valor_mensal is formatted to 2 decimals, and the resulting text is
                            ' converted to Double.
                            an_valor_mensal = FormatNumber(Sinc.dtDadosClienteMysql.Rows(0).Item("valor_mensal").ToString.Trim, 2)
                            an_ativa = True
                            an_ativaP = Sinc.dtDadosClienteMysql.Rows(0).Item("ativa").ToString.Trim
                            ' The access time is set to now, and the Windows user goes in the
                            ' field named an_versao_pc.
                            an_ultimoacessodeopal = FormatDateTime(Date.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)
                            an_versao_pc = userrede
                            an_usaappP = Sinc.dtDadosClienteMysql.Rows(0).Item("usaapp").ToString.Trim
                            an_sinc_financeiroP = Sinc.dtDadosClienteMysql.Rows(0).Item("sinc_financeiro").ToString.Trim
                            an_sinc_cadastrosP = Sinc.dtDadosClienteMysql.Rows(0).Item("sinc_cadastros").ToString.Trim
                            an_sinc_vendasP = Sinc.dtDadosClienteMysql.Rows(0).Item("sinc_vendas").ToString.Trim
                            an_trialP = Sinc.dtDadosClienteMysql.Rows(0).Item("trial").ToString.Trim
                            an_usuario_pode_sincP = Sinc.dtDadosClienteMysql.Rows(0).Item("usuario_pode_sinc").ToString.Trim
                            an_qrcode_pixP = Sinc.dtDadosClienteMysql.Rows(0).Item("qrcode_pix").ToString.Trim
                            ' These stored status and message values are overwritten a few lines
                            ' below.
                            Me._situacao_ = Sinc.dtDadosClienteMysql.Rows(0).Item("situacao").ToString.Trim
                            Me._status_ = Sinc.dtDadosClienteMysql.Rows(0).Item("status").ToString.Trim
                            _vtt = Sinc.dtDadosClienteMysql.Rows(0).Item("versao_app_cliente").ToString.Trim

                            an_telefoneP = Sinc.dtDadosClienteMysql.Rows(0).Item("telefone").ToString.Trim
                            an_emailP = Sinc.dtDadosClienteMysql.Rows(0).Item("email").ToString.Trim

                            Try
                                ' A missing or non-numeric contavencidas column falls back to 0.
                                an_contavencidasP = Sinc.dtDadosClienteMysql.Rows(0).Item("contavencidas").ToString.Trim
                            Catch ex As Exception
                                an_contavencidasP = 0
                            End Try

                        End If

                        Application.DoEvents()

                        ' The customer is reset to the default status and message, so the update
                        ' below always writes this state first. The overdue checks then downgrade
                        ' it where needed.
                        Me._status_ = "Ativa"
                        Me._situacao_ = "Sua empresa não possui parcelas em aberto com NORTEVALE."

                        ' Clears the stored PIX payload, so a customer with nothing overdue ends
                        ' up with no QR code.
                        an_qrcode_pixP = ""
                        Dim dth2 As New DataView(dth)
                        Dim ddtt2 As New DataTable

                        ' The filter selects this customer's rows from the full receivables table,
                        ' for example "CLifor.CCLifor =42".
                        Dim m As Object = "CLifor.CCLifor =" & rloop.Item("cLIFOR.CClifor")
                        dth2.RowFilter = m
                        If dth2.Count > 0 Then
                            ddtt2 = dth2.ToTable
                            Dim dd2 As New DataView(ddtt2)
                            ' Sorting by due date puts the oldest installment first, and that
                            ' first row sets diasemaberto below.
                            dd2.Sort = ("DVenc")
                            ddtt2 = dd2.ToTable
                        End If

                        Application.DoEvents()

                        Dim acumuladordebucvencidas As String = ""
                        If Sinc.dtDadosClienteMysql.Rows.Count > 0 Then
                            Application.DoEvents()

                            ' Writes the reset state (status Ativa, empty QR code, zero overdue
                            ' count) before any overdue evaluation is done.
                            Await AtualizaDadosMysql_Empresa_cliente_Async(an_oIDdaEmpresaBubble, rloop.Item("oCPFCJPJ"), rloop.Item("cLIFOR.NClifor").ToString.Trim, rloop.Item("Fant").ToString.Trim, an_valor_mensal, an_ativa, an_chave_pix, True, an_ultimoacessodeopal, an_versao_pc, an_usaappP, an_sinc_financeiroP, an_sinc_cadastrosP, an_sinc_vendasP, an_trialP, an_usuario_pode_sincP, an_qrcode_pixP, Me._situacao_, Me._status_, _vtt, False, 0, True)
                            Application.DoEvents()
                        End If
                        Dim diasemaberto As String = ""
                        Dim myLista As New List(Of String)
                        myLista.Clear()
                        ' Shared running total of the overdue balance, restarted for each
                        ' customer.
                        Sinc.valordopix = 0
                        For Each rloop2 As DataRow In ddtt2.Rows
                            Application.DoEvents()

                            ' Due dates are reduced to the short date, so the time of day plays no
                            ' part in the comparison.
                            Dim linhajaconvertida = FormatDateTime(CDate(rloop2.Item("DVenc")), Microsoft.VisualBasic.DateFormat.ShortDate)
                            ' Only the first (earliest) installment sets diasemaberto, and it is
                            ' used later to count the days overdue.
                            If diasemaberto.Trim = "" Then
                                diasemaberto = linhajaconvertida 'pagara pela data de pagamento mais antiga
                            End If
                            'se entrar aquir eh pq esta vencida
                            Dim hoje As String = DateValue(FormatDateTime(Now, Microsoft.VisualBasic.DateFormat.ShortDate))
                            ' An installment counts as overdue only when it is due before today.
                            ' One due today is not overdue.
                            If DateValue(linhajaconvertida) < DateValue(hoje) Then
                                'vencida

                                myLista.Add("Parcela Vencida desde : " & linhajaconvertida)

                                ' When at least one installment is overdue, the message changes to
                                ' the warning text. The status is decided further down.
                                Me._situacao_ = "Evite que o sistema deixe de funcionar, " &
                                                vbCrLf & "regularize a(s) parcela(s) vencida(s)." &
                                                vbCrLf & "Caso já tenha pago a parcela, favor desconsiderar" &
                                                vbCrLf & "logo estaremos baixando ela em nosso sistema."

                                ' Adds the installment's Saldo to the total, rounded to 2 decimals
                                ' through the isNumero and FormatNumber extensions.
                                Sinc.valordopix = Sinc.valordopix + (FormatNumber(rloop2.Item("Saldo").ToString.isNumero, 2))
                            End If


                            Application.DoEvents()
                        Next
                        If myLista.Count > 0 Then
                            For Each itemlista In myLista
                                Application.DoEvents()
                                ' Appends one line per overdue installment to the shared
                                ' _textParcelas_. Nothing in this method clears that text, so
                                ' earlier customers' lines remain.
                                Sinc._textParcelas_ = Sinc._textParcelas_ & itemlista.Trim & vbCrLf
                                Contparcelasvencidas = Contparcelasvencidas + 1
                                Application.DoEvents()
                            Next
                        End If

                        'gero o pix
                        If Contparcelasvencidas > 0 Then
                            ' The total is kept in the shared _somarCampoPIX_ and is read by the
                            ' PIX generation below.
                            Sinc._somarCampoPIX_ = FormatNumber(Sinc.valordopix, 2)


                            Application.DoEvents()


                            ' Days since the earliest due date. For example, an installment due 8
                            ' days ago gives 8.
                            acumuladordebucvencidas = DateDiff("d", DateValue(diasemaberto), Date.Now)

                            ' Overdue totals of 10 or less change nothing further, so the customer
                            ' keeps the Ativa state written above.
                            If Sinc._somarCampoPIX_ > 10 Then
                                ' The monthly value sent to the remote record becomes the overdue
                                ' total, rounded to 1 decimal, for example 123.456 becomes 123.5.
                                an_valor_mensal = FormatNumber(Sinc._somarCampoPIX_, 1)

                                ' A single installment that is less than 3 days overdue gets no
                                ' PIX charge. Only the overdue count is recorded, with an empty QR
                                ' code and status Ativa.
                                If Contparcelasvencidas = 1 AndAlso acumuladordebucvencidas < 3 Then

                                    payamensage = False

                                    If Sinc.dtDadosClienteMysql.Rows.Count > 0 Then
                                        Application.DoEvents()
                                        Await AtualizaDadosMysql_Empresa_cliente_Async(an_oIDdaEmpresaBubble, rloop.Item("oCPFCJPJ"), rloop.Item("cLIFOR.NClifor").Trim, rloop.Item("Fant").ToString.Trim, an_valor_mensal, an_ativa, an_chave_pix, True, an_ultimoacessodeopal, an_versao_pc, an_usaappP, an_sinc_financeiroP, an_sinc_cadastrosP, an_sinc_vendasP, an_trialP, an_usuario_pode_sincP, "", Me._situacao_, Me._status_, _vtt, False, Contparcelasvencidas, True)

                                        Application.DoEvents()
                                    End If

                                Else
                                    ' Uses a default receiving key when the customer has no PIX
                                    ' key stored.
                                    If an_chave_pix.Trim = "" Then
                                        an_chave_pix = "cobranca@nortevale.example"
                                    End If
                                    ' Builds the PIX charge for the overdue total, and the next
                                    ' line takes the generated payload from the shared
                                    ' _stringToQrCode_.
                                    Dim temchave As Boolean = GerarCobrancaPIX(Sinc.pix, FormatNumber(Sinc._somarCampoPIX_, 2))  'pegar o valor da parcela
                                    an_qrcode_pixP = Sinc._stringToQrCode_
                                    ' A single installment more than 6 days overdue triggers
                                    ' blocking. For example, 1 installment with 8 days overdue
                                    ' sets payamensage, while 1 installment with 5 days overdue
                                    ' gets a PIX charge and stays Ativa with the warning message.
                                    If Contparcelasvencidas = 1 AndAlso acumuladordebucvencidas > 6 Then
                                        Me._status_ = "Bloqueado"
                                        payamensage = True
                                    End If

                                    ' payamensage also drives the code 4 e-mail after the loop
                                    ' body.
                                    If payamensage = True Then

                                        If Sinc.dtDadosClienteMysql.Rows.Count > 0 Then
                                            'bloqueio
                                            Me._status_ = "Bloqueada"
                                            ' The Bloqueado status set just above is replaced with
                                            ' Bloqueada here, and the record is then written with
                                            ' ativa passed as False.
                                            Me._situacao_ = "Evite que o sistema deixe de funcionar, regularize a(s) parcela(s) vencida(s). Caso já tenha pago a parcela, favor desconsiderar logo estaremos baixando ela em nosso sistema."
                                            Application.DoEvents()
                                            Await AtualizaDadosMysql_Empresa_cliente_Async(an_oIDdaEmpresaBubble, rloop.Item("oCPFCJPJ"), rloop.Item("cLIFOR.NClifor").Trim, rloop.Item("Fant").ToString.Trim, an_valor_mensal, an_ativa, an_chave_pix, False, an_ultimoacessodeopal, an_versao_pc, an_usaappP, an_sinc_financeiroP, an_sinc_cadastrosP, an_sinc_vendasP, an_trialP, an_usuario_pode_sincP, an_qrcode_pixP, Me._situacao_, Me._status_, _vtt, False, Contparcelasvencidas, True)

                                            Application.DoEvents()
                                        End If

                                    Else

                                        ' This branch covers two or more overdue installments, and
                                        ' a single installment 3 to 6 days overdue, each with a
                                        ' PIX charge.
                                        If Sinc.dtDadosClienteMysql.Rows.Count > 0 Then
                                            Application.DoEvents()
                                            ' Two or more overdue installments block the customer
                                            ' regardless of age, but unlike the branch above,
                                            ' ativa is still passed as True.
                                            If Contparcelasvencidas >= 2 Then
                                                Me._status_ = "Bloqueada"
                                                Me._situacao_ = "Evite que o sistema deixe de funcionar, regularize a(s) parcela(s) vencida(s). Caso já tenha pago a parcela, favor desconsiderar logo estaremos baixando ela em nosso sistema."
                                            End If
                                            'bloqueio
                                            Await AtualizaDadosMysql_Empresa_cliente_Async(an_oIDdaEmpresaBubble, rloop.Item("oCPFCJPJ"), rloop.Item("cLIFOR.NClifor").Trim, rloop.Item("Fant").ToString.Trim, an_valor_mensal, an_ativa, an_chave_pix, True, an_ultimoacessodeopal, an_versao_pc, an_usaappP, an_sinc_financeiroP, an_sinc_cadastrosP, an_sinc_vendasP, an_trialP, an_usuario_pode_sincP, an_qrcode_pixP, Me._situacao_, Me._status_, _vtt, False, Contparcelasvencidas, True)
                                            Application.DoEvents()
                                        End If

                                    End If
                                End If
                            End If


                        End If
' Customers jumped to from the repeated-row check resume here, only for the e-mail step.
PROXIMACONTA:
                        _jarodou = _jarodou

                        ' E-mail code 7 is sent when exactly one installment was listed as
                        ' overdue.
                        If atualizarsomentecampos = True AndAlso enviaremailsobreparcelas = True Then
                            If iraenviaremails = True AndAlso myLista.Count = 1 Then
                                Me.EnviarEmailParcelasJoin(7, "", enviaremailsobreparcelas)
                                Application.DoEvents()
                            End If
                        End If
                        ' E-mail code 3 is sent when several installments were listed as overdue.
                        If atualizarsomentecampos = True AndAlso enviaremailsobreparcelas = True Then
                            If iraenviaremails = True AndAlso myLista.Count > 1 Then
                                Me.EnviarEmailParcelasJoin(3, "", enviaremailsobreparcelas)
                                Application.DoEvents()
                            End If
                        End If
                        'payamensage proximo a bloquear
                        If atualizarsomentecampos = True AndAlso enviaremailsobreparcelas = True Then
                            ' E-mail code 4 is sent when the customer was blocked on the
                            ' single-installment rule.
                            If iraenviaremails = True AndAlso payamensage = True Then
                                Me.EnviarEmailParcelasJoin(4, "", enviaremailsobreparcelas)
                                Application.DoEvents()
                            End If
                        End If
                    Next

                Else

                    ' This branch is reached only when the receivables query returned no rows.
                    If atualizarsomentecampos = False Then
                        If iraenviaremails = True Then
                            Me.EnviarEmailParcelasJoin(0, "", enviaremailsobreparcelas)
                            Application.DoEvents()
                        End If
                    End If


                End If

            Catch ex As Exception
                ' The same exit and retry rules as the earlier catch apply to failures during the
                ' receivables pass.
                If Sinc.dtDadosClienteMysql_JOIN Is Nothing Then
                    'se eu nao tenha acesso a internet, não posso tentar fazer sinc, pois perco dados
                    'mostrar o erro ao verificar empresa pode conferir
                    tonomeiodeumprocesso = False
                    Return False 'sai fora de tudo e nao sincroniza nada
                End If

                If tentativa < 3 Then
                    If ex.Message.Contains("Referência de objeto não definida para uma instância de um objeto.") Then
                        GoTo TENTARDNV
                    Else
                        tonomeiodeumprocesso = False
                        Return False 'sai fora de tudo e nao sincroniza nada
                    End If
                End If
                tonomeiodeumprocesso = False
                Return False 'sai fora de tudo e nao sincroniza nada
            End Try

            ' Reached only after the receivables pass finishes for every row.
            tonomeiodeumprocesso = False
            Return True

        Catch ex As Exception
            ' Errors that are not handled above are rethrown with their stack trace included in
            ' the message.
            Throw New Exception("Erro não esperado: " & ex.Message & vbCrLf & ex.StackTrace.ToString)
        Finally
            ' Closes the wait indicator whenever the outer Try is left, including the early Return
            ' paths.
            Wait.BLL.Wait.Close()
        End Try
    End Function


End Class
