' Loads not-yet-synchronized payable and paid account rows by running a caller-supplied query
' through ConsultaGenericaBo, and checks internet connectivity with a fallback probe. Both loaders
' set tonomeiodeumaconversacombubble while the query runs and clear it afterwards, even when the
' query fails. Failures are written to a log file instead of being thrown, so callers get a
' DataTable that may be empty.
Imports Key.LOG
Imports GENERIC.BLL
Imports System.Net.NetworkInformation
Imports System.Net.Sockets
Imports Newtonsoft.Json
Imports RestSharp
Imports Newtonsoft.Json.Linq
Imports Key.Entidades
Imports Key.Loguin.Entidades
Imports Extencoes_Solar
Imports Wait.BLL
Imports System.Windows.Forms
Imports Financeiro.BLL
Imports MySqlConnector
Imports Unimake.Utils
Imports Unimake.Extensions
Partial Public Class Sinc

    Public Async Function CarregaContasAPagarNaoSinc(ByVal querie As String) As Task(Of DataTable)

        ' Starts as an empty table, so a null query result or a caught exception still returns a
        ' non-null, empty table.
        Dim TabelaAux As New DataTable
        Try

            Dim _tabela As DataTable

            tonomeiodeumaconversacombubble = True
            _ConsultaGenericaBo = New ConsultaGenericaBo()
            _tabela = Await _ConsultaGenericaBo.ConsultaGenericaAsync(querie)

            If _tabela IsNot Nothing Then
                TabelaAux = _tabela
            End If

            Await TestCorrect()

        Catch ex As Exception

            _log = New Key.LOG.KeyLog
            ' Closes the wait indicator so it does not stay open after a failed load; the log file
            ' is named after this method.
            Wait.BLL.Wait.Close()
            Dim caminhoArq As String = "Erros CarregaContasAPagarNaoSinc SINC"
            msgLog = "Erro no processo " & vbNewLine & ex.Message & vbNewLine & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Date.Now)
            _log.Log("C:\JOIN\LOG\", msgLog, caminhoArq)
            _log = Nothing

        End Try

        ' Placed outside the Try so the flag is cleared after both success and a caught failure.
        tonomeiodeumaconversacombubble = False

        Return TabelaAux

    End Function

    ''' <summary>
    ''' Same flow as CarregaContasAPagarNaoSinc; only the log file name differs.
    ''' </summary>
    Public Async Function CarregaContasPagasNaoSinc(ByVal querie As String) As Task(Of DataTable)

        Dim TabelaAux As New DataTable
        Try

            Dim _tabela As DataTable

            tonomeiodeumaconversacombubble = True
            _ConsultaGenericaBo = New ConsultaGenericaBo()
            _tabela = Await _ConsultaGenericaBo.ConsultaGenericaAsync(querie)

            If _tabela IsNot Nothing Then
                TabelaAux = _tabela
            End If

            Await TestCorrect()

        Catch ex As Exception

            _log = New Key.LOG.KeyLog
            Wait.BLL.Wait.Close()
            Dim caminhoArq As String = "Erros CarregaContasPagasNaoSinc SINC"
            msgLog = "Erro no processo " & vbNewLine & ex.Message & vbNewLine & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Date.Now)
            _log.Log("C:\JOIN\LOG\", msgLog, caminhoArq)
            _log = Nothing

        End Try

        tonomeiodeumaconversacombubble = False

        Return TabelaAux

    End Function

    Public Async Function TestCorrect() As Task

        ' Awaits an empty task on the thread pool, so it does no work beyond scheduling.
        Await Task.Run(Async Function()
                       End Function)

    End Function

    Public Async Function CheckForInternetConnectionAsync() As Task(Of Boolean)

        Dim conectado As Boolean = False
        Try

            ' The Unimake utility is tried only when this first check reports no connection.
            conectado = CheckForInternetConnection(3000)
            Await TestCorrect()

            If Not conectado Then
                Await TestCorrect()
                conectado = Unimake.Net.Utility.HasInternetConnection(3)
                If Not conectado Then
                    Await TestCorrect()
                End If
            End If

        Catch
            ' An exception from either probe counts as no connection.
            conectado = False
        End Try

        Return conectado

    End Function

End Class
