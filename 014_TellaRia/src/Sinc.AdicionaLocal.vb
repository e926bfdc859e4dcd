Imports GENERIC.BLL
Imports Newtonsoft.Json
Imports Key.Entidades
Imports Key.LOG
Imports System.Drawing.Printing
Imports Newtonsoft.Json.Linq
Imports Wait.BLL
Imports System.Security.Cryptography
Imports Financeiro.BLL

Partial Public Class Sinc


    ''' <summary>
    ''' Writes records received from SINC into the local database; each method runs a query built by
    ''' the caller and returns it through the shared retorno field. AdicionaAreceberSINC reuses an
    ''' ARECEBER row that matches DOC, or runs the insert and reads the row back, then passes that
    ''' row's id to AtualizarContasAReceber. AdicionaPessoaSINC does the same for a person through
    ''' AtualizarPessoaResumido. Every method raises tonomeiodeumaconversacombubble while it runs
    ''' and lowers it before returning. Exceptions are logged to C:\JOIN\LOG\ after the wait screen
    ''' closes and are not rethrown, so the caller only sees the Boolean.
    ''' </summary>
    Public Async Function AdicionaAreceberSINC(consulta As String, Optional consultarepegarid As Boolean = False, Optional DOC As String = "", Optional NF As String = "", Optional _idBuuble As String = "") As Task(Of Boolean)
        Me.retorno = False
        tonomeiodeumaconversacombubble = True
        Try
            Me._AlteracaoGenericaBo = New AlterarporQueryBo
            Dim DOCANTIGO As String = ""


            ' DOC is looked up first so that an existing receivable is reused instead of inserted
            ' again. Single quotes are doubled so the value stays one SQL literal, for example
            ' O'BRIEN becomes O''BRIEN. This call uses the _ConsultaGenericaBo instance the class
            ' already holds.
            Dim datatablefinanceiro = Await _ConsultaGenericaBo.ConsultaGenericaAsync("Select * from ARECEBER where DOC ='" & Replace(DOC, "'", "''") & "'")
            If datatablefinanceiro.Rows.Count > 0 Then
                idDoAreceber = datatablefinanceiro.Rows(0)("id")
                DOCANTIGO = datatablefinanceiro.Rows(0)("doc").ToString
            Else
                ' consulta runs only when no row matches. retorno becomes True as soon as consulta
                ' succeeds, so the method can return True even if the read-back below finds
                ' nothing and the sync step is skipped.
                Dim _RetornoConsultaCampo As Boolean = Await Me._AlteracaoGenericaBo.AlterarporQueryAsync(consulta)
                If _RetornoConsultaCampo Then
                    retorno = True
                    ' The row is read again by DOC to get the id the insert produced, which relies
                    ' on consulta having stored a row with that same DOC.
                    Dim _DataTableAgora = Await _ConsultaGenericaBo.ConsultaGenericaAsync("Select * from ARECEBER where DOC ='" & Replace(DOC, "'", "''") & "'")


                    If _DataTableAgora.Rows.Count > 0 Then
                        idDoAreceber = _DataTableAgora.Rows(0)("id")
                        DOCANTIGO = _DataTableAgora.Rows(0)("doc").ToString
                    Else
                        ' Exit Try jumps past the sync table, so nothing is passed to
                        ' AtualizarContasAReceber when the row cannot be found.
                        Exit Try
                    End If

                Else
                    Exit Try
                End If

            End If

            ' Atualizar o banco de dados
            Dim DtAfinanceirogrv As New DataTable
            ' AtualizarContasAReceber receives a table with one row: the receivable id,
            ' sinc_no_servidor set to False, _idBuuble, and the doc as stored in the database
            ' rather than the DOC argument.
            DtAfinanceirogrv.Columns.Add("id_areceber", GetType(Integer))
            DtAfinanceirogrv.Columns.Add("sinc_no_servidor", GetType(Boolean))
            DtAfinanceirogrv.Columns.Add("_idBuuble", GetType(String))
            DtAfinanceirogrv.Columns.Add("documento", GetType(String))
            DtAfinanceirogrv.Rows.Add(idDoAreceber, False, _idBuuble, DOCANTIGO)
            Await AtualizarContasAReceber(DtAfinanceirogrv)

        Catch ex As Exception
            ' retorno keeps whatever value it had before the exception, so a failure inside
            ' AtualizarContasAReceber after a successful insert still returns True.
            _log = New Key.LOG.KeyLog
            Wait.BLL.Wait.Close()


            Dim TitutoDolog As String = "Erros AdicionaAreceberSINC SINC"
            msgLog = "Erro no processo " & vbNewLine & ex.Message & vbNewLine & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Date.Now, DateFormat.GeneralDate)
            _log.Log("C:\JOIN\LOG\", msgLog, TitutoDolog)
            _log = Nothing
        End Try
        ' This reset runs after success and after a handled failure alike, because the Catch takes
        ' every exception.
        tonomeiodeumaconversacombubble = False
        Return retorno
    End Function


    ''' <summary>
    ''' A successful insert is followed by one row keyed by cclifor being passed to
    ''' AtualizarPessoaResumido. cclifor is 0 when the caller omits it, and no lookup for an
    ''' existing person is made first.
    ''' </summary>
    Public Async Function AdicionaPessoaSINC(consulta As String, Optional _idBuuble As String = "", Optional cclifor As Integer = 0) As Task(Of Boolean)

        Me.retorno = False
        tonomeiodeumaconversacombubble = True
        Try
            Me._AlteracaoGenericaBo = New AlterarporQueryBo


            Dim _RetornoConsultaCampo As Boolean = Await Me._AlteracaoGenericaBo.AlterarporQueryAsync(consulta)
            If _RetornoConsultaCampo Then
                retorno = True
                ' Atualizar o banco de dados
                Dim DtAfinanceirogrv As New DataTable
                DtAfinanceirogrv.Columns.Add("cclifor", GetType(Integer))
                DtAfinanceirogrv.Columns.Add("sinc_no_servidor", GetType(Boolean))
                DtAfinanceirogrv.Columns.Add("_idBuuble", GetType(String))
                DtAfinanceirogrv.Rows.Add(cclifor, False, _idBuuble)
                Await AtualizarPessoaResumido(DtAfinanceirogrv)
            End If


        Catch ex As Exception
            _log = New Key.LOG.KeyLog
            Wait.BLL.Wait.Close()


            Dim TitutoDolog As String = "Erros AdicionaPessoaSINC SINC"
            msgLog = "Erro no processo " & vbNewLine & ex.Message & vbNewLine & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Date.Now, DateFormat.GeneralDate)
            _log.Log("C:\JOIN\LOG\", msgLog, TitutoDolog)
            _log = Nothing
        End Try
        tonomeiodeumaconversacombubble = False
        Return retorno
    End Function


    ''' <summary>
    ''' consulta runs through a new ConsultaGenericaBo, and any DataTable that is not Nothing counts
    ''' as success, so an empty result also returns True. The returned rows are not used.
    ''' </summary>
    Public Async Function AtualizaProdutosSINC(consulta As String) As Task(Of Boolean)
        tonomeiodeumaconversacombubble = True
        Me.retorno = False
        Try
            Me._ConsultaGenericaBo = New ConsultaGenericaBo
            Dim DataTableResultado As System.Data.DataTable = Await _ConsultaGenericaBo.ConsultaGenericaAsync(consulta)
            If DataTableResultado IsNot Nothing Then
                retorno = True ' Se a consulta retornar algo, considera como sucesso
            End If
        Catch ex As Exception
            _log = New Key.LOG.KeyLog
            Wait.BLL.Wait.Close()


            Dim TitutoDolog As String = "Erros AtualizaProdutosSINC SINC"
            msgLog = "Erro no processo " & vbNewLine & ex.Message & vbNewLine & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Date.Now, DateFormat.GeneralDate)
            _log.Log("C:\JOIN\LOG\", msgLog, TitutoDolog)
            _log = Nothing
        End Try
        tonomeiodeumaconversacombubble = False
        Return retorno


    End Function
    ''' <summary>
    ''' Follows the same pattern as AtualizaProdutosSINC for receivables; only the log title
    ''' differs.
    ''' </summary>
    Public Async Function AtualizaAreceberSINC(consulta As String) As Task(Of Boolean)
        Me.retorno = False
        tonomeiodeumaconversacombubble = True
        Try
            Me._ConsultaGenericaBo = New ConsultaGenericaBo
            Dim DataTableResultado As System.Data.DataTable = Await _ConsultaGenericaBo.ConsultaGenericaAsync(consulta)
            If DataTableResultado IsNot Nothing Then
                retorno = True ' Se a consulta retornar algo, considera como sucesso
            End If
        Catch ex As Exception
            _log = New Key.LOG.KeyLog
            Wait.BLL.Wait.Close()


            Dim TitutoDolog As String = "Erros AtualizaAreceberSINC SINC"
            msgLog = "Erro no processo " & vbNewLine & ex.Message & vbNewLine & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Date.Now, DateFormat.GeneralDate)
            _log.Log("C:\JOIN\LOG\", msgLog, TitutoDolog)
            _log = Nothing
        End Try
        tonomeiodeumaconversacombubble = False
        Return retorno


    End Function
    ''' <summary>
    ''' Follows the same pattern for payables. There is no follow-up sync table here, so only the
    ''' effect of consulta itself persists.
    ''' </summary>
    Public Async Function AtualizaaPagarSINC(consulta As String) As Task(Of Boolean)
        Me.retorno = False
        tonomeiodeumaconversacombubble = True
        Try
            Me._ConsultaGenericaBo = New ConsultaGenericaBo
            Dim DataTableResultado As System.Data.DataTable = Await _ConsultaGenericaBo.ConsultaGenericaAsync(consulta)
            If DataTableResultado IsNot Nothing Then
                retorno = True ' Se a consulta retornar algo, considera como sucesso
            End If
        Catch ex As Exception
            _log = New Key.LOG.KeyLog
            Wait.BLL.Wait.Close()


            Dim TitutoDolog As String = "Erros AtualizaaPagarSINC SINC"
            msgLog = "Erro no processo " & vbNewLine & ex.Message & vbNewLine & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Date.Now, DateFormat.GeneralDate)
            _log.Log("C:\JOIN\LOG\", msgLog, TitutoDolog)
            _log = Nothing
        End Try
        tonomeiodeumaconversacombubble = False
        Return retorno


    End Function

End Class
