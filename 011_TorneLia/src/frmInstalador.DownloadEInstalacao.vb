Imports System.Net
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security
Imports [Shared] = Solar.Core.Shared
Imports System.Web.Script.Serialization
Imports System.ComponentModel
Imports System.IO
Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.Runtime.CompilerServices
Imports Wait.BLL
Imports Extencoes_Solar.Solar.Extencao
Partial Public Class frmInstalador
    Inherits MetroFramework.Forms.MetroForm

    Function ArrumaArquivoUninfe(arquivo As String) As Boolean
        ArrumaArquivoUninfe = False
        Try
            Dim sinput = arquivo
            Dim stream As New FileStream(sinput, FileMode.Open)
            Dim sr As New StreamReader(stream)
            Dim x = sr.ReadToEnd()
            sr.Close()

            Dim stream2 As New FileStream(sinput, FileMode.Create)

            x = x.Replace("SOLAR", "JOIN")

            Dim sw As New StreamWriter(stream2)
            sw.Write(x)
            sw.Flush()
            sw.Close()
            ArrumaArquivoUninfe = True
        Catch ex As Exception

        End Try
    End Function

    Private Sub ChecarrocessosWindows()
        Dim processes As Process() = Process.GetProcesses()
        For Each p In processes
            Dim s As String
            s = p.ProcessName

            If s.ToUpper() = "JOIN" Then
                If Not p.CloseMainWindow() Then
                    p.Kill()
                End If
                p.Close()
            End If

        Next
        Dim apidominio As Process() = Process.GetProcessesByName("Join.exe")

        For Each javaProc As Process In apidominio
            javaProc.Kill()
        Next

        Dim n As Process() = Process.GetProcessesByName("Join")

        For Each p As Process In n
            p.Kill()
        Next



        Dim n2 As Process() = Process.GetProcessesByName("IASD.ASCS.WPF.exe")

        For Each p As Process In n2
            p.Kill()
        Next

        Dim n3 As Process() = Process.GetProcessesByName("IASD.ASCS.WPF")

        For Each p As Process In n3
            p.Kill()
        Next
        Dim n4 As Process() = Process.GetProcessesByName("vshost32")

        For Each p As Process In n4
            p.Kill()
        Next

        Dim n5 As Process() = Process.GetProcessesByName("vshost32.exe")

        For Each p As Process In n5
            p.Kill()
        Next

        Try
            Dim myKillProcess As Process = New Process()

            myKillProcess.StartInfo.FileName = "cmd.exe"
            myKillProcess.StartInfo.UseShellExecute = False
            myKillProcess.StartInfo.Verb = "runas"

            myKillProcess.StartInfo.Arguments = "/c taskkill /f /im join.exe"
            myKillProcess.Start()
            myKillProcess.WaitForExit()

            Dim myKillProcess2 As Process = New Process()

            myKillProcess2.StartInfo.FileName = "cmd.exe"
            myKillProcess2.StartInfo.UseShellExecute = False
            myKillProcess2.StartInfo.Verb = "runas"

            myKillProcess2.StartInfo.Arguments = "/c taskkill /f /im apidominio.exe"
            myKillProcess2.Start()
            myKillProcess2.WaitForExit()


            Dim myKillProcess3 As New Process()
            myKillProcess3.StartInfo.FileName = "cmd.exe"
            myKillProcess3.StartInfo.UseShellExecute = False
            myKillProcess3.StartInfo.Verb = "runas"
            myKillProcess3.StartInfo.Arguments = "/c taskkill /f /im View.Libera.exe"
            myKillProcess3.Start()
            myKillProcess3.WaitForExit()

        Catch ex As Exception

        End Try

    End Sub
    Sub ControlaPanels(qualVisivel As Byte)
        Try

            Select Case qualVisivel
                Case 0
                    pnEstado.Visible = False
                    pnInicio.Visible = True
                    pnConcluido.Visible = False
                    pnMigrando.Visible = False
                    pnNovaEmpresa.Visible = False
                    pnInicio.Location = New Point(23, 61)
                    pnInicio.Size = New Size(560, 315)
                Case 1
                    pnInicio.Visible = False
                    pnConcluido.Visible = True
                    pnConcluido.Width = pnInicio.Width
                    pnConcluido.Height = pnInicio.Height
                    pnConcluido.Location = pnInicio.Location
                    pnMigrando.Visible = False
                    pnNovaEmpresa.Visible = False
                Case 2
                    pnMigrando.Visible = True
                    pnInicio.Visible = False
                    pnConcluido.Visible = False
                    pnMigrando.Width = pnInicio.Width
                    pnMigrando.Height = pnInicio.Height
                    pnMigrando.Location = pnInicio.Location
                    pnNovaEmpresa.Visible = False
                    If Not CompanyCode Is Nothing Then
                        If CompanyCode.Trim <> "" Then
                            txtCNPJJa.Text = CompanyCode
                            txtCNPJJa.Focus()
                        End If
                    End If

                Case 3
                    MunicipalityTextBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    MunicipalityTextBox.AutoCompleteSource = AutoCompleteSource.CustomSource
                    txtCidade.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    txtCidade.AutoCompleteSource = AutoCompleteSource.CustomSource
                    txtUF.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    txtUF.AutoCompleteSource = AutoCompleteSource.CustomSource
                    StateComboBox.Text = "MT"
                    txtUF.Text = StateComboBox.Text
                    CarregaLIstadeCidades()
                    CarregaLIstadeCidades2()
                    CarregaLIstadeEstados()
                    CarregaDadosIBGE("", "", False, Nothing)
                    CarregaDadosIBGE(StateComboBox.Text.Trim, MunicipalityTextBox.Text.Trim, False, Nothing)

                    pnInicio.Visible = False
                    pnNovaEmpresa.Visible = False
                    pnNovaEmpresa.Width = pnInicio.Width
                    pnNovaEmpresa.Height = pnInicio.Height
                    pnNovaEmpresa.Location = pnInicio.Location
                    pnMigrando.Visible = False
                    pnNovaEmpresa.Left = pnInicio.Left
                    pnNovaEmpresa.Top = pnInicio.Top
                    pnEstado.Visible = True
                    pnEstado.Left = pnNovaEmpresa.Left
                    pnEstado.Top = pnNovaEmpresa.Top
                    pnEstado.Width = pnInicio.Width
                    pnEstado.Height = pnInicio.Height
                    pnEstado.Location = pnInicio.Location
                    StateComboBox.Focus()
            End Select

        Catch ex As Exception

        End Try

    End Sub
    Function GetDownloadSize(URL As String) As Long
        ServicePointManager.Expect100Continue = True
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

        Try
            ' Requisição e resposta da internet
            Dim objRq As WebRequest = System.Net.WebRequest.Create(URL)
            objRq.Method = "HEAD"
            ' Pega o tamanho do donwload
            Using objResp As WebResponse = objRq.GetResponse()
                Return objResp.ContentLength
            End Using

        Catch ex As Exception
            'Retorna zeros para o caso de ocorrer algum erro.

        End Try
    End Function
    Private Sub DownloadFile(URL As String)

        ServicePointManager.Expect100Continue = True
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

        Try
            If Downloader.IsBusy Then Throw New Exception("Um download já está em andamento!")
            total_dl_size = GetDownloadSize(URL)
            Try
                Dim endereco As String = Path.GetFileName(URL)

                AppendWarning("Baixando o arquivo :  " + endereco + "...")
                tonoZIP = False
                If endereco.Contains("JOIN.exe") Then
                    oDirfile = "C:\JOIN\"
                    oDirfile = oDirfile & oFileInstal
                ElseIf endereco.Contains("uninfe.exe") Then

                    oDirfile = "C:\JOIN\TEMP\"
                    If System.IO.Directory.Exists(oDirfile) = False Then
                        System.IO.Directory.CreateDirectory(oDirfile)
                    End If

                    oDirfile = oDirfile & ofileuninfe
                ElseIf endereco.Contains("Join.zip") Then
                    oDirfile = "C:\JOIN\"
                    oDirfile = oDirfile & oFileAtt
                    ControlaPanels(1)
                    tonoZIP = True
                End If

                Downloader.DownloadFileAsync(New Uri(URL), oDirfile)
            Catch ex As Exception

            End Try

        Catch ex As Exception
            'manipular erro que signifique que um download já está em andamento
        End Try
    End Sub
    Function Modificado(url As String, desde As DateTime) As Boolean
        ServicePointManager.Expect100Continue = True
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

        Dim request As HttpWebRequest = TryCast(HttpWebRequest.Create(url), HttpWebRequest)
        request.Method = "Head"
        request.AllowAutoRedirect = False
        request.IfModifiedSince = desde

        Try
            Using response As HttpWebResponse = TryCast(request.GetResponse(), HttpWebResponse)
                Return response.StatusCode <> HttpStatusCode.NotModified
            End Using
        Catch ex As WebException When TypeOf ex.Response Is HttpWebResponse AndAlso DirectCast(ex.Response, HttpWebResponse).StatusCode = HttpStatusCode.NotModified
            Return False
        End Try
    End Function

    Private Sub AppendWarning(Text As String)
        Dim estado As New WarningState()
        estado.Owner = Me
        estado.Message = Text
        ServicePointManager.Expect100Continue = True
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

        Try
            Me.InvokeIfRequired(New UiInvoker(AddressOf estado.Write))
        Catch ex As Exception

        End Try

    End Sub


    Private Sub wc_DownloadProgressChanged(sender As Object, e As DownloadProgressChangedEventArgs) Handles Downloader.DownloadProgressChanged
        Dim estado As New ProgressState()
        estado.Owner = Me
        estado.Args = e
        ServicePointManager.Expect100Continue = True
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

        Try
            Me.InvokeIfRequired(New UiInvoker(AddressOf estado.UpdateProgress))
        Catch ex As Exception

        End Try

    End Sub

    Private Sub wc_DownloadFileCompleted(sender As Object, e As System.ComponentModel.AsyncCompletedEventArgs) Handles Downloader.DownloadFileCompleted
        ServicePointManager.Expect100Continue = True
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

        ' A cancelled or failed download stops here, so continuing is not offered on a missing or
        ' partial file.
        If e.Cancelled Then
            Return
        ElseIf e.Error IsNot Nothing Then
            Return
        ElseIf downloads.Count > 0 Then
            DownloadFile(downloads.Dequeue)
            Return
        Else
            AppendWarning("Download completo!")
        End If
        If tonoZIP = True Then
            btnInstalorAtual.Enabled = True
            btnInstalorAtual.Text = "Clique aqui para continuar"
            MetroLabel3.Text = "Arquivos de Instalação e Atualização BAIXADOS"
            MetroLabel3.Refresh()
            btnInstalorAtual.Refresh()

        End If
    End Sub

    Private Sub frmInstalador_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        verificaconexaointernet()
        VerificaLinhaConexao("")
        Try
            argumentos = Environment.GetCommandLineArgs()
            If argumentos.Count < 1 Then

            Else
                If argumentos(1).ToString = "a" Then
                    chkInstalador.Checked = False
                    chkForcar.Checked = False
                    tenhoArquivoInstalporParametro = True
                End If

            End If
        Catch ex As Exception

        End Try

        Try
            oFileInstal = "JOIN.exe"
            oFileAtt = "Join.zip"
            ofileuninfe = "uninfe.exe"
            oDirfile = "C:\JOIN\"
            If System.IO.Directory.Exists(oDirfile) Then

            Else
                System.IO.Directory.CreateDirectory(oDirfile)
                chkInstalador.Checked = True
                chkForcar.Checked = True
            End If

            If File.Exists(oDirfile & oFileInstal) Then
                chkInstalador.Checked = False
                chkForcar.Checked = False
            End If
            If File.Exists(oDirfile & "Join2023.exe") Then
                chkInstalador.Checked = False
                chkForcar.Checked = False
            End If
            If File.Exists(oDirfile & "InstaladorJOIN2024.exe") Then
                chkInstalador.Checked = False
                chkForcar.Checked = False
            End If
            If System.IO.Directory.Exists(oDirfile & "DADOS") Then
                chkInstalador.Checked = False
                chkForcar.Checked = False
            End If
            If System.IO.Directory.Exists(oDirfile & "TEMP") Then
                chkInstalador.Checked = False
                chkForcar.Checked = False
            End If

            ControlaPanels(0)
        Catch ex As Exception

        End Try
        If temConexaocomInternet = True Then
            CheckBox1.Checked = False
        Else
            CheckBox1.Checked = True
        End If

    End Sub
    Public Function AcceptAllCertifications(ByVal sender As Object,
          ByVal certification As X509Certificate, ByVal chain As X509Chain,
          ByVal sslPolicyErrors As SslPolicyErrors) As Boolean
        Return sslPolicyErrors = SslPolicyErrors.None
    End Function
    Private Sub btnIniciar_Click(sender As Object, e As EventArgs) Handles btnIniciar.Click
        ServicePointManager.ServerCertificateValidationCallback = New RemoteCertificateValidationCallback(AddressOf AcceptAllCertifications)

        ServicePointManager.Expect100Continue = True
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

        Try
            If chkAtualizacao.Checked = False Then
                If chkMigrando.Checked Then
                    ControlaPanels(2)
                    Exit Sub
                End If
            End If
            tonoZIP = False
            btnIniciar.Enabled = False
            btnIniciar.Text = "Aguarde... " & vbCrLf & "Efetuando download."
            btnInstalorAtual.Text = "Aguarde.. Fazendo download."
            btnInstalorAtual.Refresh()
            Dim argumentosPA As String = ""
            Try
                If argumentos(1).ToString = "a" Then
                    argumentosPA = argumentos(1).ToString
                End If
            Catch ex As Exception

            End Try
            If argumentosPA.ToString = "a" Then
                chkInstalador.Checked = False
            End If

            If chkInstalador.Checked Then
                If argumentosPA.ToString = "" Then
                    If File.Exists("C" + ":\JOIN\JOIN.exe") Then

                    Else
                        downloads.Enqueue(My.Settings.UrlDownloads & "JOIN.exe")
                    End If
                End If
            End If

            If chkAtualizacao.Checked Then
                downloads.Enqueue(My.Settings.UrlDownloads & "Join.zip")
            Else
                Dim oInfo2 As System.IO.FileInfo
                oInfo2 = New System.IO.FileInfo("C" + ":\Join\Join.zip")

                Try
                    If oInfo2.Length < 110000000 Then
                        downloads.Enqueue(My.Settings.UrlDownloads & "Join.zip")
                        chkAtualizacao.Checked = True
                        ControlaPanels(1)
                        Exit Sub
                    Else
                        If File.Exists("C" + ":\JOIN\Join.zip") Then

                        Else
                            chkAtualizacao.Checked = True
                            downloads.Enqueue(My.Settings.UrlDownloads & "Join.zip")
                            ControlaPanels(1)
                            Exit Sub
                        End If

                    End If
                Catch ex As Exception
                    downloads.Enqueue(My.Settings.UrlDownloads & "Join.zip")
                    chkAtualizacao.Checked = True
                    ControlaPanels(1)
                    Exit Sub
                End Try


                btnInstalorAtual.Enabled = True
                btnInstalorAtual.Text = "Clique aqui para continuar"
                MetroLabel3.Text = "Arquivos de Instalação e Atualização BAIXADOS"
                MetroLabel3.Refresh()
                btnInstalorAtual.Refresh()

            End If

            If downloads.Count > 0 Then
                DownloadFile(downloads.Dequeue())
            Else
                ControlaPanels(1)
            End If
        Catch ex As Exception

        End Try


    End Sub


    Private Sub chkForcar_Click(sender As Object, e As EventArgs) Handles chkForcar.Click
        If chkForcar.Checked = False Then
            chkInstalador.Checked = False
        Else
            chkInstalador.Checked = True
        End If
    End Sub

    Sub FecharPrograma()
        Try
            mensagemWorker = "Finalizando processos para instalação."
            txtInfo1.Text = mensagemWorker
            txtInfo1.Refresh()
            Application.DoEvents()
            Dim processes As Process() = Process.GetProcesses()
            For Each p In processes
                Application.DoEvents()
                Dim s As String
                s = p.ProcessName.ToUpper()

                If s = "JOIN" Then

                    If Not p.CloseMainWindow() Then
                        p.Kill()
                    End If
                    p.Close()

                End If

            Next


            Dim apidominio As Process() = Process.GetProcessesByName("Join.exe")
            For Each javaProc As Process In apidominio
                Application.DoEvents()
                javaProc.Kill()
            Next

        Catch ex As Exception

        End Try

    End Sub
    Private Sub btnInstalorAtual_Click(sender As Object, e As EventArgs) Handles btnInstalorAtual.Click

        If btnInstalorAtual.Tag Is "livre" Then
            btnInstalorAtual.Enabled = False
            btnInstalorAtual.Text = "Aguarde..." & vbCrLf & "Estamos trabalhando."
            btnInstalorAtual.Refresh()
            TentarSemSerAssincrono()
            Return

        ElseIf btnInstalorAtual.Tag Is "final" Then
            Dim eh30dis As Boolean = False
            If File.Exists("C" + ":\JOIN\JOIN.exe") OrElse tenhoArquivoInstalporParametro Then

                If tenhoArquivoInstalporParametro = True Then
                    eh30dis = True
                Else
                    Dim ss = File.GetCreationTime("C" + ":\JOIN\JOIN.exe")
                    ss = FormatDateTime(ss, DateFormat.ShortDate)
                    Dim daysDifference As Long = DateDiff("d", ss, System.DateTime.Now)

                    If daysDifference = 0 Then
                        eh30dis = True
                    End If
                End If


            End If

            Dim eh30dis2 As Boolean = False
            If eh30dis = True Then
                eh30dis2 = True
            End If

            If chkMigrando.Checked = False Then
                If chkInstalador.Checked = True OrElse tenhoArquivoInstalporParametro = True Then
                    ControlaPanels(3)
                    Return
                End If
            End If

            If chkAtualizacao.Checked = True Then
                End
            End If

        End If
    End Sub

    Private Sub tb_warnings_KeyPress(sender As Object, e As KeyPressEventArgs) Handles tb_warnings.KeyPress
        e.Handled = True
    End Sub

    Private Sub txtInfo1_KeyDown(sender As Object, e As KeyEventArgs) Handles txtInfo1.KeyDown
        e.Handled = True
    End Sub

    Private Sub txtInfo1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtInfo1.KeyPress
        e.Handled = True
    End Sub

    Private Sub tb_warnings_KeyDown(sender As Object, e As KeyEventArgs) Handles tb_warnings.KeyDown
        e.Handled = True
    End Sub

    Public Shared Function RunInstallMSI(sMSIPath As String, Optional qualMetodo As Byte = 0) As Boolean
        Try

            If sMSIPath.ToString.Right(3) = "MSI" OrElse sMSIPath.ToString.Right(3) = "msi" OrElse qualMetodo = 0 Then

                Dim myProcess2 As Process = New Process()
                myProcess2.StartInfo.FileName = "msiexec.exe"
                myProcess2.StartInfo.Arguments = String.Format(" /qb /i ""{0}"" ALLUSERS=1", sMSIPath)

                myProcess2.Start()
                myProcess2.WaitForExit()
            Else

                Dim myProcess2 As Process = New Process()
                myProcess2.StartInfo.FileName = sMSIPath
                myProcess2.StartInfo.Arguments = " /qb ALLUSERS=1"
                myProcess2.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
                myProcess2.Start()
                myProcess2.WaitForExit()
            End If
            Return True

        Catch
            ' Something bad happened while launching the installer
            Return False
        End Try
    End Function

    Public Sub Install(filePath As String)

        Try
            Dim installProcess As New Process()
            With installProcess
                .StartInfo.FileName = filePath
                .StartInfo.Arguments = " /qb ALLUSERS=1"
                .EnableRaisingEvents = True
                AddHandler .Exited, AddressOf process_Exited
                .Start()
                .WaitForExit()
            End With
        Catch ex As InvalidOperationException
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, System.Reflection.MethodBase.GetCurrentMethod.Name)

        Catch exp As Exception
            MsgBox(exp.Message, MsgBoxStyle.OkOnly, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    Private Sub process_Exited(sender As [Object], e As EventArgs)

        Dim p As Process = DirectCast(sender, Process)
        If p.ExitCode = 0 Then

        End If

    End Sub

End Class
