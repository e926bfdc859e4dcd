Namespace My
    ''' <summary>The program's start: it opens the installer window.</summary>
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.TorneLia.frmInstalador
        End Sub
    End Class
End Namespace
