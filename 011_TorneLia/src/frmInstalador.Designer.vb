<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInstalador
    Inherits MetroFramework.Forms.MetroForm

    Private cert As Object
    Private SERIALCERTIFICADO As Object
    Private LinhaConexao As String
    Private ObterDadosCidadesIBGE As Cadastro.BLL.ObterCodigoIBGEBo
    Public DadosIBGE As Key.Entidades.CLI_IBGE
    Private ObterRelacaoCidades As Cadastro.BLL.ObterRelacaoCidadesBo
    Private IncluirKeyEmpresa As Key.BLL.IncluirKey_EmpresaBo
    Private AlterarChaveKeySys As Key.BLL.AlterarValorKey_SysBo
    Private AlterarChaveKeyUsuario As Key.BLL.AlterarCaminhoDadosKey_UsuarioBo
    Private AdicionarCliente As Cadastro.BLL.AdicionarClienteResumidoBo
    Private CompanyCode As String
    Private logomarca As String
    Private aFuncaoChave As VerificaCliente
    Private emailUD As EmailUnidanfe.BLL.emailExt
    Private Const Provedor As String = "PROVIDER=MICROSOFT.JET.OLEDB.4.0;DATA SOURCE="
    Public DadosEmpresaLogada As Key.Entidades.Key_Empresa
    Public desSerealizaEmprea As Empresa.Root
    Public desSerealizaEmprea_Desenvolvedor As Empresa.Root
    Public desSerealizaProduto As TellaRia.Produto.Root
    Public desSerealizaAreceber As TellaRia.ContasAreceber.Root
    Public desSerealizaRecebidas As TellaRia.ContasRecebidas.Root
    Public desSerealizaPessoas As TellaRia.Pessoas.Root
    Public desSerealizaPlanodeContas As TellaRia.PlanodeContas.Root
    Public Shared verificaEmpresaExiste As Object
    Public Shared atualizar_dados_empresa As Boolean
    Public Shared versao_app_Desenvolvedor As String
    Private argumentos As String()
    Private strFileName As String

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents pbInstal As MetroFramework.Controls.MetroProgressBar
    Friend WithEvents MetroLabel1 As MetroFramework.Controls.MetroLabel
    Friend WithEvents btnIniciar As MetroFramework.Controls.MetroTile
    Friend WithEvents pnInicio As System.Windows.Forms.Panel
    Friend WithEvents tb_warnings As System.Windows.Forms.TextBox
    Friend WithEvents MetroLabel2 As MetroFramework.Controls.MetroLabel
    Friend WithEvents chkInstalador As MetroFramework.Controls.MetroCheckBox
    Friend WithEvents chkAtualizacao As MetroFramework.Controls.MetroCheckBox
    Friend WithEvents chkForcar As MetroFramework.Controls.MetroCheckBox
    Friend WithEvents MetroToolTip1 As MetroFramework.Components.MetroToolTip
    Friend WithEvents pnConcluido As System.Windows.Forms.Panel
    Friend WithEvents MetroLabel3 As MetroFramework.Controls.MetroLabel
    Friend WithEvents btnInstalorAtual As MetroFramework.Controls.MetroTile
    Friend WithEvents txtInfo1 As System.Windows.Forms.TextBox
    Friend WithEvents chkMigrando As MetroFramework.Controls.MetroCheckBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents pnMigrando As System.Windows.Forms.Panel
    Friend WithEvents MetroLabel4 As MetroFramework.Controls.MetroLabel
    Friend WithEvents MetroLabel5 As MetroFramework.Controls.MetroLabel
    Friend WithEvents txtCNPJJa As MetroFramework.Controls.MetroTextBox
    Friend WithEvents txtLocalJA As MetroFramework.Controls.MetroTextBox
    Friend WithEvents MetroButton1 As MetroFramework.Controls.MetroButton
    Friend WithEvents _folderBrowserDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents pnUninfe As System.Windows.Forms.Panel
    Friend WithEvents PictureBox7 As System.Windows.Forms.PictureBox
    Friend WithEvents MetroLabel6 As MetroFramework.Controls.MetroLabel
    Friend WithEvents pnUninfeFalha As System.Windows.Forms.Panel
    Friend WithEvents PictureBox8 As System.Windows.Forms.PictureBox
    Friend WithEvents MetroLabel7 As MetroFramework.Controls.MetroLabel
    Friend WithEvents pnDadosFalha As System.Windows.Forms.Panel
    Friend WithEvents PictureBox9 As System.Windows.Forms.PictureBox
    Friend WithEvents MetroLabel8 As MetroFramework.Controls.MetroLabel
    Friend WithEvents pnDados As System.Windows.Forms.Panel
    Friend WithEvents PictureBox10 As System.Windows.Forms.PictureBox
    Friend WithEvents MetroLabel9 As MetroFramework.Controls.MetroLabel
    Friend WithEvents pnPastasSolarFalha As System.Windows.Forms.Panel
    Friend WithEvents PictureBox11 As System.Windows.Forms.PictureBox
    Friend WithEvents MetroLabel10 As MetroFramework.Controls.MetroLabel
    Friend WithEvents pnPastasSolar As System.Windows.Forms.Panel
    Friend WithEvents PictureBox12 As System.Windows.Forms.PictureBox
    Friend WithEvents MetroLabel11 As MetroFramework.Controls.MetroLabel
    Friend WithEvents PictureBox13 As System.Windows.Forms.PictureBox
    Friend WithEvents MetroTile1 As MetroFramework.Controls.MetroTile
    Friend WithEvents MetroLabel12 As MetroFramework.Controls.MetroLabel
    Friend WithEvents BackgroundWorker2 As System.ComponentModel.BackgroundWorker
    Friend WithEvents pnNovaEmpresa As System.Windows.Forms.Panel
    Friend WithEvents MetroLabel13 As MetroFramework.Controls.MetroLabel
    Friend WithEvents MetroLabel15 As MetroFramework.Controls.MetroLabel
    Friend WithEvents txtxIE As MetroFramework.Controls.MetroTextBox
    Friend WithEvents MetroLabel14 As MetroFramework.Controls.MetroLabel
    Friend WithEvents txtCNPJ_CPF As MetroFramework.Controls.MetroTextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents optInstal As MetroFramework.Controls.MetroRadioButton
    Friend WithEvents optTrial As MetroFramework.Controls.MetroRadioButton
    Friend WithEvents pnComplete As MetroFramework.Controls.MetroPanel
    Friend WithEvents A3CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents chkTermica As System.Windows.Forms.CheckBox
    Friend WithEvents groupFiscal As System.Windows.Forms.GroupBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents pnEstado As System.Windows.Forms.Panel
    Friend WithEvents MetroLabel17 As MetroFramework.Controls.MetroLabel
    Friend WithEvents StateComboBox As Solar.Core.SolarComboBox_
    Friend WithEvents MetroLabel18 As MetroFramework.Controls.MetroLabel
    Friend WithEvents MetroTile2 As MetroFramework.Controls.MetroTile
    Friend WithEvents MetroLabel19 As MetroFramework.Controls.MetroLabel
    Friend WithEvents MetroLabel20 As MetroFramework.Controls.MetroLabel
    Friend WithEvents MetroLabel25 As MetroFramework.Controls.MetroLabel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As Label
    Friend WithEvents MetroTile3 As MetroFramework.Controls.MetroTile
    Friend WithEvents txtxRegApur As Solar.Core.SolarComboBox_
    Friend WithEvents MetroTile3_1 As MetroFramework.Controls.MetroTile
    Friend WithEvents MetroTile3_2 As MetroFramework.Controls.MetroTile
    Friend WithEvents SecondProgressBar As MetroFramework.Controls.MetroProgressBar
    Friend WithEvents PictureBox17 As PictureBox
End Class
