Imports System.Configuration
Imports System.IO
Imports System.Net.Mail

''' <summary>
''' Sends the program's e-mails through SMTP, from the logged company's address. The SMTP host and
''' port come from the app settings "EmailUnidanfe.SmtpHost" and "EmailUnidanfe.SmtpPorta"
''' (default localhost and 25); the sender, when the company has no e-mail, from
''' "EmailUnidanfe.Remetente" (default contato@empresa.example, the installer's sender).
''' </summary>
Public Class emailExt

    Public DadosEmpresaLogada As Key.Entidades.Key_Empresa
    ''' <summary>Kept for the callers: the e-mail goes out through SMTP without it.</summary>
    Public executavelUninfe As String
    Public Anexo As ToolStripComboBox

    ''' <summary>
    ''' Sends assunto and mensagem to every address in destinatarios, attaching each file listed in
    ''' anexos whose name ends with extensao. Returns True when the message was sent. The user table
    ''' and the last argument are not needed for the sending (the installer passes an empty table
    ''' and True).
    ''' </summary>
    Public Function CriarEmailUnidanfe(usuarios As DataTable, anexos As ToolStripComboBox,
                                       destinatarios As ToolStripComboBox, assunto As String,
                                       mensagem As String, extensao As String, corpoHtml As Boolean,
                                       reservado As Boolean) As Boolean
        Dim remetente = DadosEmpresaLogada?.email
        If String.IsNullOrWhiteSpace(remetente) Then
            remetente = If(ConfigurationManager.AppSettings("EmailUnidanfe.Remetente"), "contato@empresa.example")
        End If
        Using email As New MailMessage With {.From = New MailAddress(remetente), .Subject = assunto,
                                             .Body = mensagem, .IsBodyHtml = corpoHtml}
            For Each destinatario In destinatarios.Items
                email.To.Add(destinatario.ToString())
            Next
            For Each arquivo In anexos.Items
                If arquivo.ToString().EndsWith(extensao, StringComparison.OrdinalIgnoreCase) AndAlso File.Exists(arquivo.ToString()) Then
                    email.Attachments.Add(New Attachment(arquivo.ToString()))
                End If
            Next
            Using smtp As New SmtpClient(If(ConfigurationManager.AppSettings("EmailUnidanfe.SmtpHost"), "localhost"),
                                         CInt(If(ConfigurationManager.AppSettings("EmailUnidanfe.SmtpPorta"), "25")))
                smtp.Send(email)
            End Using
        End Using
        Return True
    End Function

End Class
