' Makes sure the local tables carry a Sinc yes/no column, plus a Quant column on
' MANUTENCAO_MEU_VEIC, and sends plain-text mail over SMTP. CriarCamposSincNasTabelas calls
' VerificaCampoSinc once per table. Each call runs a count query on the column and, if that query
' throws, passes the matching ALTER TABLE text to CriarCampoSinc. VerificaCampoSinc and
' EnviarAsync both set the shared tonomeiodeumaconversacombubble flag to True while they work and
' back to False at the end. Errors are written to a log instead of being rethrown.
Imports System.Net.Mail
Imports TellaRia.SINC_DTO

Partial Public Class Sinc

#Region "METODOS"
    ''' <summary>
    ''' Each probe sits in its own Try, so a failure on one table does not stop the later ones. The
    ''' result is True once all probes have run, and False only if an exception escapes the inner
    ''' handlers. Probe results land in class fields such as verificareceber.
    ''' </summary>
    Public Async Function CriarCamposSincNasTabelas() As Task(Of Boolean)
        Dim Retorno As Boolean = False
        Try
            Try
                verificareceber = Await VerificaCampoSinc("Select Count(MANUTENCAO_MEU_VEIC.Quant) As CountAreceber " &
                                                    "FROM MANUTENCAO_MEU_VEIC",
                                                        "ALTER TABLE MANUTENCAO_MEU_VEIC ADD COLUMN Quant Double  ", "")
            Catch ex As Exception

            End Try
            Try
                verificareceber = Await VerificaCampoSinc("Select Count(Areceber.Sinc) As CountAreceber " &
                                                    "FROM Areceber",
                                                        "ALTER TABLE ARECEBER ADD COLUMN Sinc YESNO  ", "")
            Catch ex As Exception

            End Try
            Try
                verificapagar = Await VerificaCampoSinc("Select Count(Apagar.Sinc) As CountApagar " &
                                                    "FROM Apagar",
                                                        "ALTER TABLE Apagar ADD COLUMN Sinc YESNO  ", "")
            Catch ex As Exception

            End Try
            Try
                verificapagar = Await VerificaCampoSinc("Select Count(Apagar.Sinc) As CountApagar " &
                                                "FROM Apagar",
                                                    "ALTER TABLE Apagar ADD COLUMN Sinc YESNO  ", "")
            Catch ex As Exception

            End Try
            Try
                verificapagas = Await VerificaCampoSinc("Select Count(CX_PAGAS.Sinc) As CountPagas " &
                                                   "FROM CX_PAGAS",
                                                       "ALTER TABLE CX_PAGAS ADD COLUMN Sinc YESNO  ", "")
            Catch ex As Exception

            End Try
            Try
                verificarecebidas = Await VerificaCampoSinc("Select Count(CX_RECEBIDAS.Sinc) As CountRecebidas " &
                                                   "FROM CX_RECEBIDAS",
                                                       "ALTER TABLE CX_RECEBIDAS ADD COLUMN Sinc YESNO  ", "")
            Catch ex As Exception

            End Try
            Try
                verificarclientes = Await VerificaCampoSinc("Select Count(Clifor.Sinc) As CountClifor " &
                                               "FROM Clifor",
                                                   "ALTER TABLE Clifor ADD COLUMN Sinc YESNO  ", "")
            Catch ex As Exception

            End Try

            Try
                verificaCX_Conta = Await VerificaCampoSinc("Select Count(CX_CONTA.Sinc) As CountCCOnta " &
                                                   "FROM CX_CONTA",
                                                       "ALTER TABLE CX_CONTA ADD COLUMN Sinc YESNO  ", "")
            Catch ex As Exception

            End Try
            ' The PRODUTO probe also passes a DROP COLUMN Fator statement. VerificaCampoSinc runs
            ' it before the count query, and any error from the drop is swallowed there.
            Try
                verificarProdutos = Await VerificaCampoSinc("Select Count(PRODUTO.Sinc) As CountPRODUTO " &
                                                   "FROM PRODUTO",
                                                       "ALTER TABLE PRODUTO ADD COLUMN Sinc YESNO",
                                                       "ALTER TABLE PRODUTO DROP COLUMN Fator")

            Catch ex As Exception

            End Try
            Try
                verifica_cli_local = Await VerificaCampoSinc("Select Count(cli_local.Sinc) As CountLocal " &
                                                   "FROM Cli_local",
                                                       "ALTER TABLE Cli_local ADD COLUMN Sinc YESNO  ", "")
            Catch ex As Exception

            End Try
            ' Reaching this line means every probe ran. Their individual Boolean results are not
            ' checked here.
            Retorno = True
        Catch ex As Exception
            ' This is the logging pattern repeated across the file. It creates a new KeyLog,
            ' closes the wait screen, then writes the message with stack trace, user name and
            ' timestamp under a category to the fixed log folder.
            _log = New Key.LOG.KeyLog
            Wait.BLL.Wait.Close()
            Dim txcat = "Erros CriarCamposSincNasTabelas SINC"
            msgLog = "Erro no processo " & vbNewLine & ex.Message & vbNewLine & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Date.Now, DateFormat.GeneralDate)
            _log.Log("C:\JOIN\LOG\", msgLog, txcat)
            _log = Nothing
        End Try
        Return Retorno
    End Function
    ''' <summary>
    ''' Send failures are logged, not thrown, so a caller awaiting this method cannot tell whether
    ''' the mail went out.
    ''' </summary>
    Public Async Function EnviarAsync(destinatario As String, assunto As String, corpo As String) As Task
        tonomeiodeumaconversacombubble = True
        Using smtpClient As New SmtpClient()
            Try
                ' Default credentials are turned off so that the user and password from
                ' My.Settings are the ones sent, over an SSL connection to the configured host and
                ' port.
                smtpClient.UseDefaultCredentials = False
                smtpClient.Credentials = New Net.NetworkCredential(
                My.Settings.SmtpUsuario,
                My.Settings.SmtpSenha
                )
                smtpClient.Port = My.Settings.SmtpPorta
                smtpClient.EnableSsl = True
                smtpClient.Host = My.Settings.SmtpHost
                Using mailMessage As New MailMessage()
                    mailMessage.From = New MailAddress("checkin@mail.example")
                    mailMessage.To.Add(destinatario)
                    mailMessage.Subject = assunto
                    mailMessage.IsBodyHtml = False
                    mailMessage.Body = corpo
                    ' The message and client are disposed only after the awaited send completes,
                    ' because both Using blocks wrap the Await.
                    Await smtpClient.SendMailAsync(mailMessage)
                End Using
            Catch ex As Exception
                _log = New Key.LOG.KeyLog
                Wait.BLL.Wait.Close()
                Dim txcat = "Erros EnviarAsync Email SINC"
                msgLog = "Erro no processo " & vbNewLine & ex.Message & vbNewLine & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Date.Now, DateFormat.GeneralDate)
                _log.Log("C:\JOIN\LOG\", msgLog, txcat)
                _log = Nothing
            End Try
        End Using
        ' This runs after the Using block on both the success and the logged-error path, so the
        ' flag is cleared either way.
        tonomeiodeumaconversacombubble = False

    End Function

#Region "ROTINAS GERAIS"

    ''' <summary>
    ''' The count query serves as an existence test. If the column is missing, the query throws and
    ''' the Catch hands cria to CriarCampoSinc. For example, when Areceber has no Sinc column, this
    ''' returns False after the ADD COLUMN task completes. When the column exists and the query
    ''' returns a table, it returns True.
    ''' </summary>
    Public Async Function VerificaCampoSinc(consulta As String, cria As String, Optional dropar As String = "") As Task(Of Boolean)
        tonomeiodeumaconversacombubble = True
        ' retorno is a class field, so it is reset on each call to keep an earlier result from
        ' leaking into this one.
        retorno = False
        Dim s As Task(Of Boolean) = Nothing
        Try
            _ConsultaGenericaBo = New GENERIC.BLL.ConsultaGenericaBo
            Dim tx As System.Data.DataTable = Nothing
            Dim ex As Exception
            Try
                ' A blank or whitespace-only dropar skips the drop. When present, it runs
                ' synchronously before the probe, and its errors are ignored so that the probe
                ' still runs.
                If Not dropar.Trim = "" Then tx = _ConsultaGenericaBo.ConsultaGenerica(dropar)
            Catch ex
            End Try
            tx = Await _ConsultaGenericaBo.ConsultaGenericaAsync(consulta)
            If tx IsNot Nothing Then
                retorno = True
            End If
        Catch ex As Exception
            ' Visual Basic does not allow Await inside a Catch block, so the task is kept in s and
            ' awaited after End Try.
            s = CriarCampoSinc(cria)
            _log = New Key.LOG.KeyLog
            Wait.BLL.Wait.Close()
            Dim txcat = "Erros VerificaCampoSinc SINC"
            msgLog = "Erro no processo " & vbNewLine & ex.Message & vbNewLine & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Date.Now, DateFormat.GeneralDate)
            _log.Log("C:\JOIN\LOG\", msgLog, txcat)
            _log = Nothing
        End Try
        ' The add statement finishes before the flag is cleared.
        If s IsNot Nothing Then Await s
        tonomeiodeumaconversacombubble = False
        Return retorno
    End Function

#End Region

#End Region

End Class
