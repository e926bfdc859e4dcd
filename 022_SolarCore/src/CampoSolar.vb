''' <summary>What SolarTextBox_ and SolarComboBox_ share for CampoSolar.</summary>
Friend Interface ICampoSolar
    Property MEUFocusColor As Color
    Property MEULostFocusColor As Color
    Property MEUPassaFoco As SimNao
    Property PassaFoco As Control
    Property WaterMarkText As String
    Property WaterMarkColor As Color
End Interface

''' <summary>
''' The behaviour of a Solar field: it takes MEUFocusColor as back colour while it has the focus and
''' MEULostFocusColor after; with MEUPassaFoco = Sim the Enter key moves the focus to PassaFoco, or
''' to the next control when PassaFoco is Nothing; while it is empty and without focus it shows
''' WaterMarkText in WaterMarkColor.
''' </summary>
Friend Class CampoSolar

    Private ReadOnly campo As Control
    Private ReadOnly dados As ICampoSolar
    Private ReadOnly vazio As Func(Of Boolean)
    Private focado As Boolean
    Private ReadOnly marca As New Label With {.Dock = DockStyle.Fill, .Visible = False,
        .TextAlign = ContentAlignment.MiddleLeft, .Cursor = Cursors.IBeam}

    Friend Sub New(campo As Control, vazio As Func(Of Boolean))
        Me.campo = campo
        Me.dados = CType(campo, ICampoSolar)
        Me.vazio = vazio
        campo.Controls.Add(marca)
        AddHandler marca.Click, Sub() campo.Focus()
        AddHandler campo.Enter, Sub() Realcar(True, dados.MEUFocusColor)
        AddHandler campo.Leave, Sub() Realcar(False, dados.MEULostFocusColor)
        AddHandler campo.TextChanged, Sub() Atualizar()
        AddHandler campo.HandleCreated, Sub() Atualizar()
        AddHandler campo.KeyDown, AddressOf PassarFoco
    End Sub

    ''' <summary>Shows or hides the watermark after a change of text, focus or watermark.</summary>
    Friend Sub Atualizar()
        marca.Text = dados.WaterMarkText
        marca.ForeColor = dados.WaterMarkColor
        marca.BackColor = campo.BackColor
        marca.Font = campo.Font
        marca.Visible = Not String.IsNullOrEmpty(dados.WaterMarkText) AndAlso Not focado AndAlso vazio()
    End Sub

    Private Sub Realcar(comFoco As Boolean, cor As Color)
        focado = comFoco
        campo.BackColor = cor
        Atualizar()
    End Sub

    Private Sub PassarFoco(sender As Object, e As KeyEventArgs)
        If e.KeyCode <> Keys.Enter OrElse e.Handled OrElse dados.MEUPassaFoco <> SimNao.Sim Then Return
        e.SuppressKeyPress = True
        If dados.PassaFoco IsNot Nothing Then
            dados.PassaFoco.Focus()
        ElseIf campo.Parent IsNot Nothing Then
            campo.Parent.SelectNextControl(campo, True, True, True, True)
        End If
    End Sub

End Class
