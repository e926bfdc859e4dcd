''' <summary>A call made on the window's thread through InvokeIfRequired.</summary>
Public Delegate Sub UiInvoker()

''' <summary>A line for the installer's warning box, written on the window's thread.</summary>
Public Class WarningState
    Public Owner As frmInstalador
    Public Message As String

    Public Sub Write()
        Owner.tb_warnings.AppendText(Message & vbCrLf)
    End Sub
End Class

''' <summary>The progress of the running download, shown on the window's thread.</summary>
Public Class ProgressState
    Public Owner As frmInstalador
    Public Args As Net.DownloadProgressChangedEventArgs

    Public Sub UpdateProgress()
        Owner.pbInstal.Value = Args.ProgressPercentage
    End Sub
End Class

''' <summary>Whether the internet check host answers a ping within Timeout milliseconds.</summary>
Public Class ConnectionProbe
    Public Timeout As Integer = 3000

    Public Function IsReachable() As Boolean
        Return Extencoes_Solar.Solar.Extencao.ExtencaoSolar.Verificar_conexion_a_internet_Ping("", Timeout, Nothing)
    End Function
End Class

''' <summary>The certificate password as UniNFe's configuration keeps it: never as typed.</summary>
Public Class Criptografia
    Public Shared Function criptografaSenha(senha As String) As String
        Return Extencoes_Solar.Solar.Extencao.ExtencaoSolar.EncryptINI(senha, "UniNfeConfig")
    End Function
End Class
