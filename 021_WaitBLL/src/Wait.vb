''' <summary>
''' The small "please wait" window shown while a long task runs. Show opens it modeless with the
''' message (or changes the message of the one already open); Close hides it and does nothing when
''' none is shown. Calls from another thread are passed to the thread that made the window.
''' </summary>
Public Class Wait

    Private Shared janela As Form
    Private Shared rotulo As Label

    Public Shared Sub Show(mensagem As String)
        If janela Is Nothing OrElse janela.IsDisposed Then
            janela = New Form With {.Text = "Aguarde", .FormBorderStyle = FormBorderStyle.FixedToolWindow,
                .ControlBox = False, .ShowInTaskbar = False, .TopMost = True,
                .StartPosition = FormStartPosition.CenterScreen, .ClientSize = New Size(360, 90)}
            rotulo = New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter}
            janela.Controls.Add(rotulo)
        End If
        NaJanela(Sub()
                     rotulo.Text = mensagem
                     janela.Show()
                     janela.Refresh()
                 End Sub)
    End Sub

    Public Shared Sub Close()
        If janela Is Nothing OrElse janela.IsDisposed Then Return
        NaJanela(AddressOf janela.Hide)
    End Sub

    Private Shared Sub NaJanela(acao As MethodInvoker)
        If janela.InvokeRequired Then janela.BeginInvoke(acao) Else acao()
    End Sub

End Class
