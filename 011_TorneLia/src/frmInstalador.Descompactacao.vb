' Runs the installer form's install and update steps, and also handles picking the database,
' checking the CNPJ and creating the desktop shortcut. The steps run either on BackgroundWorker1
' or synchronously on the UI thread. Both paths can close running programs, launch setup
' executables and wait for them by polling the process list. They then extract the update zip into
' the extraction folder and delete the zip. Progress text travels through the shared field
' mensagemWorker, which the progress handler or direct txtInfo1 updates display, while the counter
' isss drives the progress bar. concluiuworker is set only when a run finishes without an
' exception, and both completion paths check it before enabling the final button.
Imports System.ComponentModel
Imports System.IO
Imports Comandos.BLL
Imports DFe.Utils
Imports EmailUnidanfe.BLL
Imports Financeiro.BLL
Imports GENERIC.BLL
Imports Ionic.Zip
Imports Key.BLL
Imports Key.Entidades
Imports Microsoft.Win32
Imports TellaRia
Imports Solar.Core
Imports Solar.Fiscal
Imports StringDeConecao
Imports System.Web.Script.Serialization
Imports System.Net.Http
Imports System.Threading

Partial Public Class frmInstalador
    Inherits MetroFramework.Forms.MetroForm

    ''' <summary>
    ''' Runs on the worker thread, so it never touches txtInfo1 directly. It stores text in
    ''' mensagemWorker and calls ReportProgress, and BackgroundWorker1_ProgressChanged shows that
    ''' text on the UI thread. Each report passes isss as the percentage and then increments it.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        ' ReportProgress throws InvalidOperationException while WorkerReportsProgress is False, so
        ' the flag is set before every report call.
        BackgroundWorker1.WorkerReportsProgress = True
        mensagemWorker = "lalala."
        Me.BackgroundWorker1.ReportProgress(isss)
        isss += 1

        Try
            ' Running programs are closed before anything else only when an update is requested
            ' and the update zip is actually present.
            If chkAtualizacao.Checked Then
                If File.Exists($"C:\JOIN\Join.zip") Then
                    mensagemWorker = "Finalizando processos para instalação."
                    BackgroundWorker1.WorkerReportsProgress = True
                    ' The message is passed as user state, but the progress handler reads
                    ' mensagemWorker instead and sets the bar to 0 here.
                    Me.BackgroundWorker1.ReportProgress(0, mensagemWorker)
                    FecharPrograma()
                End If
            End If

            mensagemWorker = "lelele."
            Me.BackgroundWorker1.ReportProgress(isss)
            isss += 1


            ' Helper programs are installed only when their target folder is absent and their
            ' setup file sits in the TEMP subfolder of oDirfileP.
            If Not Directory.Exists($"C:\Unimake") Then


                If File.Exists($"{oDirfileP}TEMP\{ofileuninfe}") Then
                    Process.Start($"{oDirfileP}TEMP\{ofileuninfe}")
                    ' The fixed 8-second pause gives the started setup time to spawn the processes
                    ' that the polling loops below look for.
                    System.Threading.Thread.Sleep(8000)
                    mensagemWorker = "Instalando programas de Apoio Unimake."
                    BackgroundWorker1.WorkerReportsProgress = True
                    Me.BackgroundWorker1.ReportProgress(0, mensagemWorker)
                    Dim piscando As Boolean = False
' Each label takes a fresh process snapshot and jumps back while a match exists. Execution
' therefore waits here until every process whose upper-cased name contains the text has exited.
Piscando1:
                    Dim processes As Process() = Process.GetProcesses()
                    piscando = False
                    For Each proc As Process In processes
                        If proc.ProcessName.ToUpper.Contains("IUNINFE5") Then piscando = True
                    Next
                    If piscando Then GoTo Piscando1

Piscando2:
                    processes = Process.GetProcesses()
                    piscando = False
                    For Each proc As Process In processes
                        If proc.ProcessName.ToUpper.Contains("IUNIDANFE3") Then piscando = True
                    Next
                    If piscando Then GoTo Piscando2


' These two loops repeat the wait with exact-name lookups, so any process with exactly the given
' name must also be gone before continuing.
Piscando2b:
                    processes = Process.GetProcessesByName("iuninfe5")
                    piscando = False
                    For Each proc As Process In processes
                        piscando = True
                    Next
                    If piscando Then GoTo Piscando2b
Piscando2c:
                    processes = Process.GetProcessesByName("iunidanfe3")
                    piscando = False
                    For Each proc As Process In processes
                        piscando = True
                    Next
                    If piscando Then GoTo Piscando2c
                    ' After the waits, any process left with this name is killed rather than
                    ' awaited.
                    processes = Process.GetProcessesByName("Instalador do UNIDANFE (32 bits)")
                    For Each proc As Process In processes
                        proc.Kill()
                    Next
                Else
                End If
            End If

            mensagemWorker = "passei rum 1 unimake."
            Me.BackgroundWorker1.ReportProgress(isss)
            isss += 1

            ' Starts the main installer and blocks until its process disappears, so the extraction
            ' below never runs alongside it.
            If chkInstalador.Checked Then
                If File.Exists($"{oDirfileP}{oFileInstal}") Then
                    Process.Start($"{oDirfileP}{oFileInstal}")
                    System.Threading.Thread.Sleep(5000)
                    mensagemWorker = "Siga as intruções de instalação do instalador e aguarde a finalização."
                    Me.BackgroundWorker1.ReportProgress(isss)
                    isss += 1

' The first pass sets the flag for any name containing the text. The flag then survives only if
' GetProcessesByName finds an exact match, so a process whose longer name merely contains the text
' does not keep the loop waiting.
Piscando3:
                    Dim processes As Process() = Process.GetProcesses()
                    Dim piscando As Boolean = False
                    For Each proc As Process In processes
                        If proc.ProcessName.ToUpper.Contains("JOIN2023") Then piscando = True
                    Next
                    If piscando Then
                        processes = Process.GetProcessesByName("JOIN2023")
                        piscando = False
                        For Each proc As Process In processes
                            piscando = True
                        Next
                    End If
                    If piscando Then GoTo Piscando3

                Else
                End If

            Else
            End If

            ' FecharPrograma is called here before the zip check, again after the message, and
            ' possibly once earlier. Every call happens before the archive is opened.
            If chkAtualizacao.Checked Then
                FecharPrograma()
                If File.Exists($"C:\JOIN\Join.zip") Then
                    mensagemWorker = $"Finalizando.{vbNewLine}Extraindo atualização."
                    BackgroundWorker1.WorkerReportsProgress = True
                    Me.BackgroundWorker1.ReportProgress(isss)
                    isss += 1
                    Dim extraidos As Integer = 0
                    Dim strAtivos As New List(Of String)
                    FecharPrograma()
                    mensagemWorker = "passei rum 1 unimake."
                    Me.BackgroundWorker1.ReportProgress(isss)
                    isss += 1
                    ' Entries go to the extraction folder and replace existing files without
                    ' prompting. A failure on one entry is reported and the loop moves on to the
                    ' next entry.
                    Using zip1 = ZipFile.Read($"C:\JOIN\Join.zip")
                        Dim e1 As ZipEntry
                        For Each e1 In zip1
                            Try
                                Try
                                    e1.Extract($"C:\JOIN\DEBUG\", ExtractExistingFileAction.OverwriteSilently)
                                    ' isss rises by two per extracted entry and by one per failed
                                    ' entry. For example, three successful entries starting from 5
                                    ' report 6, 8 and 10, and leave isss at 11.
                                    isss += 1
                                    mensagemWorker = $"Extraindo : {e1.FileName}"
                                    Me.BackgroundWorker1.ReportProgress(isss)
                                    isss += 1
                                Catch ex As Exception
                                    mensagemWorker = $"Erro ao extrair : {e1.FileName}"
                                    Me.BackgroundWorker1.ReportProgress(isss)
                                    isss += 1
                                End Try
                            Catch ex As Exception
                                mensagemWorker = $"Não extraimos o arquivo porque o Sistema está sendo utilizado. : {e1.FileName}"
                                Me.BackgroundWorker1.ReportProgress(isss)
                                isss += 1
                            End Try
                        Next
                        zip1.Dispose()
                    End Using

                    If strAtivos.Count > 0 Then
                    End If

                    ' A failed delete is ignored, so the zip stays in place and the same update is
                    ' extracted again on the next run with the update box checked.
                    Try
                        File.Delete($"C:\JOIN\Join.zip")
                    Catch ex As Exception

                    End Try
                End If
            End If
            ' Reached only when no exception escaped the steps above.
            ' BackgroundWorker1_RunWorkerCompleted uses this flag to decide whether to offer the
            ' final button.
            concluiuworker = True
        Catch ex As Exception
            ' The exception message replaces the progress text, and concluiuworker is left
            ' unchanged by this path.
            mensagemWorker = $"Tivemos um problema inesperado.{vbNewLine}{ex.Message}"
            BackgroundWorker1.WorkerReportsProgress = True
            Me.BackgroundWorker1.ReportProgress(isss)
            isss += 1
        End Try
    End Sub
    ''' <summary>
    ''' Same sequence as BackgroundWorker1_DoWork, but run on the UI thread. Each txtInfo1 update is
    ''' followed by Refresh so the text repaints while the message loop is blocked, and DoEvents
    ''' lets pending window messages through.
    ''' </summary>
    Private Sub TentarSemSerAssincrono()
        Try
            Application.DoEvents()

            ' Unlike the worker path, programs are closed up front only when the update is
            ' requested without the installer.
            If chkAtualizacao.Checked AndAlso Not chkInstalador.Checked Then
                If File.Exists($"C:\JOIN\Join.zip") Then
                    mensagemWorker = "Finalizando processos para instalação."
                    txtInfo1.Text = mensagemWorker
                    txtInfo1.Refresh()
                    FecharPrograma()
                End If
            End If

            If chkInstalador.Checked Then
                If File.Exists($"{oDirfileP}{oFileInstal}") Then
                    ' The setups run strictly in this order: the main installer first, then the
                    ' runtime, report and helper packages from TEMP. Each is passed 1 as the
                    ' second argument of RunInstallMSI.
                    RunInstallMSI($"{oDirfileP}{oFileInstal}", 1)
                    RunInstallMSI($"{oDirfileP}\TEMP\dotNetFx40_Full_setup.exe", 1)
                    RunInstallMSI($"{oDirfileP}\TEMP\dotNetFx45_Full_setup.exe", 1)
                    RunInstallMSI($"{oDirfileP}\TEMP\NDP40-KB2599651-x86-x64.exe", 1)
                    RunInstallMSI($"{oDirfileP}\TEMP\ndp48-x86-x64-allos-enu.exe", 1)
                    RunInstallMSI($"{oDirfileP}\TEMP\CLIENTE_CR13SP31MSI32_0-10010309.msi", 1)
                    RunInstallMSI($"{oDirfileP}\TEMP\uninfe.exe", 1)
                    System.Threading.Thread.Sleep(5000)
                    mensagemWorker = "Siga as intruções de instalação do instalador e aguarde a finalização."
                    txtInfo1.Text = mensagemWorker
                    txtInfo1.Refresh()


                Else
                End If

            Else
            End If

            If chkAtualizacao.Checked Then
                FecharPrograma()
                If File.Exists($"C:\JOIN\Join.zip") Then
                    mensagemWorker = $"Finalizando.{vbNewLine}Extraindo atualização."
                    txtInfo1.Text = mensagemWorker
                    txtInfo1.Refresh()
                    Dim extraidos As Integer = 0
                    Dim strAtivos As New List(Of String)
                    FecharPrograma()
                    Using zip1 = ZipFile.Read($"C:\JOIN\Join.zip")
                        Dim e1 As ZipEntry
                        For Each e1 In zip1
                            Try
                                Application.DoEvents()
                                ' File.Create replaces an existing file but throws if a subfolder
                                ' in the entry's path does not exist yet, or if the file is
                                ' locked. Either case lands in the inner Catch as an extraction
                                ' error for that entry only.
                                Try
                                    ' Each entry is written as the file the later steps open: C:\JOIN\DEBUG\ and its path with \.
                                    Using destino = File.Create($"C:\JOIN\DEBUG\{e1.FileName.Replace("/", "\")}") : e1.Extract(destino) : End Using
                                    isss += 1
                                    mensagemWorker = $"Extraindo : {e1.FileName}"
                                    txtInfo1.Text = mensagemWorker
                                    txtInfo1.Refresh()
                                Catch ex As Exception
                                    mensagemWorker = $"Erro ao extrair : {e1.FileName}"
                                    txtInfo1.Text = mensagemWorker
                                    txtInfo1.Refresh()
                                End Try
                            Catch ex As Exception
                                mensagemWorker = $"Não extraimos o arquivo porque o Sistema está sendo utilizado. : {e1.FileName}"
                                txtInfo1.Text = mensagemWorker
                                txtInfo1.Refresh()
                            End Try
                        Next
                        zip1.Dispose()
                    End Using

                    If strAtivos.Count > 0 Then
                    End If

                    Try
                        File.Delete($"C:\JOIN\Join.zip")
                    Catch ex As Exception

                    End Try
                End If
            End If
            concluiuworker = True
        Catch ex As Exception
            mensagemWorker = $"Tivemos um problema inesperado.{vbNewLine}{ex.Message}"
            txtInfo1.Text = mensagemWorker
            txtInfo1.Refresh()
        Finally
            If concluiuworker Then
                btnInstalorAtual.Text = $"Pronto.{vbNewLine}Continuando."
                btnInstalorAtual.Refresh()
                If chkMigrando.Checked Then ControlaPanels(2)

                If chkAtualizacao.Checked Then
                    If Not chkMigrando.Checked Then

                        ' The "final" tag marks the button for whatever later reads its Tag.
                        btnInstalorAtual.Tag = "final"
                        btnInstalorAtual.Text = $"Concluído (Clique AQUI){vbNewLine}Finalizamoa a atualização."
                        txtInfo1.Text = btnInstalorAtual.Text
                        btnInstalorAtual.Refresh()
                        btnInstalorAtual.Enabled = True
                    Else
                    End If
                Else
                End If
            Else
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Returns each zip entry's uncompressed bytes keyed by the entry's FileName, and an empty
    ''' dictionary for an archive with no entries. Dictionary.Add throws ArgumentException if two
    ''' entries share a name.
    ''' </summary>
    Public Shared Function Decompress(targFileStream As Stream) As Dictionary(Of String, Byte())
        Dim returnList As New Dictionary(Of String, Byte())
        Using zipArchive = ZipFile.Read(targFileStream)
            Dim entry As ZipEntry
            For Each entry In zipArchive
                Dim uncompressedBytes As New MemoryStream()
                entry.Extract(uncompressedBytes)

                returnList.Add(entry.FileName, uncompressedBytes.ToArray())
            Next
        End Using

        Return returnList
    End Function

    ''' <summary>
    ''' Raised on the UI thread after DoWork returns, so it can update the button directly. It moves
    ''' to panel 2 when migrating, and only offers the final button for a plain update.
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted

        If concluiuworker Then
            btnInstalorAtual.Text = $"Pronto.{vbNewLine}Continuando."
            btnInstalorAtual.Refresh()
            If chkMigrando.Checked Then ControlaPanels(2)

            If chkAtualizacao.Checked Then
                If Not chkMigrando.Checked Then

                    btnInstalorAtual.Tag = "final"
                    btnInstalorAtual.Text = $"Concluído (Clique AQUI){vbNewLine}Finalizamoa a atualização."
                    txtInfo1.Text = btnInstalorAtual.Text
                    btnInstalorAtual.Refresh()
                    btnInstalorAtual.Enabled = True
                Else
                End If
            Else
            End If

        Else
        End If

    End Sub

    Private Sub txtLocalJA_Click(sender As Object, e As EventArgs) Handles txtLocalJA.Click

    End Sub

    ''' <summary>
    ''' Marking every key press as handled keeps typed characters out of the box, so its text comes
    ''' from code rather than the keyboard.
    ''' </summary>
    Private Sub txtLocalJA_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtLocalJA.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Lets the user pick the company database, reads the CNPJ from it, checks that value, and only
    ''' then starts BackgroundWorker2. Any exception, including a cancelled dialog, ends in the
    ''' Catch below, which restores the tile and shows the message.
    ''' </summary>
    Private Sub MetroButton1_Click(sender As Object, e As EventArgs) Handles MetroButton1.Click
        Try
            _folderBrowserDialog.RootFolder = Environment.SpecialFolder.MyComputer
            _folderBrowserDialog.ShowNewFolderButton = True
            _openFileDialog.InitialDirectory = $"C:\SOLAR\"
            pnUninfeFalha.Visible = False
            pnUninfe.Visible = False
            pnDadosFalha.Visible = False
            pnDados.Visible = False
            pnPastasSolarFalha.Visible = False
            pnPastasSolar.Visible = False
            MetroTile1.Text = $"Aguarde...{vbNewLine}Estamos trabalhando."
            MetroTile1.Refresh()
            PictureBox13.Image = My.Resources._78293_water_fills_square_progress_bar
            PictureBox13.Refresh()
            mensagemWorker = "Finalizando processos para instalação."
            MetroTile1.Text = mensagemWorker
            MetroTile1.Refresh()

            _openFileDialog.Title = "Selecione pra mim o banco de dados que a empresa usa."
            ' This replaces the InitialDirectory set above, so the dialog opens in the DADOS
            ' folder under the chosen location.
            _openFileDialog.InitialDirectory = $"{txtLocalJA.Text}\DADOS\"
            _openFileDialog.Filter = "All MDB Files (*.mdb*)|*.mdb*|All MDB files (*.mdb*)|*.mdb*"
            ' FilterIndex is 1-based, so 2 selects the second of the two identical filter entries.
            _openFileDialog.FilterIndex = 2
            _openFileDialog.RestoreDirectory = True

            If _openFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                mensagemWorker = "Movendo pastas e arquivos."
                MetroTile1.Text = mensagemWorker
                MetroTile1.Refresh()

                strFileName = _openFileDialog.FileName
                ' The connection is set up from the chosen file before ConsultaGenerica queries
                ' it.
                VerificaLinhaConexao(strFileName)
                Dim oGeneric As New GENERIC.BLL.ConsultaGenericaBo
                Try
                    ' If the query returns an empty table, Rows(0) throws and the empty Catch
                    ' swallows it. txtCNPJJa then keeps whatever the user typed.
                    Dim dt = oGeneric.ConsultaGenerica($"Select top 1 CGC from KEY_EMPRESA")
                    If dt IsNot Nothing Then
                        txtCNPJJa.Text = dt.Rows(0)("CGC").ToString.Trim
                    End If
                Catch ex As Exception

                End Try
            Else
                Throw New Exception($"Você precisa selecionar o BANCO DE DADOS SOLAR da EMPRESA para prosseguir.")
            End If

            Dim novo1 As String = txtCNPJJa.Text.Trim
            novo1 = Extencoes_Solar.Solar.Extencao.ExtencaoSolar.PegaNUmerodeumaString(novo1)

            If (novo1 = "") Then
                Dim nova As New Form
                nova = New MetroMessageBox("Documento inválido!.", $"Informe um CNPJ ou CNPJ correto antes de recomeçar.", 6, 0, "", "", False, False, "")
                nova.ShowDialog()
                txtCNPJJa.Focus()
                Exit Sub
            End If

            ' Checks by length of the value after PegaNUmerodeumaString. A length of 11 passes
            ' with no check at all. A length of 14 goes through ValidaCNPJ below, and any other
            ' length, such as 9, goes through ValidaCNPJ here.
            If Not novo1.Length = 14 AndAlso Not novo1.Length = 11 Then
                If Not Extencoes_Solar.Solar.Extencao.ExtencaoSolar.ValidaCNPJ(novo1) Then
                    Dim nova As New Form
                    nova = New MetroMessageBox("Documento inválido!.", $"Informe um CNPJ ou CNPJ  correto antes de recomeçar.", 6, 0, "", "", False, False, "")
                    nova.ShowDialog()
                    txtCNPJJa.SelectAll()
                    txtCNPJJa.Focus()
                    Exit Sub
                End If
            End If

            If novo1.Length = 14 Then
                If Not Extencoes_Solar.Solar.Extencao.ExtencaoSolar.ValidaCNPJ(novo1) Then
                    Dim nova As New Form
                    nova = New MetroMessageBox("Documento inválido!.", $"Informe um CNPJ correto antes de recomeçar.", 6, 0, "", "", False, False, "")
                    nova.ShowDialog()
                    txtCNPJJa.SelectAll()
                    txtCNPJJa.Focus()
                    Exit Sub
                End If
            End If

            txtCNPJJa.Text = novo1
            If (Not strFileName = "") Then
                ' RunWorkerAsync throws InvalidOperationException if BackgroundWorker2 is still
                ' busy, and the Catch below then shows that message.
                BackgroundWorker2.RunWorkerAsync()
            End If

        Catch ex As Exception
            MetroTile1.Text = $"Aponte o local da pasta{vbNewLine}do SOLAR"
            MetroTile1.Refresh()
            PictureBox13.Image = My.Resources._93874_workingg
            PictureBox13.Refresh()
            Dim nova As New Form
            nova = New MetroMessageBox("Erro inesperado!.", ex.Message, 6, 0, "", "", False, False, "")
            nova.ShowDialog()
        End Try

    End Sub

    ''' <summary>
    ''' Shows mensagemWorker, not e.UserState, so the text is whatever the field holds when this
    ''' handler runs. A percentage outside the bar's Minimum to Maximum range makes the Value
    ''' assignment throw, and the empty Catch drops it after the text has already been updated.
    ''' </summary>
    Private Sub BackgroundWorker1_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged
        Try
            txtInfo1.Text = mensagemWorker
            txtInfo1.Refresh()
            SecondProgressBar.Value = e.ProgressPercentage
        Catch ex As Exception

        End Try
    End Sub

    Private Sub MetroTile1_Click(sender As Object, e As EventArgs) Handles MetroTile1.Click
        Try
            ' End terminates the application only after the shortcut is created. If CreateShortcut
            ' throws, the empty Catch keeps the form open.
            CreateShortcut("Atalho JOIN SISTEMAS", Environment.GetFolderPath(Environment.SpecialFolder.CommonDesktopDirectory), $"C:\join\debug\join.exe")
            End
        Catch ex As Exception

        End Try
    End Sub

    Private Sub tb_warnings_TextChanged(sender As Object, e As EventArgs) Handles tb_warnings.TextChanged

    End Sub
    Private Sub tb_warnings_Click(sender As Object, e As EventArgs) Handles tb_warnings.Click

    End Sub
    ''' <summary>
    ''' Builds the link path as shortcutPath\shortcutName.lnk, so "Atalho JOIN SISTEMAS" on the
    ''' common desktop becomes that name plus .lnk. The icon always points at the fixed executable,
    ''' whatever target is passed.
    ''' </summary>
    Public Shared Sub CreateShortcut(shortcutName As String, shortcutPath As String, targetFileLocation As String)
        Dim shortcutLocation As String = Path.Combine(shortcutPath, shortcutName & ".lnk")
        Dim shell As IWshRuntimeLibrary.WshShell = New IWshRuntimeLibrary.WshShell()
        Dim shortcut As IWshRuntimeLibrary.IWshShortcut = CType(shell.CreateShortcut(shortcutLocation), IWshRuntimeLibrary.IWshShortcut)

        shortcut.Description = $"Atalho para o programa JOIN SISTEMAS."
        shortcut.IconLocation = $"C:\join\debug\join.exe"
        shortcut.TargetPath = targetFileLocation
        shortcut.Save()

        ' The confirmation dialog is modal, so the caller's End waits until the user closes it.
        Dim nova As New Form
        nova = New MetroMessageBox("Finalizamos o processo!.", $"Talvez seja necessário criar atalhos para os demais usuários do Sistema.", 6, 0, "", "", False, False, "")
        nova.ShowDialog()
    End Sub

    Private Sub txtInfo1_TextChanged(sender As Object, e As EventArgs) Handles txtInfo1.TextChanged

    End Sub
End Class
