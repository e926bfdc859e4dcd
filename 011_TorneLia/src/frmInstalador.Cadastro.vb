' Copies a SOLAR installation into a JOIN folder tree on a background worker and collects company
' registration data on the form. BackgroundWorker2_DoWork copies the chosen database, the fiscal
' and image folders, the certificates and Conexao.xml. It then adjusts the connection and UniNFe
' files, leaving arrumaarquivoconexao and arrumouarquivosUninfe for RunWorkerCompleted, which
' turns them into success or failure panels and runs ArrumarCampos on the copied database. The
' registration handlers validate the CNPJ or CPF, keep it in CompanyCode, try an online lookup to
' fill the address and fall back to the pnComplete panel for manual entry. CompanyCode is shared
' with the logo picker, which names the copied image after it.
Imports System.ComponentModel
Imports System.IO
Imports System.Threading
Imports Extencoes_Solar.Solar.Extencao
Imports Solar.Core
Partial Public Class frmInstalador
    Inherits MetroFramework.Forms.MetroForm

    ''' <summary>
    ''' Runs off the UI thread, so strFileName and txtLocalJA must be set before the worker starts.
    ''' diretorioJoin and nomearquivo are fields so RunWorkerCompleted can reuse them. Most copy
    ''' steps catch and drop their own errors, so a missing source folder or an existing target only
    ''' skips that one step.
    ''' </summary>
    Private Sub BackgroundWorker2_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker2.DoWork
        Try
            ' "SOLAR" is matched whatever its case, so "c:\solar\dados\" gives a JOIN folder too, and
            ' the rest of the path keeps its case. Every "SOLAR" in the path is replaced, not only
            ' the root: C:\SOLAR\DADOS\EMP.MDB gives C:\JOIN\DADOS\.
            diretorioJoin = ExtencaoSolar.PegarPastadeumArquivo_PATH(strFileName)
            diretorioJoin = Replace(diretorioJoin, "SOLAR", "JOIN", Compare:=CompareMethod.Text)
            ' Removing the folder text leaves the bare file name. For C:\SOLAR\DADOS\EMP.MDB that
            ' is EMP.MDB, which is used for the copy target and later for the UniNFe Nome tag.
            nomearquivo = strFileName.Replace(ExtencaoSolar.PegarPastadeumArquivo_PATH(strFileName), "")
            If Not Directory.Exists(diretorioJoin) Then Directory.CreateDirectory(diretorioJoin)
            ' The database is copied only when the JOIN copy is not there yet, so a rerun keeps
            ' the existing JOIN database instead of overwriting it.
            If Not File.Exists(diretorioJoin & nomearquivo) Then
                File.Copy(strFileName, diretorioJoin & nomearquivo)
            End If
            'COPIAR FISCAL
            If Directory.Exists("C:\SOLAR\FISCAL\") Then
                Try
                    ' The True argument overwrites files already in the target. Any failure is
                    ' dropped so that the next copies still run.
                    FileIO.FileSystem.CopyDirectory("C:\SOLAR\FISCAL\", "C:\JOIN\FISCAL\", True)
                Catch ex As Exception

                End Try

            End If
            If Directory.Exists("C:\SOLAR\IMAGENS\") Then
                Try
                    FileIO.FileSystem.CopyDirectory("C:\SOLAR\IMAGENS\", "C:\JOIN\IMAGENS", True)
                Catch ex As Exception

                End Try
            End If

            If Directory.Exists("C:\SOLAR\DEBUG\IMAGENS\") Then
                Try
                    FileIO.FileSystem.CopyDirectory(txtLocalJA.Text & "\DEBUG\IMAGENS", "C:\JOIN\DEBUG\IMAGENS", True)
                Catch ex As Exception

                End Try
            End If

            'NOVA PASTA DO PFX
            Dim arquivosCert() As String = Directory.GetFiles(txtLocalJA.Text, "*pfx")
            ' Each pfx path is upper-cased first so the case-sensitive Replace finds SOLAR in any
            ' casing, and the copy lands under JOIN with an upper-case name. File.Copy does not
            ' overwrite, so a certificate already present makes that copy fail silently and the
            ' old file stays.
            For Each item As String In arquivosCert
                Dim arquivoX = item.ToUpper
                Try
                    File.Copy(arquivoX, arquivoX.Replace("SOLAR", "JOIN"))
                Catch ex As Exception

                End Try
            Next
            If File.Exists("C:\SOLAR\DEBUG\Conexao.xml") Then
                Try
                    ' Deleting first lets File.Copy, which will not overwrite, replace the JOIN
                    ' copy. If C:\JOIN\DEBUG does not exist, the copy fails and is skipped.
                    If File.Exists("C:\JOIN\DEBUG\Conexao.xml") Then
                        File.Delete("C:\JOIN\DEBUG\Conexao.xml")
                    End If
                    File.Copy("C:\SOLAR\DEBUG\Conexao.xml", "C:\JOIN\DEBUG\Conexao.xml")
                Catch ex As Exception

                End Try

            End If
            ' Runs even when the copy above did not happen. Its result becomes the flag
            ' RunWorkerCompleted uses for the SOLAR folders panel.
            If Me.ArrumaArquivoUninfe("C:\JOIN\DEBUG\Conexao.xml") Then
                arrumaarquivoconexao = True
            Else
                arrumaarquivoconexao = False
            End If


            ' Only a UniNFe folder named after the trimmed CNPJ is handled. Without it,
            ' arrumouarquivosUninfe keeps whatever value it held before this run.
            If Directory.Exists("C:\Unimake\UniNFe\" & txtCNPJJa.Text.Trim) Then

                Dim arquivoUninfe As String = "C:\Unimake\UniNFe\" & txtCNPJJa.Text.Trim & "\UniNfeConfig.xml"
                If File.Exists("C:\Unimake\UniNFe\" & txtCNPJJa.Text.Trim & "\UniNfeConfig.xml") Then
                    If ArrumaArquivoUninfe("C:\Unimake\UniNFe\" & txtCNPJJa.Text.Trim & "\UniNfeConfig.xml") Then
                        arrumouarquivosUninfe = True
                    Else
                        arrumouarquivosUninfe = True
                    End If
                Else
                    ' The file is absent on this branch, so the appending writer creates it and
                    ' writes the arquivocomoA3 template once.
                    Dim temppp As New StreamWriter("C:\Unimake\UniNFe\" & txtCNPJJa.Text.Trim & "\UniNfeConfig.xml", True)
                    ' The template's fixed 14-digit CNPJ text is swapped for the typed one. The
                    ' Nome tag gets the database file name without .MDB, so EMP.MDB gives
                    ' <Nome>EMP</Nome>. That Replace is case-sensitive, so emp.mdb would stay
                    ' whole.
                    arquivocomoA3 = arquivocomoA3.Replace("21367540000188", txtCNPJJa.Text.Trim)
                    arquivocomoA3 = arquivocomoA3.Replace("<Nome>MIRAZO</Nome>", "<Nome>" & nomearquivo.Replace(".MDB", "") & "</Nome>")
                    temppp.WriteLine(arquivocomoA3)
                    temppp.Close()
                    temppp.Dispose()
                    If Me.ArrumaArquivoUninfe("C:\Unimake\UniNFe\" & txtCNPJJa.Text.Trim & "\UniNfeConfig.xml") Then
                        arrumouarquivosUninfe = True
                        Dim msg As New Form
                        msg = New MetroMessageBox("Algo não saiu como esperado !.", "Não tinha uma pasta ou arquivo na pasta UNIMAKE nas configurações do sistema então recomendamos que pelo menú principal do sistema aponte os caminhos certos.", 6, 0, "", "", False, False, "")
                        msg.ShowDialog()
                    Else
                        arrumouarquivosUninfe = True
                    End If
                End If

            End If
        Catch ex As Exception
            ' Handed to RunWorkerCompleted as e.Error, so a failed step is not reported as done.
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Runs on the UI thread after DoWork. The panels are set here from the flags the worker left,
    ''' and ArrumarCampos then runs on the copied database. When the worker failed, the error is
    ''' shown and the folder can be pointed at again, as when the file choice fails.
    ''' </summary>
    Private Sub BackgroundWorker2_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker2.RunWorkerCompleted
        If e.Error IsNot Nothing Then
            MetroTile1.Text = $"Aponte o local da pasta{vbNewLine}do SOLAR"
            Dim nova As New MetroMessageBox("Erro inesperado!.", e.Error.Message, 6, 0, "", "", False, False, "")
            nova.ShowDialog()
            Exit Sub
        End If
        metroTile1.Refresh()
        Me.PictureBox13.Image = My.Resources._93874_workingg
        mensagemWorker = "Arrumando campos das tabelas."
        Me.metroTile1.Text = mensagemWorker
        Me.metroTile1.Refresh()
        If arrumaarquivoconexao Then
            pnPastasSolarFalha.Visible = False
            pnPastasSolar.Visible = True
        Else
            pnPastasSolarFalha.Visible = True
            pnPastasSolar.Visible = False
        End If

        If arrumouarquivosUninfe Then
            pnUninfeFalha.Visible = False
            pnUninfe.Visible = True
        Else
            pnUninfeFalha.Visible = True
            pnUninfe.Visible = False
        End If

        ' diretorioJoin and nomearquivo were set by the worker, which got through to its end.
        Me.ArrumarCampos(diretorioJoin & nomearquivo)

        ' arrumadados is read only after ArrumarCampos returns, so these panels show the state
        ' after the table fix-up.
        If arrumadados Then
            pnDadosFalha.Visible = False
            pnDados.Visible = True
        Else
            pnDadosFalha.Visible = True
            pnDados.Visible = False
        End If
        MetroLabel4.Text = "Migração concluída."
        MetroLabel4.Enabled = 1
        metroTile1.Enabled = 1
        metroTile1.Text = "Pronto migração finalizada. " & vbCrLf & "Agora você já pode usar o JOIN"
    End Sub

    Private Sub txtCNPJCadastro_Click(sender As Object, e As EventArgs) Handles txtCNPJ_CPF.Click

    End Sub

    Private Sub pnInicio_Paint(sender As Object, e As PaintEventArgs) Handles pnInicio.Paint

    End Sub

    ''' <summary>
    ''' Validates the document when the CNPJ/CPF box loses focus, checking in order for empty text,
    ''' a length of 11 or 14, then the CPF or CNPJ check. Each failure shows a message, refocuses
    ''' the box and stops. A valid value is written back to the box and kept in CompanyCode for the
    ''' logo picker and MetroTile2.
    ''' </summary>
    Private Sub txtCNPJCadastro_Leave(sender As Object, e As EventArgs) Handles txtCNPJ_CPF.Leave
        Dim cnpj As String
        Dim retorno As Object = Nothing
        Try
            cnpj = txtCNPJ_CPF.Text.Trim
            cnpj = PegaNUmerodeumaString(cnpj)

            If cnpj = "" Then
                Dim msg As New Form
                msg = New MetroMessageBox("Documento inválido!.", "Informe um CNPJ ou CNPJ correto antes de recomeçar.", 6, 0, "", "", False, False, "")
                msg.ShowDialog()
                txtCNPJ_CPF.Focus()
                Exit Sub
            End If
            If cnpj.Length <> 14 AndAlso cnpj.Length <> 11 Then
                Dim msg As New Form
                msg = New MetroMessageBox("Documento inválido!.", "Informe um CNPJ ou CNPJ  correto antes de recomeçar.", 6, 0, "", "", False, False, "")
                msg.ShowDialog()
                txtCNPJ_CPF.SelectAll()
                txtCNPJ_CPF.Focus()
                Exit Sub
            End If
            If cnpj.Length = 14 Then
                If ValidaCNPJ(cnpj) = False Then
                    Dim msg As New Form
                    msg = New MetroMessageBox("Documento inválido!.", "Informe um CNPJ correto antes de recomeçar.", 6, 0, "", "", False, False, "")
                    msg.ShowDialog()
                    txtCNPJ_CPF.SelectAll()
                    txtCNPJ_CPF.Focus()
                    Exit Sub
                End If
            End If
            If cnpj.Length = 11 Then
                If validaCPF(cnpj) = False Then
                    Dim msg As New Form
                    msg = New MetroMessageBox("Documento inválido!.", "Informe um CPF correto antes de recomeçar.", 6, 0, "", "", False, False, "")
                    msg.ShowDialog()
                    txtCNPJ_CPF.SelectAll()
                    txtCNPJ_CPF.Focus()
                    Exit Sub
                End If
            End If
            txtCNPJ_CPF.Text = cnpj
            CompanyCode = cnpj
            Dim achouValido As Boolean = False
            ' After the checks above only 11 or 14 characters remain, so this branch is the CNPJ
            ' case and the Else is the CPF case.
            If txtCNPJ_CPF.Text.Trim.Length >= 14 Then

                ' Without a connection, achouValido stays False and the manual entry panel is
                ' opened further down.
                If temConexaocomInternet Then
                    If txtCNPJ_CPF.Text.Trim.Length > 14 Then
                        txtCNPJ_CPF.Text = PegaNUmerodeumaString(txtCNPJ_CPF.Text.Trim)
                    End If
                    ConsultarCPNJ = Nothing
                    ConsultarCPNJ = New Solar.Core.Consulta.CNPJ.Models.CNPJResult
                    Wait.BLL.Wait.Show("Aguarde... tentando se comunicar com a receita...")
                    ' Makes up to 11 attempts one second apart, so the wait window can stay up for
                    ' about 11 seconds. The loop ends as soon as ConsultarCPNJ.Cnpj is no longer
                    ' Nothing, and retorno then points at ConsultarCPNJ so the fields below read
                    ' from it. DoEvents keeps the form painting while the thread sleeps.
                    For i As Integer = 0 To 10
                        Application.DoEvents()
                        retorno = ConsultarCPNJAsync(txtCNPJ_CPF.Text.Trim)
                        Try
                            If ConsultarCPNJ.Cnpj IsNot Nothing Then
                                achouValido = True
                                retorno = ConsultarCPNJ
                                Exit For
                            End If
                        Catch ex As Exception
                            ' An error here closes the wait window but does not end the loop.
                            Wait.BLL.Wait.Close()
                        End Try


                        Application.DoEvents()
                        Thread.Sleep(1000)
                    Next
                End If
                Wait.BLL.Wait.Close()

                If achouValido Then
                    Me.txtxNome.Text = retorno.Nome.Trim
                    Me.txtxFant.Text = retorno.Fantasia.Trim
                    Dim mystring As String = Me.txtxFant.Text.Trim
                    Dim searchstring As String = ""
                    'RESOLVER O NOME DA BASE DE DADOS AQUI...
                    Try
                        ' The database name is the first word of the trade name, so PADARIA
                        ' CENTRAL gives PADARIA. With no space, IndexOf returns -1, Substring
                        ' throws and the Catch uses the whole name. If C:\JOIN\DADOS\PADARIA.mdb
                        ' already exists, the CNPJ digits are appended to keep the name apart.
                        searchstring = mystring.Substring(0, mystring.IndexOf(" "))
                    Catch ex As Exception
                        searchstring = mystring
                    End Try
                    'UMA CHECADA SE JÁ EXISTE
                    If File.Exists("C:\JOIN\DADOS\" & searchstring & ".mdb") Then searchstring = searchstring & txtCNPJ_CPF.Text.Trim
                    Me.txtNomeDaBasedeDados.Text = searchstring
                    Me.txtResponsavel.Text = searchstring
                    Me.txtxEnder.Text = retorno.Logradouro.Trim
                    Me.txtxBairro.Text = retorno.Bairro.Trim
                    ' The CEP is padded on the right to 8 characters.
                    Me.txtCEP.Text = PegaNUmerodeumaString(retorno.Cep.ToString).PadRight(8)
                    Me.MunicipalityTextBox.Text = retorno.Municipio.Trim
                    Me.txtUF.Text = retorno.Uf.Trim
                    txtCNPJ_CPF.Text = PegaNUmerodeumaString(retorno.Cnpj.Trim.ToString)
                    Me.txtFone.Text = retorno.Telefone.Trim
                    ' Loads the IBGE data for the state and city that were just filled in.
                    CarregaDadosIBGE(Me.txtUF.Text, Me.MunicipalityTextBox.Text, False, Nothing)
                    Wait.BLL.Wait.Close()
                    Exit Sub
                End If
                Wait.BLL.Wait.Close()
                ' When the lookup returns no result, the pnComplete panel opens so the data can be
                ' typed in by hand.
                PictureBox14_Click(Nothing, Nothing)
                txtxNome.Focus()
            Else
                Dim tamanhoText As String = ""
                ' The Integer length is stored in a String and compared with 11 through implicit
                ' conversion.
                tamanhoText = RemoveCe(PegaNUmerodeumaString(txtCNPJ_CPF.Text.Trim)).Length

                If tamanhoText = 11 Then
                    'JA É UM CPF...ATÉ PORQUE NÃO FAZ COMO NAO..
                    retorno = validaCPF(cnpj)
                    If retorno = True Then
                        txtxIE.Focus()
                        Me.txtUF.Text = Me.StateComboBox.Text.Trim
                    End If
                    ' Uses the same naming rule as the CNPJ branch, but only when a trade name has
                    ' already been typed.
                    If Me.txtxFant.Text.Trim <> "" Then
                        Dim mystring As String = Me.txtxFant.Text.Trim
                        Dim searchstring As String = ""
                        'RESOLVER O NOME DA BASE DE DADOS AQUI...
                        Try
                            searchstring = mystring.Substring(0, mystring.IndexOf(" "))
                        Catch ex As Exception
                            searchstring = mystring
                        End Try
                        'UMA CHECADA SE JÁ EXISTE
                        If File.Exists("C:\JOIN\DADOS\" & searchstring & ".mdb") Then searchstring = searchstring & txtCNPJ_CPF.Text.Trim
                        Me.txtNomeDaBasedeDados.Text = searchstring
                        Me.txtResponsavel.Text = searchstring
                    End If
                End If
                Wait.BLL.Wait.Close()
            End If
            ' When neither the lookup nor the user supplied a phone, the WhatsApp number fills the
            ' field.
            If txtFone.Text = "" Then
                txtFone.Text = WhatsAppTextBox.Text.Trim
            End If
        Catch EX As Exception
            Dim msg As New Form
            msg = New MetroMessageBox("Erro inesperado!.", EX.Message, 6, 0, "", "", False, False, "")
            msg.ShowDialog()
        End Try
    End Sub
    Private Sub MetroLabel15_Click(sender As Object, e As EventArgs) Handles MetroLabel15.Click

    End Sub
    ''' <summary>
    ''' Hides the pnComplete panel that PictureBox14_Click shows; 0 converts to False.
    ''' </summary>
    Private Sub picSai_Click(sender As Object, e As EventArgs) Handles ExitPictureBox.Click
        Me.pnComplete.Visible = 0

    End Sub
    ''' <summary>
    ''' Shows pnComplete at a fixed position and size and brings it above the other panels. The CNPJ
    ''' and Enter-key handlers also call it directly with Nothing arguments.
    ''' </summary>
    Private Sub PictureBox14_Click(sender As Object, e As EventArgs) Handles PictureBox14.Click
        Me.pnComplete.Visible = 1
        Me.pnComplete.Location = New System.Drawing.Point(0, 38)
        Me.pnComplete.Size = New System.Drawing.Size(562, 277)
        Me.pnComplete.BringToFront()
    End Sub
    Private Sub txtCidade_TextChanged(sender As Object, e As EventArgs) Handles txtCidade.TextChanged

    End Sub
    Private Sub PictureBox15_Click(sender As Object, e As EventArgs) Handles PictureBox15.Click
        CarregaDadosCertificado()
    End Sub
    Private Sub tztZap_TextChanged(sender As Object, e As EventArgs) Handles WhatsAppTextBox.TextChanged

    End Sub
    Private Sub txtCidade_Leave(sender As Object, e As EventArgs) Handles txtCidade.Leave
        Me.MunicipalityTextBox.Text = Me.txtCidade.Text
    End Sub
    ''' <summary>
    ''' E-mail, city and WhatsApp are all required before the new-company panel opens. The panel
    ''' then takes pnInicio's size and position so it covers it, and a CompanyCode kept from an
    ''' earlier entry is placed back in the CNPJ box.
    ''' </summary>
    Private Sub MetroTile2_Click(sender As Object, e As EventArgs) Handles MetroTile2.Click
        If txtEmail.Text.Trim = "" OrElse txtCidade.Text.Trim = "" OrElse WhatsAppTextBox.Text.Trim = "" Then
            WhatsAppTextBox.Focus()
            frmModalGlobal = New MetroMessageBox("Precisamos desses dados para começar.", "Para melhorar sua experiência com o uso do sistema, precisamos mesmo destes dados para iniciar." & vbCrLf & "Bora preencher ?", 6, 0, "", "", False, False, "")
            frmModalGlobal.ShowDialog()
            Exit Sub
        End If

        pnEstado.Visible = 0
        pnMigrando.Visible = 0
        pnNovaEmpresa.Visible = 1

        pnNovaEmpresa.Width = pnInicio.Width
        pnNovaEmpresa.Height = pnInicio.Height
        pnNovaEmpresa.Location = pnInicio.Location
        pnNovaEmpresa.Left = pnInicio.Left
        pnNovaEmpresa.Top = pnInicio.Top

        If Not CompanyCode Is Nothing Then
            If CompanyCode.Trim <> "" Then
                txtCNPJ_CPF.Text = CompanyCode
                txtCNPJ_CPF.Focus()
            End If
        End If
        txtCNPJ_CPF.Focus()

    End Sub
    Private Sub txtEmail_TextChanged(sender As Object, e As EventArgs) Handles txtEmail.TextChanged

    End Sub
    Private Sub tztZap_Leave(sender As Object, e As EventArgs) Handles WhatsAppTextBox.Leave

    End Sub
    Private Sub txtEmail_Leave(sender As Object, e As EventArgs) Handles txtEmail.Leave

    End Sub
    ''' <summary>
    ''' Enter uses the raw trimmed text, not the digits-only value. For example, 12345678900 takes
    ''' the CPF path, while 123.456.789-00 has 14 characters and only moves focus to the IE box. A
    ''' CPF that fails its check leaves everything as it was.
    ''' </summary>
    Private Sub txtCNPJ_CPF_KeyDown(sender As Object, e As KeyEventArgs) Handles txtCNPJ_CPF.KeyDown
        If (e.KeyCode = Keys.Enter) Then
            Dim CPF As String = txtCNPJ_CPF.Text.Trim
            If CPF.Length = 11 Then
                If validaCPF(CPF) = False Then Exit Sub
                PictureBox14_Click(Nothing, Nothing)
                txtxNome.Focus()
            Else
                txtxIE.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Picks the company logo, copies it to C:\JOIN\Imagens\&lt;CompanyCode&gt;.bmp and records
    ''' that path in logomarca. When no CompanyCode is set, the user is asked for one first. An
    ''' invalid CNPJ or CPF throws, and the empty Catch ends the handler with no message and no
    ''' file.
    ''' </summary>
    Private Sub picFotoX_Click(sender As Object, e As EventArgs) Handles picFoto.Click
        Try
            Dim OpenFileDiar As New OpenFileDialog
            Dim PastaSolar_SOLAR As String = "C:\JOIN"
            OpenFileDiar.Title = "Selecione a imagem."
            OpenFileDiar.InitialDirectory = "c:\"
            OpenFileDiar.Filter = "Bitmap do Windows (BMP) (*.bmp)|*.bmp"
            OpenFileDiar.FilterIndex = 2
            OpenFileDiar.RestoreDirectory = True

            If CompanyCode Is Nothing Then CompanyCode = ""
            If CompanyCode.Trim = "" OrElse CompanyCode Is Nothing Then
                Dim msg As New Form
                msg = New MetroImputBox("Informe o CNPJ ou CPF12345678900 ", " desta EMPRESA.", "", "")
                msg.ShowDialog()
                If msg.Text.Trim <> "" Then
                    CompanyCode = PreparaStringNFe(msg.Text.ToString.Trim, True, True)
                    If CompanyCode.Length = 14 Then
                        If ValidaCNPJ(CompanyCode) = False Then Throw New Exception("CNPJ INVÁLIDO.")
                    ElseIf CompanyCode.Length = 11 Then
                        If validaCPF(CompanyCode) = False Then Throw New Exception("CPF INVÁLIDO.")
                    End If
                End If
            End If
            If OpenFileDiar.ShowDialog <> System.Windows.Forms.DialogResult.Cancel Then
                picFoto.Image = Image.FromFile(OpenFileDiar.FileName)
                ' File.Copy does not overwrite, so an older logo with the same name is deleted
                ' first.
                If File.Exists(PastaSolar_SOLAR & "\Imagens\" & CompanyCode & ".bmp") Then File.Delete(PastaSolar_SOLAR & "\Imagens\" & CompanyCode & ".bmp")
                File.Copy(OpenFileDiar.FileName, PastaSolar_SOLAR & "\Imagens\" & CompanyCode & ".bmp")
                logomarca = PastaSolar_SOLAR & "\Imagens\" & CompanyCode & ".bmp"
            Else
                ' Cancelling the dialog points at the default minhaLogo.bmp instead.
                picFoto.ImageLocation = PastaSolar_SOLAR & "\Imagens\minhaLogo.bmp"
                logomarca = PastaSolar_SOLAR & "\Imagens\minhaLogo.bmp"
            End If
        Catch x As Exception

        End Try
    End Sub
End Class
