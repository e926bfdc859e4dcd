' Collects a new company's registration data and runs installer steps for it: mailing a new-client
' notice, adding a database connection entry to C:\JOIN\DEBUG\Conexao.xml, and registering the
' company remotely through VerificaCliente. The Shared fields hold company and sync state at class
' level, so any code can read them without a form instance. The instance fields track download
' counters, paths, parsing results and worker status. The two long strings are complete
' fiscal-folder configuration documents, one for an installed A3 certificate and one for a
' file-based A1 certificate. Each operation reports its own failures in a modal dialog.
Imports System.IO
Imports System.Net
Imports System.Net.Mail
Imports System.Data.SqlClient
Imports System.Linq
Imports Key.BLL
Imports Key.Entidades
Imports Cadastro.BLL
Imports Extencoes_Solar.Solar
Imports Extencoes_Solar.Solar.Extencao
Imports Newtonsoft.Json
Imports System.Xml
Imports Compras.BLL
Imports Vendas.BLL
Imports Comandos.BLL
Imports Financeiro
Imports RestSharp
Imports Solar.Core

Partial Public Class frmInstalador
    Inherits MetroFramework.Forms.MetroForm

    ''' <summary>
    ''' Holds the one dialog reference reused by every catch block; each error replaces it with a
    ''' new MetroMessageBox and shows it modally, so only one error dialog is open at a time.
    ''' </summary>
    Dim frmModalGlobal As New Form
    ''' <summary>
    ''' Shared, so this and the flags below have one value per process and keep it after the form
    ''' closes.
    ''' </summary>
    Public Shared oIDdaEmpresaBubble As String = ""
    Public Shared empresa_ativa_app As Boolean = False
    Public Shared valormensal As Double = 0.0
    Public Shared pix As String = ""
    ''' <summary>
    ''' Sync switches for each data area; they all start False and only change when other code sets
    ''' them.
    ''' </summary>
    Public Shared sinc_orcamentos As Boolean = False
    Public Shared sinc_os_pedidos As Boolean = False
    Public Shared sinc_pagar_pagas As Boolean = False
    Public Shared sinc_receber_recebidas As Boolean = False
    Public Shared sinc_produtos As Boolean = False
    Public Shared sinc_fiscal As Boolean = False
    Public Shared sinc_pessoas As Boolean = False
    Public Shared sinc_planodecontas As Boolean = False
    Private temConexaocomInternet As Boolean = False
    Dim total_dl_size As Long = 0
    Dim total_dl As Long = 0
    Dim oDirfile As String = ""
    Dim oFileInstal As String = ""
    Dim oFileAtt As String = ""
    Dim ofileuninfe As String = ""
    ''' <summary>
    ''' Root install folder, the same C:\JOIN tree used by the connection file, the log path and the
    ''' fiscal folder templates.
    ''' </summary>
    Dim oDirfileP As String = "C:\JOIN\"
    ''' <summary>
    ''' Declared WithEvents so that event handlers can attach to the WebClient with Handles clauses.
    ''' </summary>
    Private WithEvents Downloader As New WebClient
    Dim downloads As New Queue(Of String)
    Dim dtResultado As New DataTable
    Dim toCadastrandoADesgracaDeumaEmpresaNOVAMESMO As Boolean = False
    Dim ConsultarCPNJ As New Solar.Core.Consulta.CNPJ.Models.CNPJResult
    Dim blResult As Boolean = False
    ''' <summary>
    ''' A3 template: the certificate is already installed, so it is located by serial and
    ''' thumbprint, and every working folder sits under C:\JOIN\FISCAL\&lt;CNPJ&gt;\.
    ''' </summary>
    Dim arquivocomoA3 As String = "<?xml version=""1.0"" encoding=""UTF-8""?><Empresa xmlns:xsi= ""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd= ""http://www.w3.org/2001/XMLSchema""><PastaXmlEnvio>C:\JOIN\FISCAL\11222333000181\ENVIO</PastaXmlEnvio><PastaXmlRetorno>C:\JOIN\FISCAL\11222333000181\RETORNO</PastaXmlRetorno><PastaXmlEnviado>C:\JOIN\FISCAL\11222333000181\ENVIADO</PastaXmlEnviado><PastaXmlErro>C:\JOIN\FISCAL\11222333000181\ERRO</PastaXmlErro><PastaBackup>C:\JOIN\FISCAL\11222333000181\BACKUP</PastaBackup><PastaXmlEmLote>C:\JOIN\FISCAL\11222333000181\ENVIOEMLOTE</PastaXmlEmLote><PastaValidar>C:\JOIN\FISCAL\11222333000181\VALIDAR</PastaValidar><PastaDanfeMon/><PastaDownloadNFeDest>C:\JOIN\FISCAL\11222333000181\DOWNLOADNFE</PastaDownloadNFeDest><CNPJ>11222333000181</CNPJ><Nome>CLIENTEEXEMPLO</Nome><UnidadeFederativaCodigo>51</UnidadeFederativaCodigo><AmbienteCodigo>1</AmbienteCodigo><tpEmis>1</tpEmis><UsaCertificado>true</UsaCertificado><CertificadoSerial>0123456789ABCDEF</CertificadoSerial><CertificadoInstalado>true</CertificadoInstalado><CertificadoArquivo/><CertificadoPIN/><CertificadoSenha/><Certificado>CN=EMPRESA EXEMPLO LTDA:11222333000181, OU=VIDEOCONFERENCIA, OU=77888999000155, OU=AC SERASA RFB v5, OU=RFB e-CNPJ A3, OU=Secretaria da Receita Federal do Brasil - RFB, OU=000000000000000, O=ICP-Brasil, L=CIDADE EXEMPLO, S=MT, C=BR</Certificado><CertificadoDigitalThumbPrint>0123456789ABCDEF0123456789ABCDEF01234567</CertificadoDigitalThumbPrint><GravarRetornoTXTNFe>false</GravarRetornoTXTNFe><DiasLimpeza>5</DiasLimpeza><TempoConsulta>2</TempoConsulta><UsuarioWS/><SenhaWS/><Servico>Todos</Servico><CriaPastasAutomaticamente>true</CriaPastasAutomaticamente><GravarEventosNaPastaEnviadosNFe>false</GravarEventosNaPastaEnviadosNFe><GravarEventosCancelamentoNaPastaEnviadosNFe>false</GravarEventosCancelamentoNaPastaEnviadosNFe><GravarEventosDeTerceiros>false</GravarEventosDeTerceiros><CompactarNfe>false</CompactarNfe><IndSinc>true</IndSinc><PastaExeUniDanfe>C:\JOIN\FISCAL\11222333000181\ENVIO</PastaExeUniDanfe><PastaConfigUniDanfe/><ConfiguracaoDanfe/><ConfiguracaoCCe/><XMLDanfeMonNFe>false</XMLDanfeMonNFe><XMLDanfeMonProcNFe>false</XMLDanfeMonProcNFe><XMLDanfeMonDenegadaNFe>false</XMLDanfeMonDenegadaNFe><EmailDanfe/><AdicionaEmailDanfe>true</AdicionaEmailDanfe><IdentificadorCSC></IdentificadorCSC><TokenCSC></TokenCSC><diretorioSalvarComo>MA</diretorioSalvarComo><UtilizaConversaoCFe>false</UtilizaConversaoCFe><NumeroCaixa>001</NumeroCaixa><RegTribISSQNSAT>MicroEmpresaMunicipal</RegTribISSQNSAT><IndRatISSQNSAT>S</IndRatISSQNSAT><TermicaNFCe>false</TermicaNFCe></Empresa>"
    ''' <summary>
    ''' A1 template: CertificadoInstalado is false and the certificate is loaded from a PFX file
    ''' with a password, and the document also carries FTP and NFC-e sync settings that the A3
    ''' template lacks.
    ''' </summary>
    Dim arquivocomA1 As String = "<?xml version=""1.0"" encoding=""UTF-8""?><Empresa xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema""><PastaXmlEnvio>C:\JOIN\FISCAL\44555666000172\ENVIO</PastaXmlEnvio><PastaXmlRetorno>C:\JOIN\FISCAL\44555666000172\RETORNO</PastaXmlRetorno><PastaXmlEnviado>C:\JOIN\FISCAL\44555666000172\ENVIADO</PastaXmlEnviado><PastaXmlErro>C:\JOIN\FISCAL\44555666000172\ERRO</PastaXmlErro><PastaBackup>C:\JOIN\FISCAL\44555666000172\BACKUP</PastaBackup><PastaXmlEmLote>C:\JOIN\FISCAL\44555666000172\ENVIOEMLOTE</PastaXmlEmLote><PastaValidar>C:\JOIN\FISCAL\44555666000172\VALIDAR</PastaValidar><PastaDanfeMon/><PastaDownloadNFeDest>C:\JOIN\FISCAL\44555666000172\DOWNLOADNFE</PastaDownloadNFeDest><CNPJ>44555666000172</CNPJ><Nome>SOLAR</Nome><UnidadeFederativaCodigo>51</UnidadeFederativaCodigo><AmbienteCodigo>1</AmbienteCodigo><tpEmis>1</tpEmis><UsaCertificado>true</UsaCertificado><CertificadoSerial>FEDCBA9876543210</CertificadoSerial><CertificadoInstalado>false</CertificadoInstalado><CertificadoArquivo>C:\SOLAR\CERTIFICADO.PFX</CertificadoArquivo><CertificadoSenha>CERT_PASSWORD_PLACEHOLDER</CertificadoSenha><CertificadoPIN/><Certificado/><CertificadoDigitalThumbPrint/><GravarRetornoTXTNFe>false</GravarRetornoTXTNFe><DiasLimpeza>5</DiasLimpeza><TempoConsulta>2</TempoConsulta><UsuarioWS/><SenhaWS/><Servico>Todos</Servico><CriaPastasAutomaticamente>true</CriaPastasAutomaticamente><GravarEventosNaPastaEnviadosNFe>false</GravarEventosNaPastaEnviadosNFe><GravarEventosCancelamentoNaPastaEnviadosNFe>false</GravarEventosCancelamentoNaPastaEnviadosNFe><GravarEventosDeTerceiros>false</GravarEventosDeTerceiros><CompactarNfe>false</CompactarNfe><IndSinc>true</IndSinc><PastaExeUniDanfe>C:\UNIMAKE\UNINFE\</PastaExeUniDanfe><PastaConfigUniDanfe/><ConfiguracaoDanfe/><ConfiguracaoCCe/><XMLDanfeMonNFe>false</XMLDanfeMonNFe><XMLDanfeMonProcNFe>false</XMLDanfeMonProcNFe><XMLDanfeMonDenegadaNFe>false</XMLDanfeMonDenegadaNFe><EmailDanfe/><AdicionaEmailDanfe>true</AdicionaEmailDanfe><IdentificadorCSC></IdentificadorCSC><TokenCSC></TokenCSC><diretorioSalvarComo>MA</diretorioSalvarComo><FTPPastaAutorizados/><FTPPastaRetornos/><FTPNomeDoServidor/><FTPNomeDoUsuario/><FTPSenha/><FTPPorta>21</FTPPorta><FTPAtivo>false</FTPAtivo><FTPPassivo>false</FTPPassivo><FTPGravaXMLPastaUnica>false</FTPGravaXMLPastaUnica><UtilizaConversaoCFe>false</UtilizaConversaoCFe><NumeroCaixa>001</NumeroCaixa><RegTribISSQNSAT>MicroEmpresaMunicipal</RegTribISSQNSAT><IndRatISSQNSAT>S</IndRatISSQNSAT><TermicaNFCe>false</TermicaNFCe><IndSincNFCe>true</IndSincNFCe></Empresa>"
    Dim stxtStringConexao As String = ""
    Dim LogArquivo As String = "C:\Join\Log\LogWeb.txt"
    Public SincX As New TellaRia.Sinc
    ''' <summary>
    ''' Starts True, so the form behaves as a test version until something clears it.
    ''' </summary>
    Public versaoTeste As Boolean = True
    Dim retornoBulk As Boolean = False
    Dim retorno As Boolean = False
    Dim arrumouarquivosUninfe As Boolean = False
    Dim arrumaarquivoconexao As Boolean = False
    Dim arrumadados As Boolean = False
    Dim tenhoArquivoInstalporParametro As Boolean = False
    Dim tonoZIP As Boolean = False
    Dim concluiuworker As Boolean = False
    Dim isss As Integer = 0
    Dim mensagemWorker As String = ""
    Dim _openFileDialog As New OpenFileDialog
    Dim nomearquivo As String = ""
    Dim diretorioJoin As String = ""

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Builds the body from row 0 of dados: the subject followed by columns 0 to 6, one per line.
    ''' The table therefore needs at least one row and seven columns, or the catch shows the
    ''' exception message instead of sending.
    ''' </summary>
    Sub EnviarEmail(dados As DataTable)

        Dim SmtpServer = New SmtpClient()
        Dim mail = New MailMessage()
        Try
            ' Must come before Credentials is assigned, because setting UseDefaultCredentials to
            ' False also clears Credentials and would discard the account set on the next line.
            SmtpServer.UseDefaultCredentials = False
            SmtpServer.Credentials = New Net.NetworkCredential("contato@empresa.example", My.Settings.SmtpSenha)

            SmtpServer.Port = My.Settings.SmtpPorta
            ' The SMTP connection is upgraded to TLS before authenticating, so the configured host
            ' and port must accept STARTTLS.
            SmtpServer.EnableSsl = True
            SmtpServer.Host = My.Settings.SmtpHost

            mail.From = New MailAddress("contato@empresa.example")
            mail.To.Add("novocliente@empresa.example")
            mail.Subject = "NOVO CLIENTE, URGENTE GERE CONTAS A RECEBER PARA QUE ELE TENHA ACESSO AO SISTEMA."
            mail.IsBodyHtml = False

            mail.Body = mail.Subject + vbNewLine & dados.Rows(0).Item(0) & vbNewLine & dados.Rows(0).Item(1) & vbNewLine & dados.Rows(0).Item(2) & vbNewLine & dados.Rows(0).Item(3) & vbNewLine & dados.Rows(0).Item(4) & vbNewLine & dados.Rows(0).Item(5) & vbNewLine & dados.Rows(0).Item(6)

            SmtpServer.Send(mail)
        Catch ex As Exception
            frmModalGlobal = New MetroMessageBox("Erro ao processar o email.", ex.Message, 2)
            frmModalGlobal.ShowDialog()
            ' Leaving from inside the Catch still runs the Finally block, so the message and
            ' client are disposed on both paths.
            Exit Sub
        Finally
            mail.Dispose()
            SmtpServer.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Sends a new-client notice through emailExt with an empty company object and an empty user
    ''' table. The single recipient comes from cbAnexox and the body line is built from the CNPJ,
    ''' name, WhatsApp, email and plan fields.
    ''' </summary>
    Sub EnviarEmailX()
        Dim boolEnviarEmail As Boolean = False
        Try
            Dim cbAnexo As New ToolStripComboBox
            Dim cbAnexox As New ToolStripComboBox
            cbAnexox.Items.Add("contato.empresa@empresa.example")
            Dim objEmpresa As New Key_Empresa
            Dim ObjdtUsuarios As New DataTable
            emailUD = New EmailUnidanfe.BLL.emailExt
            emailUD.DadosEmpresaLogada = objEmpresa
            emailUD.executavelUninfe = ""
            emailUD.Anexo = cbAnexo
            ' IIf picks the plan tag; with optTrial checked the line ends in " - TRIAL 15 DIAS",
            ' and otherwise it ends in " - CLIENTE PADRÃO".
            boolEnviarEmail = emailUD.CriarEmailUnidanfe(ObjdtUsuarios, cbAnexo, cbAnexox, "NOVO CLIENTE", txtCNPJ_CPF.Text.Trim + "-" + txtxNome.Text.Trim + " TELEFONE : " + WhatsAppTextBox.Text.Trim + " ,EMAIL: " + txtEmail.Text.Trim & IIf(optTrial.Checked = True, " - TRIAL 15 DIAS", " - CLIENTE PADRÃO"), ".pdf", False, True)
        Catch ex As Exception
            frmModalGlobal = New MetroMessageBox("Erro ao processar o email.", ex.Message, 2)
            frmModalGlobal.ShowDialog()
        Finally
            ' Cleared in Finally so the field keeps no emailExt instance between calls, whether
            ' the send worked or failed.
            emailUD = Nothing
        End Try

    End Sub
    ''' <summary>
    ''' Adds one connection entry per call. The first call creates Conexao.xml with an active entry
    ''' numbered 1. Later calls read the existing entries back out of the file and rewrite it with
    ''' the new entry appended.
    ''' </summary>
    Private Sub btnGravar_Click(sender As Object, e As EventArgs)
        blResult = False
        Try
            ' Entry for an appended database. For example, a database name of LOJA gives DATA
            ' SOURCE=C:\JOIN\DADOS\LOJA.MDB. The alias is the trade name after
            ' UnderlinenoeEspacos, escaped for XML.
            Dim StringConexao As String = "<Banco><nBanco>2</nBanco><ativo>False</ativo><StringDeConexao>PROVIDER=MICROSOFT.JET.OLEDB.4.0;DATA SOURCE=C:\JOIN\DADOS\" + txtNomeDaBasedeDados.Text.Trim + ".MDB</StringDeConexao><AliasConexao>" + System.Security.SecurityElement.Escape(UnderlinenoeEspacos(txtxFant.Text.Trim)) + "</AliasConexao><Uninfe>C:\UNIMAKE\UNINFE</Uninfe><UF>" + StateComboBox.Text.Trim + "</UF></Banco>"
            ' Runs before the file is touched, so if meuCUF fails on the state text the catch
            ' shows the error and Conexao.xml stays unchanged.
            Dim cUF As String = meuCUF(ExtencaoSolar.Left(StateComboBox.Text.Trim, 2)).ToString
            If File.Exists("C:\JOIN\DEBUG\Conexao.xml") = False Then

                ' The file does not exist here, so append mode simply creates it, and the first
                ' database is written as nBanco 1 with ativo True.
                Dim sw As New StreamWriter("C:\JOIN\DEBUG\Conexao.xml", True)
                sw.WriteLine("<?xml version=""1.0"" encoding=""UTF-8""?><Conexoes><strConectadoEm/><Cfg_Conectar><ConnectionsString><Banco><nBanco>1</nBanco><ativo>True</ativo><StringDeConexao>PROVIDER=MICROSOFT.JET.OLEDB.4.0;DATA SOURCE=C:\JOIN\DADOS\" + txtNomeDaBasedeDados.Text.Trim + ".MDB</StringDeConexao><AliasConexao>" + System.Security.SecurityElement.Escape(UnderlinenoeEspacos(txtxFant.Text.Trim)) + "</AliasConexao><Uninfe>C:\UNIMAKE\UNINFE</Uninfe><UF>" + StateComboBox.Text.Trim + "</UF></Banco></ConnectionsString></Cfg_Conectar></Conexoes>")
                sw.Close()
                sw.Dispose()
            Else
                Dim retorno As String = ""
                Dim listaString As New List(Of String)
                Dim linhas As String
                Using leitura As New StreamReader("C:\JOIN\DEBUG\Conexao.xml")
                    While Not (leitura.EndOfStream)
                        listaString.Add(leitura.ReadLine())
                    End While
                End Using
                linhas = ""
                ' A multi-line file is treated as pretty-printed, and its sixth line (index 5) is
                ' taken as the block of existing Banco entries.
                If listaString.Count > 1 Then
                    linhas = listaString.Item(5)
                Else
                    ' A single-line file is stripped of its declaration and wrapper tags, so only
                    ' the Banco elements are left. For the file written above, only
                    ' "<Banco><nBanco>1</nBanco>…</Banco>" remains.
                    linhas = listaString.Item(0).Replace("<?xml version=""1.0"" encoding=""UTF-8""?>", "")
                    linhas = linhas.Replace("<Conexoes>", "")
                    linhas = linhas.Replace("<strConectadoEm/>", "")
                    linhas = linhas.Replace("<Cfg_Conectar>", "")
                    linhas = linhas.Replace("<ConnectionsString>", "").Replace("</ConnectionsString></Cfg_Conectar></Conexoes>", "")
                End If

                ' Opened without append, so the whole file is replaced by the rebuilt document.
                Using sw As New StreamWriter("C:\JOIN\DEBUG\Conexao.xml")
                    Dim ss As String = linhas
                    ' Existing entries come first and the new one last. No XML declaration or line
                    ' breaks are written, so the file stays on one line and the next call takes
                    ' the single-line branch. The appended entry carries nBanco 2 and ativo False
                    ' whatever entries already exist.
                    ss = "<Conexoes><strConectadoEm/><Cfg_Conectar><ConnectionsString>" + ss + StringConexao + "</ConnectionsString></Cfg_Conectar></Conexoes>"
                    retorno = ss
                    sw.WriteLine(retorno)
                End Using
            End If
        Catch ex As Exception
            frmModalGlobal = New MetroMessageBox("Erro.", ex.Message, 2)
            frmModalGlobal.ShowDialog()
        End Try


    End Sub
    ''' <summary>
    ''' Registers the company on the remote service using the form fields and returns the service's
    ''' Boolean result. It returns False when the call throws, because blResult is reset at the
    ''' start.
    ''' </summary>
    Function IncluirEmpresaOnline2020() As Boolean
        ' These ServicePointManager settings are process-wide, so every later HTTP connection in
        ' the application also uses TLS 1.2.
        Net.ServicePointManager.Expect100Continue = True
        Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        blResult = False
        ' The wait window stays open while the error dialog is shown. It is closed after the Try,
        ' so it closes on both success and failure.
        Wait.BLL.Wait.Show("Aguarde... Conectando com Servidor Remoto...")
        Try

            ' Maps the tax regime selection to a code: index 0 gives 1, index 1 gives 2, and
            ' anything else, including no selection (-1), keeps 3.
            Dim cboEmpresaSimples As Integer = 3
            If txtxRegApur.SelectedIndex = 0 Then
                cboEmpresaSimples = 1
            Else
                If txtxRegApur.SelectedIndex = 1 Then
                    cboEmpresaSimples = 2
                End If
            End If
            aFuncaoChave = New VerificaCliente
            ' Validity period sent to the service: 40 days by default, or 15 when the trial option
            ' is checked.
            Dim diasvalidade As Integer = 40
            If optTrial.Checked = True Then
                diasvalidade = 15
            End If


            ' Both dates use the current culture. GeneralDate sends date and time, while ShortDate
            ' sends the date alone. The literal 1 arguments are passed unchanged on every call.
            blResult = aFuncaoChave.IncluirEmpresa2020(txtxNome.Text.Trim, txtxFant.Text.Trim, txtxEnder.Text.Trim, txtxBairro.Text.Trim, MunicipalityTextBox.Text.Trim, txtUF.Text.Trim, txtCEP.Text.Trim, txtFone.Text.Trim, txtCNPJ_CPF.Text.Trim, txtxIE.Text.Trim, txtIBGE.Text.Trim, cboEmpresaSimples, txtEmail.Text.Trim, 1, diasvalidade, FormatDateTime(DateTime.Now, Microsoft.VisualBasic.DateFormat.GeneralDate), 1, FormatDateTime(DateTime.Now, Microsoft.VisualBasic.DateFormat.ShortDate), LinhaConexao, txtResponsavel.Text.Trim)

        Catch ex As Exception
            frmModalGlobal = New MetroMessageBox("Erro.", ex.Message, 6)
            frmModalGlobal.ShowDialog()
        End Try
        Wait.BLL.Wait.Close()
        Return blResult

    End Function



End Class
