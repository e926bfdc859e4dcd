''' <summary>
''' Asks the user for a value: the title as caption, the text above a box that starts with valor
''' and shows marcaDagua while empty. After ShowDialog, Text holds the value typed when the user
''' chose OK, and is empty when the user cancelled.
''' </summary>
Public Class MetroImputBox
    Inherits Form

    Private ReadOnly caixa As New SolarTextBox_ With {.Width = 320}

    Public Sub New(titulo As String, mensagem As String, valor As String, marcaDagua As String)
        Dim corpo = Dialogo.Montar(Me, titulo)
        corpo.FlowDirection = FlowDirection.TopDown
        corpo.Controls.Add(Dialogo.Texto(mensagem))
        caixa.Text = valor
        caixa.WaterMarkText = marcaDagua
        corpo.Controls.Add(caixa)
        Dialogo.Botoes(Me, DialogResult.OK, "OK", DialogResult.Cancel, "Cancelar")
    End Sub

    Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
        Text = If(DialogResult = DialogResult.OK, caixa.Text, "")
        MyBase.OnFormClosing(e)
    End Sub

End Class
