' Methods in this part of Sinc take caller-supplied SQL text and either run it as a table
' alteration, returning whether it succeeded, or run it as a generic query, returning its rows as
' a DataTable. Each method sets the shared flag tonomeiodeumaconversacombubble to True while it
' works and back to False before its normal return. An exception is caught, the wait dialog is
' closed, and the error is written to the log folder through a new KeyLog. The caller then gets
' the default result: False, or an empty DataTable. Most loaders also await TestCorrect after the
' query.
Imports System.Data.OleDb
Imports System.Runtime.InteropServices.ComTypes
Imports GENERIC.BLL
Imports Key.Entidades
Imports Key.LOG
Imports TellaRia.SincSolar
Imports TellaRia.Solar_DB
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Web
Imports Newtonsoft

Partial Public Class Sinc
    ''' <summary>
    ''' Returns what AlterarTabelaAsync reports for the text. An exception also yields False, so the
    ''' caller cannot tell a refused alteration from a thrown error.
    ''' </summary>
    Public Async Function CriarCampoSinc(querie As String) As Task(Of Boolean)
        Dim criado As Boolean = False
        ' The flag is raised before the Try, so it stays True for the whole awaited alteration.
        tonomeiodeumaconversacombubble = True
        Try
            Dim wr As New AlterarTabelaBo
            Dim x As String = querie
            criado = Await wr.AlterarTabelaAsync(x)
        Catch ex As Exception
            _log = New KeyLog
            Wait.BLL.Wait.Close()
            Dim origem As String = "Erros CriarCampoSinc SINC"

            ' The log text is "Erro no processo", then the message and stack trace on separate
            ' lines, then user name and time separated by "|". FormatDateTime with 0 is
            ' DateFormat.GeneralDate.
            msgLog = "Erro no processo " & vbNewLine & ex.Message & vbNewLine & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Date.Now, 0)
            _log.Log("C:\JOIN\LOG\", msgLog, origem)
            _log = Nothing
        End Try
        ' This reset follows the Try/Catch, so it is skipped only if the logging in the Catch
        ' itself throws.
        tonomeiodeumaconversacombubble = False
        Return criado
    End Function
    ''' <summary>
    ''' dt starts as an empty table and is replaced only by a non-null query result. The caller
    ''' therefore gets an empty table, not Nothing, after a null result or an error.
    ''' </summary>
    Public Async Function CarregaProdutosNaoSinc(querie As String) As Task(Of DataTable)
        Dim dt As New DataTable
        Dim dtx As DataTable
        tonomeiodeumaconversacombubble = True
        Try

            ' _ConsultaGenericaBo is a class field, replaced with a new instance on every call.
            _ConsultaGenericaBo = New ConsultaGenericaBo
            dtx = Await _ConsultaGenericaBo.ConsultaGenericaAsync(querie)
            If Not dtx Is Nothing Then
                dt = dtx
            End If
            ' dt already holds the rows at this point. If TestCorrect throws, the Catch logs the
            ' error and the rows are still returned.
            Await TestCorrect()
        Catch ex As Exception
            _log = New KeyLog
            Wait.BLL.Wait.Close()
            Dim origem As String = "Erros CarregaProdutosNaoSinc SINC"

            msgLog = "Erro no processo " & vbNewLine & ex.Message & vbNewLine & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Date.Now, 0)
            _log.Log("C:\JOIN\LOG\", msgLog, origem)
            _log = Nothing
        End Try
        tonomeiodeumaconversacombubble = False
        Return dt
    End Function
    ''' <summary>
    ''' Same steps as CarregaProdutosNaoSinc; only the log origin text differs.
    ''' </summary>
    Public Async Function CarregaPessoasNaoSinc(querie As String) As Task(Of DataTable)
        Dim dt As New DataTable
        Dim dtx As DataTable
        tonomeiodeumaconversacombubble = True
        Try

            _ConsultaGenericaBo = New ConsultaGenericaBo
            dtx = Await _ConsultaGenericaBo.ConsultaGenericaAsync(querie)
            If Not dtx Is Nothing Then
                dt = dtx
            End If
            Await TestCorrect()
        Catch ex As Exception
            _log = New KeyLog
            Wait.BLL.Wait.Close()
            Dim origem As String = "Erros CarregaPessoasNaoSinc SINC"

            msgLog = "Erro no processo " & vbNewLine & ex.Message & vbNewLine & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Date.Now, 0)
            _log.Log("C:\JOIN\LOG\", msgLog, origem)
            _log = Nothing
        End Try
        tonomeiodeumaconversacombubble = False
        Return dt
    End Function
    ''' <summary>
    ''' Unlike the product loader, the flag is raised inside the Try and TestCorrect is not called.
    ''' </summary>
    Public Async Function CarregaPlanodeContasNaoSinc(querie As String) As Task(Of DataTable)
        Dim dt As New DataTable
        Dim dtx As DataTable
        Try

            tonomeiodeumaconversacombubble = True
            _ConsultaGenericaBo = New ConsultaGenericaBo
            dtx = Await _ConsultaGenericaBo.ConsultaGenericaAsync(querie)
            If Not dtx Is Nothing Then
                dt = dtx
            End If
        Catch ex As Exception
            _log = New KeyLog
            Wait.BLL.Wait.Close()
            Dim origem As String = "Erros CarregaPlanodeContasNaoSinc SINC"

            msgLog = "Erro no processo " & vbNewLine & ex.Message & vbNewLine & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Date.Now, 0)
            _log.Log("C:\JOIN\LOG\", msgLog, origem)
            _log = Nothing
        End Try
        tonomeiodeumaconversacombubble = False
        Return dt
    End Function
    ''' <summary>
    ''' Same sequence as CarregaProdutosNaoSinc, including the TestCorrect call after a successful
    ''' query.
    ''' </summary>
    Public Async Function CarregaContasAReceberNaoSinc(querie As String) As Task(Of DataTable)
        Dim dt As New DataTable
        Dim dtx As DataTable
        Try

            tonomeiodeumaconversacombubble = True
            _ConsultaGenericaBo = New ConsultaGenericaBo
            dtx = Await _ConsultaGenericaBo.ConsultaGenericaAsync(querie)
            If Not dtx Is Nothing Then
                dt = dtx
            End If
            Await TestCorrect()
        Catch ex As Exception
            _log = New KeyLog
            Wait.BLL.Wait.Close()
            Dim origem As String = "Erros CarregaContasAReceberNaoSinc SINC"

            msgLog = "Erro no processo " & vbNewLine & ex.Message & vbNewLine & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Date.Now, 0)
            _log.Log("C:\JOIN\LOG\", msgLog, origem)
            _log = Nothing
        End Try
        tonomeiodeumaconversacombubble = False
        Return dt
    End Function
    ''' <summary>
    ''' TestCorrect is awaited outside the Try here. It runs even after a logged query error.
    ''' </summary>
    Public Async Function CarregaContasRecebidasNaoSinc(querie As String) As Task(Of DataTable)
        Dim dt As New DataTable
        Dim dtx As DataTable = Nothing
        Try

            tonomeiodeumaconversacombubble = True
            _ConsultaGenericaBo = New ConsultaGenericaBo
            dtx = Await _ConsultaGenericaBo.ConsultaGenericaAsync(querie)
            If Not dtx Is Nothing Then
                dt = dtx
            End If
        Catch ex As Exception
            _log = New KeyLog
            Wait.BLL.Wait.Close()
            Dim origem As String = "Erros CarregaContasRecebidasNaoSinc SINC"

            msgLog = "Erro no processo " & vbNewLine & ex.Message & vbNewLine & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Date.Now, 0)
            _log.Log("C:\JOIN\LOG\", msgLog, origem)
            _log = Nothing
        End Try
        ' An exception from TestCorrect is not caught in this method. It faults the returned task
        ' and skips the flag reset below.
        Await TestCorrect()
        tonomeiodeumaconversacombubble = False
        Return dt
    End Function

End Class
