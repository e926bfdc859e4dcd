''' <summary>
''' The program's message dialog: the title as caption, the text beside an icon for the kind of
''' message, and its buttons. Tipo.ModalQUESTION (5) asks Sim/Não and closes with DialogResult.Yes or
''' DialogResult.No; the other kinds show the message with an OK button (DialogResult.OK).
''' </summary>
Public Class MetroMessageBox
    Inherits Form

    Public Enum Tipo
        ModalINFORMATION = 1
        ModalERROR = 2
        ModalWARNING = 3
        ModalQUESTION = 5
        ModalEXCLAMATION = 6
    End Enum

    ''' <summary>
    ''' The six arguments after tipoModal are reserved: every caller passes 0, "", "", False, False, ""
    ''' and the box shows nothing for them.
    ''' </summary>
    Public Sub New(titulo As String, mensagem As String, tipoModal As Integer,
                   Optional reservado1 As Integer = 0, Optional reservado2 As String = "",
                   Optional reservado3 As String = "", Optional reservado4 As Boolean = False,
                   Optional reservado5 As Boolean = False, Optional reservado6 As String = "")
        Dim icone As Icon
        Select Case CType(tipoModal, Tipo)
            Case Tipo.ModalERROR : icone = SystemIcons.Error
            Case Tipo.ModalWARNING : icone = SystemIcons.Warning
            Case Tipo.ModalQUESTION : icone = SystemIcons.Question
            Case Tipo.ModalEXCLAMATION : icone = SystemIcons.Exclamation
            Case Else : icone = SystemIcons.Information
        End Select
        Dim corpo = Dialogo.Montar(Me, titulo)
        corpo.Controls.Add(New PictureBox With {.Image = icone.ToBitmap(), .SizeMode = PictureBoxSizeMode.AutoSize})
        corpo.Controls.Add(Dialogo.Texto(mensagem))
        If tipoModal = Tipo.ModalQUESTION Then
            Dialogo.Botoes(Me, DialogResult.Yes, "Sim", DialogResult.No, "Não")
        Else
            Dialogo.Botoes(Me, DialogResult.OK, "OK", DialogResult.OK, Nothing)
        End If
    End Sub

End Class
