' Checks the installer form's company fields, prepares the UniNFe support folder and files, and
' supplies helpers for connectivity, the database connection string, IBGE code lookup, city and
' state lists, and certificate selection. primeirasValidacoes runs its checks in a fixed order and
' stops at the first failure; only after every field passes does it touch the disk. Several
' members share form state: frmModalGlobal is reused for every message box, SERIALCERTIFICADO is
' set by CarregaDadosCertificado and read by the PIN check, and LinhaConexao is built by
' VerificaLinhaConexao before CarregaDadosIBGE queries. CompanyCode serves as both the per-company
' folder name and the CNPJ written to UniNfeEmpresa.xml.
Imports System.IO
Imports StringDeConecao
Imports Cadastro.BLL
Imports Key.Entidades
Imports Solar.Core
Imports Extencoes_Solar.Solar.Extencao

Partial Public Class frmInstalador
    Inherits MetroFramework.Forms.MetroForm



    ''' <summary>
    ''' Returns True only when every check passes and both file steps finish. On the first failure
    ''' it shows a modal, focuses that field and returns False, so the order of the If blocks
    ''' decides which problem the user sees first.
    ''' </summary>
    Public Function primeirasValidacoes() As Boolean

        Dim bolRETORNO As Boolean = False
        Try
            ' Because of Trim, text that is only spaces counts as empty. Setting the watermark
            ' gives the now-empty box the hint "Campo Obrigatório".
            If (txtNomeDaBasedeDados.Text.Trim = "") Then
                frmModalGlobal = New MetroMessageBox("Dados Inconsistentes.", "Este campo é obrigatório.", 1, 0, "", "", False, False, "")
                frmModalGlobal.ShowDialog()
                txtNomeDaBasedeDados.Focus()
                txtNomeDaBasedeDados.WaterMarkText = "Campo Obrigatório"
                Return False
            End If

            ' Unlike the other required fields, the CNPJ/CPF box gets focus here but no watermark.
            If (txtCNPJ_CPF.Text.Trim = "") Then
                frmModalGlobal = New MetroMessageBox("Dados Inconsistentes.", "Este campo é obrigatório.", 1, 0, "", "", False, False, "")
                frmModalGlobal.ShowDialog()
                txtCNPJ_CPF.Focus()
                Return False
            End If

            If (txtxNome.Text.Trim = "") Then
                frmModalGlobal = New MetroMessageBox("Dados Inconsistentes.", "Este campo é obrigatório.", 1, 0, "", "", False, False, "")
                frmModalGlobal.ShowDialog()
                txtxNome.Focus()
                txtxNome.WaterMarkText = "Campo Obrigatório"
                Return False
            End If

            If (txtxFant.Text.Trim = "") Then
                frmModalGlobal = New MetroMessageBox("Dados Inconsistentes.", "Este campo é obrigatório.", 1, 0, "", "", False, False, "")
                frmModalGlobal.ShowDialog()
                txtxFant.Focus()
                txtxFant.WaterMarkText = "Campo Obrigatório"
                Return False
            End If

            If (txtxEnder.Text.Trim = "") Then
                frmModalGlobal = New MetroMessageBox("Dados Inconsistentes.", "Este campo é obrigatório.", 1, 0, "", "", False, False, "")
                frmModalGlobal.ShowDialog()
                txtxEnder.Focus()
                txtxEnder.WaterMarkText = "Campo Obrigatório"
                Return False
            End If

            If (MunicipalityTextBox.Text.Trim = "") Then
                frmModalGlobal = New MetroMessageBox("Dados Inconsistentes.", "Este campo é obrigatório.", 1, 0, "", "", False, False, "")
                frmModalGlobal.ShowDialog()
                MunicipalityTextBox.Focus()
                MunicipalityTextBox.WaterMarkText = "Campo Obrigatório"
                Return False
            End If

            If (txtUF.Text.Trim = "") Then
                frmModalGlobal = New MetroMessageBox("Dados Inconsistentes.", "Este campo é obrigatório.", 1, 0, "", "", False, False, "")
                frmModalGlobal.ShowDialog()
                txtUF.Focus()
                txtUF.WaterMarkText = "Campo Obrigatório"
                Return False
            End If

            If (txtCEP.Text.Trim = "") Then
                frmModalGlobal = New MetroMessageBox("Dados Inconsistentes.", "Este campo é obrigatório.", 1, 0, "", "", False, False, "")
                frmModalGlobal.ShowDialog()
                txtCEP.Focus()
                txtCEP.WaterMarkText = "Campo Obrigatório"
                Return False
            End If

            If (txtFone.Text.Trim = "") Then
                frmModalGlobal = New MetroMessageBox("Dados Inconsistentes.", "Este campo é obrigatório.", 1, 0, "", "", False, False, "")
                frmModalGlobal.ShowDialog()
                txtFone.Focus()
                txtFone.WaterMarkText = "Campo Obrigatório"
                Return False
            End If


            If (txtResponsavel.Text.Trim = "") Then
                frmModalGlobal = New MetroMessageBox("Dados Inconsistentes.", "Este campo é obrigatório.", 1, 0, "", "", False, False, "")
                frmModalGlobal.ShowDialog()
                txtResponsavel.Focus()
                txtResponsavel.WaterMarkText = "Campo Obrigatório"
                Return False
            End If

            If (txtxBairro.Text.Trim = "") Then
                frmModalGlobal = New MetroMessageBox("Dados Inconsistentes.", "Este campo é obrigatório.", 1, 0, "", "", False, False, "")
                frmModalGlobal.ShowDialog()
                txtxBairro.Focus()
                txtxBairro.WaterMarkText = "Campo Obrigatório"
                Return False
            End If

            If (txtIBGE.Text.Trim = "") Then
                frmModalGlobal = New MetroMessageBox("Dados Inconsistentes.", "Este campo é obrigatório.", 1, 0, "", "", False, False, "")
                frmModalGlobal.ShowDialog()
                txtIBGE.Focus()
                txtIBGE.WaterMarkText = "Campo Obrigatório"
                Return False
            End If


            If (txtxRegApur.Text.Trim = "") Then
                frmModalGlobal = New MetroMessageBox("Dados Inconsistentes.", "Este campo é obrigatório.", 1, 0, "", "", False, False, "")
                frmModalGlobal.ShowDialog()
                txtxRegApur.Focus()
                txtxRegApur.WaterMarkText = "Campo Obrigatório"
                Return False
            End If


            ' A PIN is required only when A3 is unchecked and CarregaDadosCertificado has stored a
            ' serial. With A3 checked, or with no certificate loaded (SERIALCERTIFICADO is
            ' Nothing), an empty PIN passes.
            If (txtCertificadoPIN.Text.Trim = "") Then
                If Not A3CheckBox.Checked Then
                    If Not SERIALCERTIFICADO Is Nothing Then
                        frmModalGlobal = New MetroMessageBox("Não será possível prosseguir...", "Informe a senha do certificado.", 6, 0, "", "", False, False, "")
                        frmModalGlobal.ShowDialog()
                        txtCertificadoPIN.Focus()
                        Return False
                    End If
                End If

            End If

            ' The path is absolute and ends with a backslash, and every String.Concat below
            ' depends on that separator.
            Dim PastaUNINFe = "C:\Unimake\UniNFe\"

            If Not Directory.Exists(PastaUNINFe) Then
                frmModalGlobal = New MetroMessageBox("Não será possível prosseguir...", String.Concat("Não encontramos o aplicativo de apoio UNINFE instalado no diretório.: ", PastaUNINFe), 6, 0, "", "", False, False, "")
                frmModalGlobal.ShowDialog()
                Return False
            End If


            Dim uninfePresente As Boolean = False
            ' Each returned item is compared with "uninfe.exe" by exact, case-sensitive equality
            ' after Trim, so only an item that equals that bare name sets the flag.
            Dim arquivos = ExtencaoSolar.PegarArquivosdeum_Caminho(".exe", PastaUNINFe)

            ' The loop does not stop early; any single match is enough to set uninfePresente.
            For Each item In arquivos

                If item.Trim = "uninfe.exe" Then
                    uninfePresente = True
                End If

            Next

            If Not uninfePresente Then

                frmModalGlobal = New MetroMessageBox("Informe a pasta antes de seguir.", "Não encontrei o UNINFE, apoio do Solar no diretório informado.", 6, 0, "", "", False, False, "")
                frmModalGlobal.ShowDialog()
                Return False

            End If
            ' fluxonfe.xml is seeded with an empty root element only when it is missing, creating
            ' the company subfolder first if needed; an existing file is left untouched.
            If File.Exists(String.Concat(PastaUNINFe, CompanyCode.Trim(), "\fluxonfe.xml")) = False Then

                If Not Directory.Exists(String.Concat(PastaUNINFe, CompanyCode.Trim())) Then
                    Directory.CreateDirectory(String.Concat(PastaUNINFe, CompanyCode.Trim()))
                End If
                ' Append mode is on, but the file does not exist at this point, so it ends up
                ' holding just the one line.
                Dim objESCRITA_DE_ARQUIVO As StreamWriter = New StreamWriter(String.Concat(PastaUNINFe, CompanyCode.Trim(), "\fluxonfe.xml"), True)
                objESCRITA_DE_ARQUIVO.WriteLine("<DocumentosNFe/>")
                objESCRITA_DE_ARQUIVO.Close()
                objESCRITA_DE_ARQUIVO.Dispose()
            End If

            'VALIDA O ARQUIVO DE INFORMAÇÃO DE EMPRESAS PARA LISTAR NAS TELAS DE CONSULTSA E STATUS DO SERVIÇO//MONITOR.
            Dim caminhoConfiguracao = PastaUNINFe + "UniNfeEmpresa.xml"
            Dim strXmlCompleto = ""


            Dim PossuiEmpresa As Boolean = False
            ' The trimmed CompanyCode is both the subfolder name above and the CNPJ attribute of
            ' the record built below.
            Dim CNPJ = CompanyCode.Trim()
            ' After the upper-casing and UnderlinenoeEspacos, SecurityElement.Escape keeps markup
            ' characters from breaking the file; for example, an "&" in the name is stored as
            ' "&amp;".
            Dim NomeRegistro = System.Security.SecurityElement.Escape(ExtencaoSolar.UnderlinenoeEspacos(txtxFant.Text.Trim().ToUpper()))
            ' Both tests are plain substring searches on the whole file using the trade name in
            ' its stored form, after ToUpper, UnderlinenoeEspacos and XML escaping.
            If IO.File.Exists(caminhoConfiguracao) Then
                strXmlCompleto = ExtencaoSolar.ObterStringdeXML(caminhoConfiguracao)
                ' The CNPJ and the name only have to appear somewhere in the file, not in the same
                ' record, for PossuiEmpresa to become True.
                If strXmlCompleto.Contains(CNPJ) Then
                    If strXmlCompleto.Contains(NomeRegistro) Then
                        PossuiEmpresa = True
                    End If
                End If
            End If
            ' The file is rebuilt: existing records are kept as text, stripped of the wrapper and
            ' declaration, and the new record is appended inside a fresh <Empresa>. When the file
            ' is absent, strXmlCompleto is still "", so the result holds just the new record. A
            ' record with the same CNPJ but a different name is kept, and a second one is added.
            If Not PossuiEmpresa Then
                ' Verifica se o arquivo XML existe
                If IO.File.Exists(caminhoConfiguracao) Then
                    ' Carrega o conteúdo do arquivo XML
                    strXmlCompleto = ExtencaoSolar.ObterStringdeXML(caminhoConfiguracao)
                    ' Remove as tags <Empresa> e </Empresa>
                    strXmlCompleto = strXmlCompleto.Replace("<Empresa>", "").Replace("</Empresa>", "").Replace("<?xml version=""1.0"" encoding=""utf-8""?>", "")
                    ' Only these two exact declaration strings are removed; any other form of
                    ' declaration would stay inside the rebuilt content.
                    strXmlCompleto = strXmlCompleto.Replace("<?xml version=""1.0""?>", "")
                    ' The delete must come before writing, because the writer below opens in
                    ' append mode. Without it, the rebuilt text would be added after the old
                    ' wrapper, giving two <Empresa> roots.
                    IO.File.Delete(caminhoConfiguracao)
                End If
                Dim NovoRegistro As String = ""
                ' Servico is always written as "10". With CNPJ "123" and name "LOJA", the record
                ' reads <Registro CNPJ="123" Servico="10"><Nome>LOJA</Nome></Registro>.
                NovoRegistro = strXmlCompleto + "<Registro CNPJ=""" + CNPJ + """ Servico=""10""><Nome>" + NomeRegistro + "</Nome></Registro>"
                Dim objESCRITA_DE_ARQUIVO3 As StreamWriter = New StreamWriter(caminhoConfiguracao, True)
                objESCRITA_DE_ARQUIVO3.WriteLine("<Empresa>")
                objESCRITA_DE_ARQUIVO3.WriteLine(NovoRegistro)
                objESCRITA_DE_ARQUIVO3.WriteLine("</Empresa>")
                objESCRITA_DE_ARQUIVO3.Close()
                objESCRITA_DE_ARQUIVO3.Dispose()

            End If


            ' This line is reached only after every field check, the UniNFe checks and both file
            ' steps succeed.
            bolRETORNO = True

        Catch ex As Exception
            ' Any exception here, including a failed file write or an unset CompanyCode, is
            ' shown to the user and ends validation as False.
            frmModalGlobal = New MetroMessageBox("Erro Inesperado.", ex.Message, 2, 0, "", "", False, False, "")
            frmModalGlobal.ShowDialog()
            Return False
        End Try


        Return bolRETORNO

    End Function

    ''' <summary>
    ''' The flag is reset to False before the ping, so a failed ping, or an exception that is
    ''' swallowed here, leaves it False.
    ''' </summary>
    Public Sub verificaconexaointernet()

        Try
            temConexaocomInternet = False
            If ExtencaoSolar.Verificar_conexion_a_internet_Ping("", Nothing, Nothing) Then
                temConexaocomInternet = True
            End If
        Catch ex As Exception
            Return
        End Try

    End Sub

    ''' <summary>
    ''' The same timeout bounds both the probe and the wait. If the task has not finished in time,
    ''' AndAlso short-circuits, t.Result is never read, and the result is False while the task goes
    ''' on in the background.
    ''' </summary>
    Public Shared Function CheckForInternetConnection(Optional timeOut As Integer = 3000) As Boolean
        Dim t = CheckForInternetConnectionTask(timeOut)
        Return t.Wait(timeOut) AndAlso t.Result
    End Function

    ''' <summary>
    ''' IsReachable runs on a task started by Task.Factory.StartNew, after the probe is given the
    ''' caller's timeout.
    ''' </summary>
    Public Shared Function CheckForInternetConnectionTask(Optional timeOut As Integer = 3000) As Task(Of Boolean)
        Dim probe As New ConnectionProbe()
        probe.Timeout = timeOut
        Return Task.Factory.StartNew(Of Boolean)(AddressOf probe.IsReachable)
    End Function

    ''' <summary>
    ''' With a path argument, the connection string is always rebuilt from that path. With no
    ''' argument, it is built from the default path only when LinhaConexao is still Nothing;
    ''' otherwise it is left as is. Exceptions are swallowed, and LinhaConexao may already hold the
    ''' new value if ConnectionString throws.
    ''' </summary>
    Public Sub VerificaLinhaConexao(Optional ByVal banco As String = "")
        Try
            Dim strCaminhoBanco As String = "C:\JOIN\DEBUG\DADOS\BANCO.mdb"

            If banco <> "" Then
                strCaminhoBanco = banco
            Else
                ' The empty Then branch means "not built yet": control falls through to build it
                ' from the default path.
                If LinhaConexao Is Nothing Then
                Else
                    Exit Sub
                End If
            End If

            Dim ObjetoConexao As LinhaDeConexao = New LinhaDeConexao()
            LinhaConexao = Provedor + strCaminhoBanco
            ObjetoConexao.ConnectionString(LinhaConexao)


        Catch ex As Exception
            Return
        End Try

    End Sub


    ''' <summary>
    ''' txtIBGE is cleared first so no stale code survives a failed or empty lookup. The guard reads
    ''' txtUF and MunicipalityTextBox, but the query uses the strUF argument together with the
    ''' municipality box text, so callers must pass the state themselves.
    ''' </summary>
    Private Sub CarregaDadosIBGE(Optional ByVal strUF As String = "", Optional ByVal strCidade As String = "", Optional ocultarMensagem As Boolean = False, Optional controle As SolarTextBox_ = Nothing)

        Try
            txtIBGE.Text = ""
            If txtUF.Text.Trim = "" Then Exit Sub
            If MunicipalityTextBox.Text.Trim = "" Then Exit Sub

            Try
                ' With no argument, this builds LinhaConexao only if it is not set yet, so the
                ' business object has a connection string before the query.
                VerificaLinhaConexao()

                ObterDadosCidadesIBGE = New ObterCodigoIBGEBo


                DadosIBGE = ObterDadosCidadesIBGE.ObterCodigoIBGE(strUF.Trim(), MunicipalityTextBox.Text.Trim(), "")

                ' The code goes to controle when one is given, otherwise to txtIBGE. When no data
                ' comes back, txtIBGE stays empty, and primeirasValidacoes will then stop at the
                ' IBGE field.
                If Not DadosIBGE Is Nothing Then
                    If Not controle Is Nothing Then
                        controle.Text = DadosIBGE.CCid.Trim
                    Else
                        txtIBGE.Text = DadosIBGE.CCid.Trim
                    End If


                End If

            Catch ex As ObterCodigoIBGEExceprions


                ' Only the lookup's own exception type gets this fixed message; any other error
                ' reaches the outer catch and shows ex.Message.
                frmModalGlobal = New MetroMessageBox("Erro Dados IBGE!", "Problemas em Carregar Dados do IBGE", 2, 0, "", "", False, False, "")

                frmModalGlobal.ShowDialog()


            End Try

        Catch ex As Exception
            frmModalGlobal = New MetroMessageBox("Erro Dados IBGE!", ex.Message, 2, 0, "", "", False, False, "")

            frmModalGlobal.ShowDialog()

        End Try

    End Sub

    ''' <summary>
    ''' Loads the cities of the state in txtUF into MunicipalityTextBox, and returns silently
    ''' without loading when no state is selected.
    ''' </summary>
    Private Sub CarregaLIstadeCidades()

        Try
            Try
                If txtUF.Text.Trim = "" Then Exit Sub
                ObterRelacaoCidades = New ObterRelacaoCidadesBo
                ObterRelacaoCidades.ObterRelacaoCidades(MunicipalityTextBox, txtUF.Text.Trim())
            Catch ex As ObterRelacaoCidadesExceptions


                frmModalGlobal = New MetroMessageBox("Erro!", "Problemas em Carregar Relação de Cidades", 2, 0, "", "", False, False, "")

                frmModalGlobal.ShowDialog()
            End Try

        Catch ex As Exception
            frmModalGlobal = New MetroMessageBox("Erro Relação de Cidades!", ex.Message, 2, 0, "", "", False, False, "")

            frmModalGlobal.ShowDialog()

        End Try

    End Sub

    ''' <summary>
    ''' Same as CarregaLIstadeCidades, but fills txtCidade instead of MunicipalityTextBox.
    ''' </summary>
    Private Sub CarregaLIstadeCidades2()

        Try
            Try
                If txtUF.Text.Trim = "" Then Exit Sub
                ObterRelacaoCidades = New ObterRelacaoCidadesBo
                ObterRelacaoCidades.ObterRelacaoCidades(txtCidade, txtUF.Text.Trim())
            Catch ex As ObterRelacaoCidadesExceptions


                frmModalGlobal = New MetroMessageBox("Erro!", "Problemas em Carregar Relação de Cidades", 2, 0, "", "", False, False, "")

                frmModalGlobal.ShowDialog()
            End Try

        Catch ex As Exception
            frmModalGlobal = New MetroMessageBox("Erro Relação de Cidades!", ex.Message, 2, 0, "", "", False, False, "")

            frmModalGlobal.ShowDialog()

        End Try

    End Sub

    ''' <summary>
    ''' Fills txtUF with the states through the same cities business object; it has no precondition
    ''' on other fields.
    ''' </summary>
    Private Sub CarregaLIstadeEstados()

        Try
            Try
                ObterRelacaoCidades = New ObterRelacaoCidadesBo
                ObterRelacaoCidades.ObterRelacaoEstados(txtUF)
            Catch ex As ObterRelacaoCidadesExceptions


                frmModalGlobal = New MetroMessageBox("Erro Relação de Cidades!", "Problemas em Carregar Relação de Cidades", 2, 0, "", "", False, False, "")

                frmModalGlobal.ShowDialog()
            End Try

        Catch ex As Exception
            frmModalGlobal = New MetroMessageBox("Erro Relação de Cidades!", ex.Message, 2, 0, "", "", False, False, "")

            frmModalGlobal.ShowDialog()

        End Try

    End Sub
    ''' <summary>
    ''' Reads a certificate from the store and copies its subject, thumbprint and serial into the
    ''' form. If the call returns Nothing, reading SerialNumber throws and the outer catch shows the
    ''' message. For a non-A3 certificate, the user is then asked to pick the .pfx file.
    ''' </summary>
    Private Sub CarregaDadosCertificado()

        Try

            cert = DFe.Utils.CertificadoDigitalUtils.ListareObterDoRepositorio()

            ' Storing SERIALCERTIFICADO here is what makes the PIN mandatory in
            ' primeirasValidacoes for non-A3 certificates.
            If cert.SerialNumber <> "" Then

                txtCertificadoDigital.Text = cert.Subject.Trim
                txtCertificadoDigitalThumbPrint.Text = cert.Thumbprint.Trim
                SERIALCERTIFICADO = cert.SerialNumber.Trim

                If Not A3CheckBox.Checked Then
                    frmModalGlobal = New MetroMessageBox("Informe o Caminho do Arquivo de Certificado Digital.", "Caminho Físico do Certificado.", 6, 0, "", "", False, False, "")
                    frmModalGlobal.ShowDialog()

                    Dim AbrirArquivo As New OpenFileDialog()
                    AbrirArquivo.Title = "Selecione o Arquivo."
                    AbrirArquivo.Filter = "Arquivos de Certificado .PFX (*.pfx)|*.pfx"
                    ' Any result other than Cancel is taken as a selection; cancelling clears the
                    ' stored path.
                    If AbrirArquivo.ShowDialog() <> DialogResult.Cancel Then
                        txtCertificadoArquivo.Text = AbrirArquivo.FileName
                    Else
                        txtCertificadoArquivo.Text = ""
                    End If
                Else
                    txtCertificadoArquivo.Text = ""
                End If
            End If


        Catch ex As Exception
            frmModalGlobal = New MetroMessageBox("Erro Inesperado.", ex.Message, 2, 0, "", "", False, False, "")
            frmModalGlobal.ShowDialog()
        End Try

    End Sub

End Class
