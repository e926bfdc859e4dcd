Partial Class frmInstalador
    Inherits MetroFramework.Forms.MetroForm

End Class
