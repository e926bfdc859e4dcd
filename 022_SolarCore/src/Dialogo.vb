''' <summary>The layout that MetroMessageBox and MetroImputBox share.</summary>
Friend Module Dialogo

    ''' <summary>Makes janela a fixed dialog that sizes to its content; returns its content panel.</summary>
    Friend Function Montar(janela As Form, titulo As String) As FlowLayoutPanel
        janela.Text = titulo
        janela.FormBorderStyle = FormBorderStyle.FixedDialog
        janela.StartPosition = FormStartPosition.CenterScreen
        janela.MaximizeBox = False
        janela.MinimizeBox = False
        janela.ShowInTaskbar = False
        janela.AutoSize = True
        janela.AutoSizeMode = AutoSizeMode.GrowAndShrink
        janela.Padding = New Padding(12)
        Dim corpo As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoSize = True}
        janela.Controls.Add(corpo)
        Return corpo
    End Function

    Friend Function Texto(mensagem As String) As Label
        Return New Label With {.Text = mensagem, .AutoSize = True, .MaximumSize = New Size(420, 0),
                               .Margin = New Padding(8)}
    End Function

    ''' <summary>
    ''' Adds the answer buttons at the bottom right: the first answers Enter, the second (left out
    ''' when its text is Nothing) answers Esc, which otherwise gives the first answer too.
    ''' </summary>
    Friend Sub Botoes(janela As Form, primeiro As DialogResult, textoPrimeiro As String,
                      segundo As DialogResult, textoSegundo As String)
        Dim painel As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .AutoSize = True,
                                                .FlowDirection = FlowDirection.RightToLeft}
        Dim aceitar As New Button With {.Text = textoPrimeiro, .DialogResult = primeiro}
        Dim cancelar = aceitar
        If textoSegundo IsNot Nothing Then cancelar = New Button With {.Text = textoSegundo, .DialogResult = segundo}
        painel.Controls.Add(cancelar)
        If cancelar IsNot aceitar Then painel.Controls.Add(aceitar)
        janela.Controls.Add(painel)
        janela.AcceptButton = aceitar
        janela.CancelButton = cancelar
    End Sub

End Module
