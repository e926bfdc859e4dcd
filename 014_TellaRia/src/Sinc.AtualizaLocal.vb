' These functions keep the local copy up to date during synchronization. Each Atualiza function
' runs a SQL statement supplied by the caller through a fresh ConsultaGenericaBo. It returns True
' when a DataTable comes back, and False when none does or when an exception is caught and logged.
' They share retorno, _ConsultaGenericaBo, _log, msgLog and tonomeiodeumaconversacombubble, none
' of which is declared inside them, so calls that overlap on one instance write the same values.
' MarcaEnviadosSINC is the separate step that marks the rows that were sent as synchronized, in
' parameterized batches.
Imports System.Security.Cryptography
Imports Newtonsoft
Imports Newtonsoft.Json
Imports Key.Entidades
Imports Key.LOG
Imports GENERIC.DAL
Imports GENERIC.BLL
Imports Financeiro.BLL
Imports Wait.BLL
Imports Newtonsoft.Json.Linq



Partial Public Class Sinc


#Region "ATUALIZACOES E EXCLUSÕES DO SINC"

    ''' <summary>
    ''' This is the only Atualiza function that awaits TestCorrect after the query. That call sits
    ''' inside the Try, so if the query returned a table and TestCorrect then throws, the error is
    ''' logged and the function still returns True.
    ''' </summary>
    Public Async Function AtualizaKEY_EMPRESASINC(consulta As String) As Task(Of Boolean)
        ' Resetting retorno first keeps a True left by an earlier call from being reported for
        ' this one.
        retorno = False
        ' The flag is set before the Try and cleared after End Try, so it is cleared both on
        ' success and after a logged exception.
        tonomeiodeumaconversacombubble = True

        Try


            Dim dtConsulta As DataTable
            _ConsultaGenericaBo = New GENERIC.BLL.ConsultaGenericaBo()
            dtConsulta = Await _ConsultaGenericaBo.ConsultaGenericaAsync(consulta)
            ' Any returned table counts as success, even one with zero rows. Only Nothing counts
            ' as failure.
            If dtConsulta IsNot Nothing Then
                retorno = True
            End If
            Await TestCorrect()

        Catch ex As Exception
            _log = New KeyLog()
            ' The wait dialog is closed before logging, so an error does not leave it open.
            Wait.BLL.Wait.Close()
            Dim descricao_log = "Erros AtualizaKEY_EMPRESASINC SINC"
            ' The log entry has the message and the stack trace, then the Windows user name and
            ' the local time, separated by "|".
            msgLog = "Erro no processo " & vbNewLine & ex.Message & vbNewLine & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Now(), DateFormat.GeneralDate)
            _log.Log("C:\JOIN\LOG\", msgLog, descricao_log)
            _log = Nothing
        End Try
        tonomeiodeumaconversacombubble = False
        Return retorno


    End Function

    ''' <summary>
    ''' Same sequence as AtualizaKEY_EMPRESASINC but without the TestCorrect step. The result
    ''' depends only on whether the query returned a table.
    ''' </summary>
    Public Async Function AtualizaRecebidasSINC(consulta As String) As Task(Of Boolean)
        retorno = False
        tonomeiodeumaconversacombubble = True

        Try
            Dim dtConsulta As DataTable
            _ConsultaGenericaBo = New GENERIC.BLL.ConsultaGenericaBo()
            dtConsulta = Await _ConsultaGenericaBo.ConsultaGenericaAsync(consulta)
            If dtConsulta IsNot Nothing Then
                retorno = True
            End If
        Catch ex As Exception
            _log = New KeyLog()
            Wait.BLL.Wait.Close()
            Dim descricao_log = "Erros AtualizaRecebidasSINC SINC"
            msgLog = "Erro no processo " & vbNewLine & ex.Message & vbNewLine & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Now(), DateFormat.GeneralDate)
            _log.Log("C:\JOIN\LOG\", msgLog, descricao_log)
            _log = Nothing
        End Try
        tonomeiodeumaconversacombubble = False
        Return retorno


    End Function

    ''' <summary>
    ''' Same pattern as AtualizaRecebidasSINC. Only the log description tells the failures apart.
    ''' </summary>
    Public Async Function AtualizaPagasSINC(consulta As String) As Task(Of Boolean)
        retorno = False
        tonomeiodeumaconversacombubble = True

        Try
            Dim dtConsulta As DataTable
            _ConsultaGenericaBo = New GENERIC.BLL.ConsultaGenericaBo()
            dtConsulta = Await _ConsultaGenericaBo.ConsultaGenericaAsync(consulta)
            If dtConsulta IsNot Nothing Then
                retorno = True
            End If
        Catch ex As Exception
            _log = New KeyLog()
            Wait.BLL.Wait.Close()
            Dim descricao_log = "Erros AtualizaPagasSINC SINC"
            msgLog = "Erro no processo " & vbNewLine & ex.Message & vbNewLine & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Now(), DateFormat.GeneralDate)
            _log.Log("C:\JOIN\LOG\", msgLog, descricao_log)
            _log = Nothing
        End Try
        tonomeiodeumaconversacombubble = False
        Return retorno


    End Function

    ''' <summary>
    ''' Same pattern again. The SQL, and so which rows change, comes entirely from the consulta
    ''' argument.
    ''' </summary>
    Public Async Function AtualizaPessoasSINC(consulta As String) As Task(Of Boolean)
        retorno = False
        tonomeiodeumaconversacombubble = True

        Try
            Dim dtConsulta As DataTable
            _ConsultaGenericaBo = New GENERIC.BLL.ConsultaGenericaBo()
            dtConsulta = Await _ConsultaGenericaBo.ConsultaGenericaAsync(consulta)
            If dtConsulta IsNot Nothing Then
                retorno = True
            End If
        Catch ex As Exception
            _log = New KeyLog()
            Wait.BLL.Wait.Close()
            Dim descricao_log = "Erros AtualizaPessoasSINC SINC"
            msgLog = "Erro no processo " & vbNewLine & ex.Message & vbNewLine & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Now(), DateFormat.GeneralDate)
            _log.Log("C:\JOIN\LOG\", msgLog, descricao_log)
            _log = Nothing
        End Try
        tonomeiodeumaconversacombubble = False
        Return retorno


    End Function

    Public Async Function AtualizaCli_LocalSINC(consulta As String) As Task(Of Boolean)
        retorno = False
        tonomeiodeumaconversacombubble = True


        Try
            Dim dtConsulta As DataTable
            _ConsultaGenericaBo = New GENERIC.BLL.ConsultaGenericaBo()
            dtConsulta = Await _ConsultaGenericaBo.ConsultaGenericaAsync(consulta)
            If dtConsulta IsNot Nothing Then
                retorno = True
            End If
        Catch ex As Exception
            _log = New KeyLog()
            Wait.BLL.Wait.Close()
            Dim descricao_log = "Erros AtualizaCli_LocalSINC SINC"
            msgLog = "Erro no processo " & vbNewLine & ex.Message & vbNewLine & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Now(), DateFormat.GeneralDate)
            _log.Log("C:\JOIN\LOG\", msgLog, descricao_log)
            _log = Nothing
        End Try
        tonomeiodeumaconversacombubble = False
        Return retorno


    End Function

    ''' <summary>
    ''' Same pattern as the other Atualiza functions, with its own log description.
    ''' </summary>
    Public Async Function AtualizaPlanodeContasSINC(consulta As String) As Task(Of Boolean)
        retorno = False
        tonomeiodeumaconversacombubble = True


        Try
            Dim dtConsulta As DataTable
            _ConsultaGenericaBo = New GENERIC.BLL.ConsultaGenericaBo()
            dtConsulta = Await _ConsultaGenericaBo.ConsultaGenericaAsync(consulta)
            If dtConsulta IsNot Nothing Then
                retorno = True
            End If
        Catch ex As Exception
            _log = New KeyLog()
            Wait.BLL.Wait.Close()
            Dim descricao_log = "Erros AtualizaPlanodeContasSINC SINC"
            msgLog = "Erro no processo " & vbNewLine & ex.Message & vbNewLine & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Now(), DateFormat.GeneralDate)
            _log.Log("C:\JOIN\LOG\", msgLog, descricao_log)
            _log = Nothing
        End Try
        tonomeiodeumaconversacombubble = False
        Return retorno


    End Function


#End Region

    ''' <summary>
    ''' Marks as synchronized the rows of tabela whose chave is among the coluna values of the rows
    ''' that were sent, 200 per statement, so a row that was not sent, even one added or changed
    ''' while the batch was in flight, stays unsynchronized. Errors are logged and give False.
    ''' </summary>
    Public Function MarcaEnviadosSINC(tabela As String, chave As String, enviados As DataTable, coluna As String) As Boolean
        Try
            ' Keys are taken in the row order of enviados. A missing coluna throws here and gives
            ' False. An empty table skips the loop and returns True.
            Dim ids = enviados.Rows.Cast(Of DataRow)().Select(Function(r) r(coluna)).ToArray()
            ' Batches hold 200 keys each. For example, 450 keys give i = 0, 200 and 400, so the
            ' batches have 200, 200 and 50 keys.
            For i = 0 To ids.Length - 1 Step 200
                Dim lote = ids.Skip(i).Take(200).ToArray()
                ' Placeholders @p0 to @pN-1 are numbered by position within the batch and filled
                ' from lote. The names tabela and chave are joined into the SQL text as they are.
                ' Each batch is a separate Executar call, so if a later batch fails, earlier
                ' batches have already been updated and the function returns False.
                Loguin.DAL.ComandoSimples.Executar("UPDATE " & tabela & " SET SINC = True WHERE " & chave & " IN (" & String.Join(",", lote.Select(Function(v, n) "@p" & n)) & ")", lote)
            Next
            Return True
        Catch ex As Exception
            ' The error goes through RegistraErro instead of the inline logging used by the
            ' Atualiza functions.
            RegistraErro("MarcaEnviadosSINC", ex)
            Return False
        End Try
    End Function

End Class
