' Registers a new company during installation, first in the local base and then through a remote
' customer-status check, before preparing its files on disk. IncluirEmpresaNoBubble collects the
' form fields into a one-row DataTable and reads configuration keys that the textboxes can
' override. It publishes the remote server settings on the shared Sinc/SincX members, then copies
' the template .mdb and writes a per-company XML configuration from an A3 or A1 template. Any
' failure is wrapped and rethrown to the single outer Catch, which shows it in a MetroMessageBox.
' CheckForInternetConnectionAsync wraps a synchronous connectivity check in an awaitable Boolean
' that becomes False on any exception.
Imports System.IO
Imports Key.BLL
Imports TellaRia
Imports Solar.Core
Imports Solar.Fiscal
Imports Extencoes_Solar.Solar.Extencao.ExtencaoSolar

Partial Public Class frmInstalador
    Inherits MetroFramework.Forms.MetroForm

    ''' <summary>
    ''' The text in this box wins over the stored configuration value whenever the two differ, so it
    ''' sets the remote server address used later in the method.
    ''' </summary>
    Public WithEvents txtIPMysql As Solar.Core.SolarTextBox_

#Region "Novo Rotina de Empresa"
    ''' <summary>
    ''' Async Sub, so callers cannot await it or observe its failures; every exception ends in the
    ''' outer Catch and is shown to the user instead of propagating.
    ''' </summary>
    Public Async Sub IncluirEmpresaNoBubble()
        ''INCLUI SE NÃO COLOCAREMOS OS DADOS DA EMPRESA ACESSO LOCAL
        Dim dt As DataTable
        ' blResult is a form field that holds the outcome of IncluirEmpresaLocal; it is reset
        ' first so a previous run cannot carry over a True.
        blResult = False
        dt = New DataTable
        Try
            ' This table's only use is as the argument to EnviarEmail after the configuration file
            ' is written; column order must match the order of values in Rows.Add below.
            dt.Columns.Add("nome", GetType(String))
            dt.Columns.Add("integrado_join", GetType(Boolean))
            dt.Columns.Add("cnpj_cpf", GetType(String))
            dt.Columns.Add("ativa", GetType(Boolean))
            dt.Columns.Add("cidade", GetType(String))
            dt.Columns.Add("email", GetType(String))
            dt.Columns.Add("telefone", GetType(String))
            dt.Columns.Add("fantasia", GetType(String))
            dt.Rows.Add(
                txtxNome.Text.Trim,
                True,
                txtCNPJ_CPF.Text.Trim,
                True,
                MunicipalityTextBox.Text.Trim,
                txtEmail.Text.Trim,
                txtFone.Text.Trim,
                txtxFant.Text.Trim)

            Try
                ' The address, district, city and ZIP code are passed through PreparaStringNFe
                ' before storage, and only the first character of the tax-regime field is kept,
                ' e.g. "1 - Simples" becomes "1".
                blResult = IncluirEmpresaLocal(txtxNome.Text.Trim, txtxFant.Text.Trim, PreparaStringNFe(Me.txtxEnder.Text.Trim.Trim, True),
                                           PreparaStringNFe(Me.txtxBairro.Text.Trim, True),
                                           PreparaStringNFe(Me.MunicipalityTextBox.Text.Trim, True),
                                           txtUF.Text.Trim,
                                           PreparaStringNFe(Me.txtCEP.Text.Trim, True, True),
                                           txtFone.Text.Trim, txtCNPJ_CPF.Text.Trim, txtxIE.Text.Trim, txtIBGE.Text.Trim,
                                           Extencoes_Solar.Solar.Extencao.ExtencaoSolar.Left(Me.txtxRegApur.Text.Trim, 1),
                                           txtEmail.Text.Trim, 1, 40, Nothing, 1, Nothing)
            Catch ex As Exception
                ' A local insert that throws aborts the whole registration, and the remote check
                ' and file steps never run; a False result is only checked much later, after the
                ' database copy.
                Wait.BLL.Wait.Close()
                Throw New Exception("Falha crítica." & vbCrLf & "Erro na inclusão de sua empresa na base LOCAL." & vbCrLf & ex.Message)
            End Try


            Dim cBuscaChaveBuscarIPMySQLRemoto As New ObterValorChaveConfigBo
            Dim dtTelaChaveSistemaBuscar As New DataTable
            ' Loads the configuration key table once; two DataViews over it then pick single rows
            ' by their CHAVE value.
            dtTelaChaveSistemaBuscar = cBuscaChaveBuscarIPMySQLRemoto.ObterDadosChave("", "")
            cBuscaChaveBuscarIPMySQLRemoto = Nothing

            Dim sCHAVE_ As String
            Dim sPortaMySQL As String = ""
            Dim sIPMySQLRemoto As String = ""

            ' RowFilter uses DataView expression syntax, so CHAVE is compared as a column value;
            ' if no row matches, the variable keeps its empty default.
            sCHAVE_ = "CHAVE = 1209"
            Dim dvsBusca As New DataView(dtTelaChaveSistemaBuscar)
            dvsBusca.RowFilter = sCHAVE_
            If dvsBusca.Count > 0 Then
                sPortaMySQL = dvsBusca(0).Row("Dados").ToString
            End If

            sCHAVE_ = "CHAVE = 1208"
            dvsBusca = New DataView(dtTelaChaveSistemaBuscar)
            dvsBusca.RowFilter = sCHAVE_
            If dvsBusca.Count > 0 Then
                sIPMySQLRemoto = dvsBusca(0).Row("Dados").ToString
            End If

            ' Any difference counts, including an empty textbox: with a stored value "A" and a
            ' blank box, the IP becomes "". Only surrounding spaces are ignored in the comparison.
            If txtIPMysql.Text.Trim <> sIPMySQLRemoto.Trim Then
                '' 08/02/23 só checamos pois podemos ter 2023
                '' 2022 para cliente novos e em manitençao sera validado se este IP Muda
                sIPMySQLRemoto = txtIPMysql.Text.Trim
            End If

            ' The port follows the same rule: a stored "3306" with "3307" typed in the box yields
            ' "3307".
            If txtPortaMysql.Text.Trim <> sPortaMySQL.Trim Then
                sPortaMySQL = txtPortaMysql.Text.Trim
            End If

            ' These shared members of Sinc and SincX carry the chosen server, port, company data
            ' and full key table to code outside this form, so they must be set before the remote
            ' check below.
            Sinc.ipservidorMYSQL = sIPMySQLRemoto
            Sinc.portansql = sPortaMySQL
            SincX.DadosEmpresaLogada = DadosEmpresaLogada
            Sinc.dtConfigGeral = dtTelaChaveSistemaBuscar

            ''05/09/23 LOGICA TEMP POIS PRECISAO TROCAR MYSQL SOLAR
            If txtIPMysql.Text.Trim = sIPMySQLRemoto.Trim Then
                txtIPMysql.Text = sIPMySQLRemoto
            End If

            If txtPortaMysql.Text.Trim = sPortaMySQL.Trim Then
                txtPortaMysql.Text = sPortaMySQL
            End If

            Dim BlMySQL As Boolean = False
            ' The wait indicator stays open across the remote check and the file work; each error
            ' path closes it before throwing.
            Wait.BLL.Wait.Show("Aguarde!!!")
            Try
                VerificacaoClienteService.DadosEmpresaLogada = DadosEmpresaLogada
                ' Exceptions from the remote status check are caught and rethrown with a
                ' connection message; the returned Boolean is not consulted afterwards.
                Dim BlEmpresaParceiraTrue As Boolean = Await VerificacaoClienteService.VerificarStatusCliente(PegaNUmerodeumaString(txtCNPJ_CPF.Text.Trim), "")

            Catch ex As Exception
                Wait.BLL.Wait.Close()
                Throw New Exception("Erro Conexão MYQL" & vbCrLf & "Não conseguimos consultar empresa no MYSQL Remoto" & vbCrLf & ex.Message)
            End Try

            BlMySQL = True

            If BlMySQL Then
                ' The template database must already exist at this fixed path; without it
                ' registration stops with a support message.
                Dim StringArquivoOrigem As String = "C:\JOIN\DEBUG\DADOS\"
                StringArquivoOrigem = StringArquivoOrigem & "BANCO.mdb"
                If Not File.Exists(StringArquivoOrigem) Then
                    Wait.BLL.Wait.Close()
                    Throw New Exception("Contacte o Suporte  (11) 5555-0100 / 9 5555-0101." & vbCrLf & "Impossível prosseguir, pois o arquivo " & vbCrLf & StringArquivoOrigem & vbCrLf & "que é nossa base padrão para iniciar não encontra-se neste caminho.")
                Else
                    Dim StringArquivoDestino As String = StringArquivoOrigem
                    StringArquivoDestino = "C:\JOIN\DADOS\"
                    If Not Directory.Exists(StringArquivoDestino) Then
                        Directory.CreateDirectory(StringArquivoDestino)
                    End If
                    ' The new database name comes from the form, upper-cased with ".MDB" appended,
                    ' e.g. "loja1" becomes "LOJA1.MDB"; an existing file with that name is left
                    ' untouched rather than overwritten.
                    Dim nomeNovoDoBancoDeDados As String = txtNomeDaBasedeDados.Text.Trim.ToUpper
                    nomeNovoDoBancoDeDados = nomeNovoDoBancoDeDados & ".MDB"
                    StringArquivoDestino = StringArquivoDestino & nomeNovoDoBancoDeDados
                    StringArquivoDestino = StringArquivoDestino
                    If Not File.Exists(StringArquivoDestino) Then File.Copy(StringArquivoOrigem, StringArquivoDestino)


                    ' Form-level flag set before the configuration file is written, so it is
                    ' already True even if a later step fails.
                    toCadastrandoADesgracaDeumaEmpresaNOVAMESMO = True
                    Try
                        If blResult Then
                            ' The old configuration is deleted so the writer opened in append mode
                            ' below starts with an empty file instead of adding a second document
                            ' to the old one.
                            If File.Exists("C:\Unimake\UniNFe\" & CompanyCode & "\UniNfeConfig.xml") Then
                                File.Delete("C:\Unimake\UniNFe\" & CompanyCode & "\UniNfeConfig.xml")
                            End If

                            ' The first two characters of the state combo are mapped through
                            ' meuCUF, and the result replaces the state-code placeholder in either
                            ' template.
                            Dim codUF As String = meuCUF(Extencoes_Solar.Solar.Extencao.ExtencaoSolar.Left(StateComboBox.Text.Trim, 2)).ToString
                            Dim SwWriter As StreamWriter
                            ' If the company folder under this path does not exist, the
                            ' constructor throws and the inner Catch reports it with the support
                            ' message.
                            SwWriter = New StreamWriter("C:\Unimake\UniNFe\" & CompanyCode & "\UniNfeConfig.xml", True)
                            Try

                                ' The A3 path edits the arquivocomoA3 field in place. Replace
                                ' matches literal text, so any placeholder whose exact text is
                                ' absent from the template is left unchanged without error.
                                If A3CheckBox.Checked Then

                                    If SERIALCERTIFICADO Is Nothing Then
                                        SERIALCERTIFICADO = ""
                                        If txtCertificadoDigitalThumbPrint.Text = "" Then
                                            txtCertificadoDigitalThumbPrint.Text = ""
                                        End If

                                        If txtCertificadoDigital.Text = "" Then
                                            txtCertificadoDigital.Text = ""
                                        End If
                                    End If

                                    arquivocomoA3 = arquivocomoA3.Replace("<Certificado>CN=EMPRESA EXEMPLO LTDA:12345678000195, OU=VIDEOCONFERENCIA, OU=11111111000111, OU=AC SERASA RFB v5, OU=RFB e-CNPJ A3, OU=Secretaria da Receita Federal do Brasil - RFB, OU=000000000000000, O=ICP-Brasil, L=CIDADE EXEMPLO, S=MT, C=BR</Certificado>", "<Certificado>" & txtCertificadoDigital.Text.Trim & "</Certificado>")
                                    ' Replaces every occurrence of this digit string with
                                    ' CompanyCode, not only the one in the certificate subject,
                                    ' because Replace is global.
                                    arquivocomoA3 = arquivocomoA3.Replace("12345678000195", CompanyCode)
                                    arquivocomoA3 = arquivocomoA3.Replace("<CertificadoSerial>1A2B3C4D5E6F7081</CertificadoSerial>", "<CertificadoSerial>" & SERIALCERTIFICADO.Trim & "</CertificadoSerial>")

                                    ' SecurityElement.Escape turns characters such as & and < in
                                    ' the trade name into XML entities so the element stays
                                    ' well-formed.
                                    arquivocomoA3 = arquivocomoA3.Replace("<Nome>EMPRESAEXEMPLO</Nome>", "<Nome>" & System.Security.SecurityElement.Escape(txtxFant.Text.Trim) & "</Nome>")
                                    arquivocomoA3 = arquivocomoA3.Replace("<UnidadeFederativaCodigo>51</UnidadeFederativaCodigo>", "<UnidadeFederativaCodigo>" & codUF & "</UnidadeFederativaCodigo>")
                                    arquivocomoA3 = arquivocomoA3.Replace("<CertificadoDigitalThumbPrint>A1B2C3D4E5F60718293A4B5C6D7E8F9012345678</CertificadoDigitalThumbPrint>", "<CertificadoDigitalThumbPrint>" & txtCertificadoDigitalThumbPrint.Text.Trim & "</CertificadoDigitalThumbPrint>")
                                    SwWriter.WriteLine(arquivocomoA3)
                                Else
                                    ' When no certificate serial was captured, the PIN and file
                                    ' fields get fixed defaults; those values then flow into
                                    ' CertificadoArquivo and the encrypted CertificadoSenha below.
                                    If SERIALCERTIFICADO Is Nothing Then
                                        SERIALCERTIFICADO = ""
                                        txtCertificadoPIN.Text = "1234"
                                        txtCertificadoArquivo.Text = "SEM ARQUIVO"
                                    End If

                                    arquivocomA1 = "<?xml version=""1.0"" encoding=""UTF-8""?><Empresa xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema""><PastaXmlEnvio>C:\JOIN\FISCAL\98765432000198\ENVIO</PastaXmlEnvio><PastaXmlRetorno>C:\JOIN\FISCAL\98765432000198\RETORNO</PastaXmlRetorno><PastaXmlEnviado>C:\JOIN\FISCAL\98765432000198\ENVIADO</PastaXmlEnviado><PastaXmlErro>C:\JOIN\FISCAL\98765432000198\ERRO</PastaXmlErro><PastaBackup>C:\JOIN\FISCAL\98765432000198\BACKUP</PastaBackup><PastaXmlEmLote>C:\JOIN\FISCAL\98765432000198\ENVIOEMLOTE</PastaXmlEmLote><PastaValidar>C:\JOIN\FISCAL\98765432000198\VALIDAR</PastaValidar><PastaDanfeMon/><PastaDownloadNFeDest>C:\JOIN\FISCAL\98765432000198\DOWNLOADNFE</PastaDownloadNFeDest><CNPJ>98765432000198</CNPJ><Nome>EMPRESA</Nome><UnidadeFederativaCodigo>51</UnidadeFederativaCodigo><AmbienteCodigo>1</AmbienteCodigo><tpEmis>1</tpEmis><UsaCertificado>true</UsaCertificado><CertificadoSerial>0F1E2D3C4B5A6978</CertificadoSerial><CertificadoInstalado>false</CertificadoInstalado><CertificadoArquivo>C:\CERTIFICADOS\CERTIFICADO 1234 .PFX</CertificadoArquivo><CertificadoSenha>SENHA_CRIPTOGRAFADA</CertificadoSenha><CertificadoPIN/><Certificado/><CertificadoDigitalThumbPrint/><GravarRetornoTXTNFe>false</GravarRetornoTXTNFe><DiasLimpeza>5</DiasLimpeza><TempoConsulta>2</TempoConsulta><UsuarioWS/><SenhaWS/><Servico>Todos</Servico><CriaPastasAutomaticamente>true</CriaPastasAutomaticamente><GravarEventosNaPastaEnviadosNFe>false</GravarEventosNaPastaEnviadosNFe><GravarEventosCancelamentoNaPastaEnviadosNFe>false</GravarEventosCancelamentoNaPastaEnviadosNFe><GravarEventosDeTerceiros>false</GravarEventosDeTerceiros><CompactarNfe>false</CompactarNfe><IndSinc>true</IndSinc><PastaExeUniDanfe>C:\UNIMAKE\UNINFE\</PastaExeUniDanfe><PastaConfigUniDanfe/><ConfiguracaoDanfe/><ConfiguracaoCCe/><XMLDanfeMonNFe>false</XMLDanfeMonNFe><XMLDanfeMonProcNFe>false</XMLDanfeMonProcNFe><XMLDanfeMonDenegadaNFe>false</XMLDanfeMonDenegadaNFe><EmailDanfe/><AdicionaEmailDanfe>true</AdicionaEmailDanfe><IdentificadorCSC></IdentificadorCSC><TokenCSC></TokenCSC><diretorioSalvarComo>MA</diretorioSalvarComo><FTPPastaAutorizados/><FTPPastaRetornos/><FTPNomeDoServidor/><FTPNomeDoUsuario/><FTPSenha/><FTPPorta>21</FTPPorta><FTPAtivo>false</FTPAtivo><FTPPassivo>false</FTPPassivo><FTPGravaXMLPastaUnica>false</FTPGravaXMLPastaUnica><UtilizaConversaoCFe>false</UtilizaConversaoCFe><NumeroCaixa>001</NumeroCaixa><RegTribISSQNSAT>MicroEmpresaMunicipal</RegTribISSQNSAT><IndRatISSQNSAT>S</IndRatISSQNSAT><TermicaNFCe>false</TermicaNFCe><IndSincNFCe>true</IndSincNFCe></Empresa>"
                                    ' Every copy of the template CNPJ is swapped for CompanyCode,
                                    ' so all folder paths and the CNPJ element point at this
                                    ' company.
                                    arquivocomA1 = arquivocomA1.Replace("98765432000198", CompanyCode)
                                    arquivocomA1 = arquivocomA1.Replace("<CertificadoArquivo>C:\CERTIFICADOS\CERTIFICADO 1234 .PFX</CertificadoArquivo>", "<CertificadoArquivo>" & txtCertificadoArquivo.Text.Trim & "</CertificadoArquivo>")
                                    arquivocomA1 = arquivocomA1.Replace("<CertificadoSerial>0F1E2D3C4B5A6978</CertificadoSerial>", "<CertificadoSerial>" & SERIALCERTIFICADO.Trim & "</CertificadoSerial>")
                                    ' Unlike the A3 path, the trade name is first passed through
                                    ' UnderlinenoeEspacos and then escaped for XML.
                                    arquivocomA1 = arquivocomA1.Replace("<Nome>EMPRESA</Nome>", "<Nome>" & System.Security.SecurityElement.Escape(UnderlinenoeEspacos(txtxFant.Text.Trim)) & "</Nome>")
                                    arquivocomA1 = arquivocomA1.Replace("<UnidadeFederativaCodigo>51</UnidadeFederativaCodigo>", "<UnidadeFederativaCodigo>" & codUF & "</UnidadeFederativaCodigo>")
                                    ' The stored password is the output of
                                    ' Criptografia.criptografaSenha applied to the PIN textbox,
                                    ' not the raw text.
                                    arquivocomA1 = arquivocomA1.Replace("<CertificadoSenha>SENHA_CRIPTOGRAFADA</CertificadoSenha>", "<CertificadoSenha>" & Criptografia.criptografaSenha(txtCertificadoPIN.Text.Trim) & "</CertificadoSenha>")
                                    SwWriter.WriteLine(arquivocomA1)
                                End If

                                SwWriter.Close()
                            Finally
                                ' Dispose in Finally releases the file handle even when a Replace
                                ' or WriteLine throws before Close is reached.
                                SwWriter.Dispose()
                            End Try
                        Else
                            Wait.BLL.Wait.Close()
                            ' A False result from the local insert is only detected here, after
                            ' the remote check and database copy have already run.
                            Throw New Exception("Contacte o Suporte  (11) 5555-0100 / 9 5555-0101.")
                        End If
                        ' Sends the single-row company table built at the start of the method.
                        EnviarEmail(dt)
                        Try
                            ' Failure to create the desktop shortcut is swallowed so it cannot
                            ' abort an otherwise finished registration.
                            CreateShortcut("Atalho JOIN SISTEMAS", Environment.GetFolderPath(Environment.SpecialFolder.CommonDesktopDirectory), "C:\join\debug\join.exe")
                        Catch ex As Exception

                        End Try
                        ' Calls the save button's handler directly with Nothing for sender and
                        ' event args, so that handler must not depend on them.
                        btnGravar_Click(Nothing, Nothing)
                        frmModalGlobal = New MetroMessageBox("Você precisará recarregar este módulo para continuar.", "Esta janela será fechada.", 6, 0, "", "", False, False, "")
                        frmModalGlobal.ShowDialog()
                        ' After the modal is closed the form disposes itself, so no member of this
                        ' form should be touched after this line.
                        Me.Dispose()
                    Catch ex As Exception
                        Wait.BLL.Wait.Close()
                        ' Any failure in the file, email or save steps is rethrown with the
                        ' support text and the original message appended; the Finally still closes
                        ' the wait indicator.
                        Throw New Exception("Contacte o Suporte  (11) 5555-0100 / 9 5555-0101." & vbCrLf & ex.Message)
                    Finally
                        Wait.BLL.Wait.Close()
                    End Try
                End If
            Else
                Wait.BLL.Wait.Close()
                Throw New Exception("Erro Inesperado, Não conseguimos incluir uma chave de Registro, por favor entre em contato com o Suporte.")
            End If

        Catch ex As Exception
            Wait.BLL.Wait.Close()
            ' Final stop for every thrown error in the method: it shows the message and does not
            ' rethrow.
            frmModalGlobal = New MetroMessageBox("Erro ao Incluir Empresa.", ex.Message, 6, 0, "", "", False, False, "")
            frmModalGlobal.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Turns the synchronous CheckForInternetConnection result into an awaitable Task(Of Boolean);
    ''' Task.Delay(1) gives the method a real await after the check has already run on the caller's
    ''' thread.
    ''' </summary>
    Public Async Function CheckForInternetConnectionAsync() As Task(Of Boolean)
        Dim blConectado As Boolean
        blConectado = False
        Try
            ' 3000 is handed straight to CheckForInternetConnection; any exception from it leaves
            ' the result False.
            blConectado = CheckForInternetConnection(3000)
            Await Task.Delay(1)

        Catch
            blConectado = False
        End Try
        Return blConectado
    End Function


#End Region

End Class
