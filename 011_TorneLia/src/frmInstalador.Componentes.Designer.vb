Partial Class frmInstalador
    Inherits MetroFramework.Forms.MetroForm

    'NOTA: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmInstalador))
        Me.pbInstal = New MetroFramework.Controls.MetroProgressBar()
        Me.MetroLabel1 = New MetroFramework.Controls.MetroLabel()
        Me.pnInicio = New System.Windows.Forms.Panel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.chkMigrando = New MetroFramework.Controls.MetroCheckBox()
        Me.tb_warnings = New System.Windows.Forms.TextBox()
        Me.chkForcar = New MetroFramework.Controls.MetroCheckBox()
        Me.chkAtualizacao = New MetroFramework.Controls.MetroCheckBox()
        Me.MetroLabel2 = New MetroFramework.Controls.MetroLabel()
        Me.chkInstalador = New MetroFramework.Controls.MetroCheckBox()
        Me.btnIniciar = New MetroFramework.Controls.MetroTile()
        Me.MetroToolTip1 = New MetroFramework.Components.MetroToolTip()
        Me.pnUninfeFalha = New System.Windows.Forms.Panel()
        Me.PictureBox8 = New System.Windows.Forms.PictureBox()
        Me.MetroLabel7 = New MetroFramework.Controls.MetroLabel()
        Me.pnDadosFalha = New System.Windows.Forms.Panel()
        Me.PictureBox9 = New System.Windows.Forms.PictureBox()
        Me.MetroLabel8 = New MetroFramework.Controls.MetroLabel()
        Me.pnPastasSolarFalha = New System.Windows.Forms.Panel()
        Me.PictureBox11 = New System.Windows.Forms.PictureBox()
        Me.MetroLabel10 = New MetroFramework.Controls.MetroLabel()
        Me.optTrial = New MetroFramework.Controls.MetroRadioButton()
        Me.optInstal = New MetroFramework.Controls.MetroRadioButton()
        Me.A3CheckBox = New System.Windows.Forms.CheckBox()
        Me.picFiscalOpen = New System.Windows.Forms.PictureBox()
        Me.PictureBox16 = New System.Windows.Forms.PictureBox()
        Me.PictureBox15 = New System.Windows.Forms.PictureBox()
        Me.ExitPictureBox = New System.Windows.Forms.PictureBox()
        Me.PictureBox14 = New System.Windows.Forms.PictureBox()
        Me.MetroButton1 = New MetroFramework.Controls.MetroButton()
        Me.picFoto = New System.Windows.Forms.PictureBox()
        Me.PictureBox17 = New System.Windows.Forms.PictureBox()
        Me.pnConcluido = New System.Windows.Forms.Panel()
        Me.SecondProgressBar = New MetroFramework.Controls.MetroProgressBar()
        Me.PictureBox6 = New System.Windows.Forms.PictureBox()
        Me.PictureBox5 = New System.Windows.Forms.PictureBox()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.txtInfo1 = New System.Windows.Forms.TextBox()
        Me.btnInstalorAtual = New MetroFramework.Controls.MetroTile()
        Me.MetroLabel3 = New MetroFramework.Controls.MetroLabel()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.pnMigrando = New System.Windows.Forms.Panel()
        Me.MetroLabel12 = New MetroFramework.Controls.MetroLabel()
        Me.MetroTile1 = New MetroFramework.Controls.MetroTile()
        Me.PictureBox13 = New System.Windows.Forms.PictureBox()
        Me.pnPastasSolar = New System.Windows.Forms.Panel()
        Me.PictureBox12 = New System.Windows.Forms.PictureBox()
        Me.MetroLabel11 = New MetroFramework.Controls.MetroLabel()
        Me.pnDados = New System.Windows.Forms.Panel()
        Me.PictureBox10 = New System.Windows.Forms.PictureBox()
        Me.MetroLabel9 = New MetroFramework.Controls.MetroLabel()
        Me.pnUninfe = New System.Windows.Forms.Panel()
        Me.PictureBox7 = New System.Windows.Forms.PictureBox()
        Me.MetroLabel6 = New MetroFramework.Controls.MetroLabel()
        Me.txtLocalJA = New MetroFramework.Controls.MetroTextBox()
        Me.MetroLabel5 = New MetroFramework.Controls.MetroLabel()
        Me.txtCNPJJa = New MetroFramework.Controls.MetroTextBox()
        Me.MetroLabel4 = New MetroFramework.Controls.MetroLabel()
        Me._folderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.BackgroundWorker2 = New System.ComponentModel.BackgroundWorker()
        Me.pnNovaEmpresa = New System.Windows.Forms.Panel()
        Me.groupFiscal = New System.Windows.Forms.GroupBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.chkTermica = New System.Windows.Forms.CheckBox()
        Me.pnComplete = New MetroFramework.Controls.MetroPanel()
        Me.MetroTile3_2 = New MetroFramework.Controls.MetroTile()
        Me.MetroTile3_1 = New MetroFramework.Controls.MetroTile()
        Me.MetroTile3 = New MetroFramework.Controls.MetroTile()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.MetroLabel15 = New MetroFramework.Controls.MetroLabel()
        Me.txtxIE = New MetroFramework.Controls.MetroTextBox()
        Me.MetroLabel14 = New MetroFramework.Controls.MetroLabel()
        Me.txtCNPJ_CPF = New MetroFramework.Controls.MetroTextBox()
        Me.MetroLabel13 = New MetroFramework.Controls.MetroLabel()
        Me.pnEstado = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.MetroLabel25 = New MetroFramework.Controls.MetroLabel()
        Me.MetroTile2 = New MetroFramework.Controls.MetroTile()
        Me.MetroLabel20 = New MetroFramework.Controls.MetroLabel()
        Me.MetroLabel19 = New MetroFramework.Controls.MetroLabel()
        Me.MetroLabel18 = New MetroFramework.Controls.MetroLabel()
        Me.MetroLabel17 = New MetroFramework.Controls.MetroLabel()
        Me.MetroLabel34 = New Solar.Core.SolarLabel()
        Me.txtCSCToken = New Solar.Core.SolarTextBox_()
        Me.txtCertificadoPIN = New Solar.Core.SolarTextBox_()
        Me.txtResponsavel = New Solar.Core.SolarTextBox_()
        Me.txtCertificadoArquivo = New Solar.Core.SolarTextBox_()
        Me.txtCertificadoDigitalThumbPrint = New Solar.Core.SolarTextBox_()
        Me.txtNomeDaBasedeDados = New Solar.Core.SolarTextBox_()
        Me.txtCertificadoDigital = New Solar.Core.SolarTextBox_()
        Me.txtIdentificadorCSC = New Solar.Core.SolarTextBox_()
        Me.MetroLabel33 = New Solar.Core.SolarLabel()
        Me.MetroLabel35 = New Solar.Core.SolarLabel()
        Me.SolarLabel2 = New Solar.Core.SolarLabel()
        Me.txtFone = New Solar.Core.SolarTextBox_()
        Me.txtIBGE = New Solar.Core.SolarTextBox_()
        Me.MetroLabel41 = New Solar.Core.SolarLabel()
        Me.MetroLabel40 = New Solar.Core.SolarLabel()
        Me.txtCEP = New Solar.Core.SolarTextBox_()
        Me.txtUF = New Solar.Core.SolarTextBox_()
        Me.MetroLabel21 = New Solar.Core.SolarLabel()
        Me.MetroLabel22 = New Solar.Core.SolarLabel()
        Me.MunicipalityTextBox = New Solar.Core.SolarTextBox_()
        Me.txtxBairro = New Solar.Core.SolarTextBox_()
        Me.txtxEnder = New Solar.Core.SolarTextBox_()
        Me.txtxFant = New Solar.Core.SolarTextBox_()
        Me.txtxNome = New Solar.Core.SolarTextBox_()
        Me.MetroLabel23 = New Solar.Core.SolarLabel()
        Me.MetroLabel24 = New Solar.Core.SolarLabel()
        Me.MetroLabel27 = New Solar.Core.SolarLabel()
        Me.MetroLabel28 = New Solar.Core.SolarLabel()
        Me.MetroLabel29 = New Solar.Core.SolarLabel()
        Me.txtxRegApur = New Solar.Core.SolarComboBox_()
        Me.metroLabel16 = New Solar.Core.SolarLabel()
        Me.txtEmail = New Solar.Core.SolarTextBox_()
        Me.WhatsAppTextBox = New Solar.Core.SolarTextBox_()
        Me.SolarLabel1 = New Solar.Core.SolarLabel()
        Me.txtCidade = New Solar.Core.SolarTextBox_()
        Me.StateComboBox = New Solar.Core.SolarComboBox_()
        Me.txtPortaMysql = New Solar.Core.SolarTextBox_()
        Me.txtIPMysql = New Solar.Core.SolarTextBox_()
        Me.MetroLabel44 = New Solar.Core.SolarLabel()
        Me.pnInicio.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnUninfeFalha.SuspendLayout()
        CType(Me.PictureBox8, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnDadosFalha.SuspendLayout()
        CType(Me.PictureBox9, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnPastasSolarFalha.SuspendLayout()
        CType(Me.PictureBox11, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picFiscalOpen, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox16, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox15, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ExitPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox14, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picFoto, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox17, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnConcluido.SuspendLayout()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnMigrando.SuspendLayout()
        CType(Me.PictureBox13, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnPastasSolar.SuspendLayout()
        CType(Me.PictureBox12, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnDados.SuspendLayout()
        CType(Me.PictureBox10, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnUninfe.SuspendLayout()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnNovaEmpresa.SuspendLayout()
        Me.groupFiscal.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.pnComplete.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.pnEstado.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'pbInstal
        '
        Me.pbInstal.Location = New System.Drawing.Point(16, 46)
        Me.pbInstal.Name = "pbInstal"
        Me.pbInstal.Size = New System.Drawing.Size(524, 23)
        Me.pbInstal.Style = MetroFramework.MetroColorStyle.Red
        Me.pbInstal.TabIndex = 0
        '
        'MetroLabel1
        '
        Me.MetroLabel1.AutoSize = True
        Me.MetroLabel1.Location = New System.Drawing.Point(13, 24)
        Me.MetroLabel1.Name = "MetroLabel1"
        Me.MetroLabel1.Size = New System.Drawing.Size(151, 19)
        Me.MetroLabel1.TabIndex = 3
        Me.MetroLabel1.Text = "Progresso do Download"
        '
        'pnInicio
        '
        Me.pnInicio.Controls.Add(Me.txtPortaMysql)
        Me.pnInicio.Controls.Add(Me.txtIPMysql)
        Me.pnInicio.Controls.Add(Me.MetroLabel44)
        Me.pnInicio.Controls.Add(Me.PictureBox1)
        Me.pnInicio.Controls.Add(Me.chkMigrando)
        Me.pnInicio.Controls.Add(Me.tb_warnings)
        Me.pnInicio.Controls.Add(Me.chkForcar)
        Me.pnInicio.Controls.Add(Me.chkAtualizacao)
        Me.pnInicio.Controls.Add(Me.MetroLabel2)
        Me.pnInicio.Controls.Add(Me.chkInstalador)
        Me.pnInicio.Controls.Add(Me.MetroLabel1)
        Me.pnInicio.Controls.Add(Me.btnIniciar)
        Me.pnInicio.Controls.Add(Me.pbInstal)
        Me.pnInicio.Location = New System.Drawing.Point(441, 168)
        Me.pnInicio.Name = "pnInicio"
        Me.pnInicio.Size = New System.Drawing.Size(183, 243)
        Me.pnInicio.TabIndex = 7
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(278, 72)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(215, 207)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 13
        Me.PictureBox1.TabStop = False
        '
        'chkMigrando
        '
        Me.chkMigrando.AutoSize = True
        Me.chkMigrando.Location = New System.Drawing.Point(136, 123)
        Me.chkMigrando.Name = "chkMigrando"
        Me.chkMigrando.Size = New System.Drawing.Size(75, 15)
        Me.chkMigrando.TabIndex = 12
        Me.chkMigrando.Text = "Migrando"
        Me.MetroToolTip1.SetToolTip(Me.chkMigrando, "Este cliente está migrando do SOLAR SISTEMAS ?" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Se sim marque aqui.")
        Me.chkMigrando.UseSelectable = True
        '
        'tb_warnings
        '
        Me.tb_warnings.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tb_warnings.Location = New System.Drawing.Point(16, 250)
        Me.tb_warnings.Multiline = True
        Me.tb_warnings.Name = "tb_warnings"
        Me.tb_warnings.Size = New System.Drawing.Size(256, 45)
        Me.tb_warnings.TabIndex = 7
        '
        'chkForcar
        '
        Me.chkForcar.AutoSize = True
        Me.chkForcar.Location = New System.Drawing.Point(16, 123)
        Me.chkForcar.Name = "chkForcar"
        Me.chkForcar.Size = New System.Drawing.Size(113, 15)
        Me.chkForcar.TabIndex = 11
        Me.chkForcar.Text = "Forçar Download"
        Me.MetroToolTip1.SetToolTip(Me.chkForcar, "Mesmo que já tenha o arquivo na pasta o sistema irá DELETAR o arquivo existente e " &
                "baixar do site.")
        Me.chkForcar.UseSelectable = True
        '
        'chkAtualizacao
        '
        Me.chkAtualizacao.AutoSize = True
        Me.chkAtualizacao.Checked = True
        Me.chkAtualizacao.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAtualizacao.FontSize = MetroFramework.MetroCheckBoxSize.Tall
        Me.chkAtualizacao.FontWeight = MetroFramework.MetroCheckBoxWeight.Bold
        Me.chkAtualizacao.Location = New System.Drawing.Point(136, 94)
        Me.chkAtualizacao.Name = "chkAtualizacao"
        Me.chkAtualizacao.Size = New System.Drawing.Size(136, 25)
        Me.chkAtualizacao.Style = MetroFramework.MetroColorStyle.Red
        Me.chkAtualizacao.TabIndex = 10
        Me.chkAtualizacao.Text = "Atualizações"
        Me.chkAtualizacao.UseSelectable = True
        '
        'MetroLabel2
        '
        Me.MetroLabel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.MetroLabel2.ForeColor = System.Drawing.Color.White
        Me.MetroLabel2.Location = New System.Drawing.Point(16, 72)
        Me.MetroLabel2.Name = "MetroLabel2"
        Me.MetroLabel2.Size = New System.Drawing.Size(256, 19)
        Me.MetroLabel2.TabIndex = 9
        Me.MetroLabel2.Text = "Disponíveis para Download"
        Me.MetroLabel2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.MetroLabel2.UseCustomBackColor = True
        Me.MetroLabel2.UseCustomForeColor = True
        Me.MetroLabel2.UseStyleColors = True
        '
        'chkInstalador
        '
        Me.chkInstalador.AutoSize = True
        Me.chkInstalador.Checked = True
        Me.chkInstalador.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkInstalador.FontSize = MetroFramework.MetroCheckBoxSize.Tall
        Me.chkInstalador.FontWeight = MetroFramework.MetroCheckBoxWeight.Bold
        Me.chkInstalador.Location = New System.Drawing.Point(16, 94)
        Me.chkInstalador.Name = "chkInstalador"
        Me.chkInstalador.Size = New System.Drawing.Size(114, 25)
        Me.chkInstalador.Style = MetroFramework.MetroColorStyle.Red
        Me.chkInstalador.TabIndex = 8
        Me.chkInstalador.Text = "Instalador"
        Me.chkInstalador.UseSelectable = True
        '
        'btnIniciar
        '
        Me.btnIniciar.ActiveControl = Nothing
        Me.btnIniciar.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnIniciar.Location = New System.Drawing.Point(16, 147)
        Me.btnIniciar.Name = "btnIniciar"
        Me.btnIniciar.Size = New System.Drawing.Size(256, 94)
        Me.btnIniciar.Style = MetroFramework.MetroColorStyle.Red
        Me.btnIniciar.TabIndex = 6
        Me.btnIniciar.Text = "Vamos começar..." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Clique em m" &
    "im."
        Me.btnIniciar.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnIniciar.TileImage = CType(resources.GetObject("btnIniciar.TileImage"), System.Drawing.Image)
        Me.btnIniciar.TileImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnIniciar.TileTextFontSize = MetroFramework.MetroTileTextSize.Tall
        Me.btnIniciar.TileTextFontWeight = MetroFramework.MetroTileTextWeight.Bold
        Me.btnIniciar.UseSelectable = True
        '
        'MetroToolTip1
        '
        Me.MetroToolTip1.Style = MetroFramework.MetroColorStyle.Blue
        Me.MetroToolTip1.StyleManager = Nothing
        Me.MetroToolTip1.Theme = MetroFramework.MetroThemeStyle.Light
        '
        'pnUninfeFalha
        '
        Me.pnUninfeFalha.Controls.Add(Me.PictureBox8)
        Me.pnUninfeFalha.Controls.Add(Me.MetroLabel7)
        Me.pnUninfeFalha.Location = New System.Drawing.Point(6, 113)
        Me.pnUninfeFalha.Name = "pnUninfeFalha"
        Me.pnUninfeFalha.Size = New System.Drawing.Size(138, 33)
        Me.pnUninfeFalha.TabIndex = 19
        Me.MetroToolTip1.SetToolTip(Me.pnUninfeFalha, "Falha, não conseguimos encontrar a pasta da empresa no diretório UNIMAKE.")
        Me.pnUninfeFalha.Visible = False
        '
        'PictureBox8
        '
        Me.PictureBox8.Image = CType(resources.GetObject("PictureBox8.Image"), System.Drawing.Image)
        Me.PictureBox8.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox8.Name = "PictureBox8"
        Me.PictureBox8.Size = New System.Drawing.Size(31, 30)
        Me.PictureBox8.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox8.TabIndex = 17
        Me.PictureBox8.TabStop = False
        '
        'MetroLabel7
        '
        Me.MetroLabel7.AutoSize = True
        Me.MetroLabel7.Location = New System.Drawing.Point(34, 7)
        Me.MetroLabel7.Name = "MetroLabel7"
        Me.MetroLabel7.Size = New System.Drawing.Size(80, 19)
        Me.MetroLabel7.TabIndex = 16
        Me.MetroLabel7.Text = "Falha Uninfe"
        Me.MetroToolTip1.SetToolTip(Me.MetroLabel7, "Falha, não conseguimos encontrar a pasta da empresa no diretório UNIMAKE.")
        Me.MetroLabel7.UseCustomBackColor = True
        Me.MetroLabel7.UseCustomForeColor = True
        '
        'pnDadosFalha
        '
        Me.pnDadosFalha.Controls.Add(Me.PictureBox9)
        Me.pnDadosFalha.Controls.Add(Me.MetroLabel8)
        Me.pnDadosFalha.Location = New System.Drawing.Point(190, 112)
        Me.pnDadosFalha.Name = "pnDadosFalha"
        Me.pnDadosFalha.Size = New System.Drawing.Size(144, 33)
        Me.pnDadosFalha.TabIndex = 21
        Me.MetroToolTip1.SetToolTip(Me.pnDadosFalha, "Falha, não consegui copiar o banco de dados do DIRETÓRIO SOLAR para o DIRETÓRIO J" &
                "IN")
        Me.pnDadosFalha.Visible = False
        '
        'PictureBox9
        '
        Me.PictureBox9.Image = CType(resources.GetObject("PictureBox9.Image"), System.Drawing.Image)
        Me.PictureBox9.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox9.Name = "PictureBox9"
        Me.PictureBox9.Size = New System.Drawing.Size(31, 30)
        Me.PictureBox9.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox9.TabIndex = 17
        Me.PictureBox9.TabStop = False
        '
        'MetroLabel8
        '
        Me.MetroLabel8.AutoSize = True
        Me.MetroLabel8.Location = New System.Drawing.Point(34, 7)
        Me.MetroLabel8.Name = "MetroLabel8"
        Me.MetroLabel8.Size = New System.Drawing.Size(80, 19)
        Me.MetroLabel8.TabIndex = 16
        Me.MetroLabel8.Text = "Falha Dados"
        Me.MetroToolTip1.SetToolTip(Me.MetroLabel8, "Falha, não consegui copiar o banco de dados do DIRETÓRIO SOLAR para o DIRETÓRIO J" &
        "IN")
        Me.MetroLabel8.UseCustomBackColor = True
        Me.MetroLabel8.UseCustomForeColor = True
        '
        'pnPastasSolarFalha
        '
        Me.pnPastasSolarFalha.Controls.Add(Me.PictureBox11)
        Me.pnPastasSolarFalha.Controls.Add(Me.MetroLabel10)
        Me.pnPastasSolarFalha.Location = New System.Drawing.Point(377, 112)
        Me.pnPastasSolarFalha.Name = "pnPastasSolarFalha"
        Me.pnPastasSolarFalha.Size = New System.Drawing.Size(142, 33)
        Me.pnPastasSolarFalha.TabIndex = 23
        Me.MetroToolTip1.SetToolTip(Me.pnPastasSolarFalha, "Falha, não consegui mover as pastas do SOLAR para o DIRETÓRIO JOIN.")
        Me.pnPastasSolarFalha.Visible = False
        '
        'PictureBox11
        '
        Me.PictureBox11.Image = CType(resources.GetObject("PictureBox11.Image"), System.Drawing.Image)
        Me.PictureBox11.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox11.Name = "PictureBox11"
        Me.PictureBox11.Size = New System.Drawing.Size(31, 30)
        Me.PictureBox11.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox11.TabIndex = 17
        Me.PictureBox11.TabStop = False
        '
        'MetroLabel10
        '
        Me.MetroLabel10.AutoSize = True
        Me.MetroLabel10.Location = New System.Drawing.Point(34, 7)
        Me.MetroLabel10.Name = "MetroLabel10"
        Me.MetroLabel10.Size = New System.Drawing.Size(78, 19)
        Me.MetroLabel10.TabIndex = 16
        Me.MetroLabel10.Text = "Falha Pastas"
        Me.MetroToolTip1.SetToolTip(Me.MetroLabel10, "Falha, não consegui mover as pastas do SOLAR para o DIRETÓRIO JOIN.")
        Me.MetroLabel10.UseCustomBackColor = True
        Me.MetroLabel10.UseCustomForeColor = True
        '
        'optTrial
        '
        Me.optTrial.AutoSize = True
        Me.optTrial.Checked = True
        Me.optTrial.Location = New System.Drawing.Point(6, 17)
        Me.optTrial.Name = "optTrial"
        Me.optTrial.Size = New System.Drawing.Size(120, 15)
        Me.optTrial.Style = MetroFramework.MetroColorStyle.Red
        Me.optTrial.TabIndex = 0
        Me.optTrial.TabStop = True
        Me.optTrial.Text = "Vou só testar 15(d)"
        Me.MetroToolTip1.SetToolTip(Me.optTrial, resources.GetString("optTrial.ToolTip"))
        Me.optTrial.UseSelectable = True
        '
        'optInstal
        '
        Me.optInstal.AutoSize = True
        Me.optInstal.Location = New System.Drawing.Point(6, 38)
        Me.optInstal.Name = "optInstal"
        Me.optInstal.Size = New System.Drawing.Size(119, 15)
        Me.optInstal.Style = MetroFramework.MetroColorStyle.Green
        Me.optInstal.TabIndex = 1
        Me.optInstal.Text = "Instalação Normal"
        Me.MetroToolTip1.SetToolTip(Me.optInstal, resources.GetString("optInstal.ToolTip"))
        Me.optInstal.UseSelectable = True
        '
        'A3CheckBox
        '
        Me.A3CheckBox.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(35, Byte), Integer), CType(CType(46, Byte), Integer))
        Me.A3CheckBox.Location = New System.Drawing.Point(138, 68)
        Me.A3CheckBox.Name = "chkA3"
        Me.A3CheckBox.Size = New System.Drawing.Size(141, 30)
        Me.A3CheckBox.TabIndex = 78324
        Me.A3CheckBox.Text = "Seu Certificado" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "é A3 (Cartão)?"
        Me.MetroToolTip1.SetToolTip(Me.A3CheckBox, "Se seu certificado for de CARTÃO marque aqui.")
        '
        'picFiscalOpen
        '
        Me.picFiscalOpen.BackColor = System.Drawing.Color.White
        Me.picFiscalOpen.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picFiscalOpen.Image = CType(resources.GetObject("picFiscalOpen.Image"), System.Drawing.Image)
        Me.picFiscalOpen.Location = New System.Drawing.Point(523, 131)
        Me.picFiscalOpen.Name = "picFiscalOpen"
        Me.picFiscalOpen.Size = New System.Drawing.Size(32, 27)
        Me.picFiscalOpen.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picFiscalOpen.TabIndex = 78337
        Me.picFiscalOpen.TabStop = False
        Me.MetroToolTip1.SetToolTip(Me.picFiscalOpen, "Mostrar aba do certificado digital")
        '
        'PictureBox16
        '
        Me.PictureBox16.BackColor = System.Drawing.Color.White
        Me.PictureBox16.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox16.Image = CType(resources.GetObject("PictureBox16.Image"), System.Drawing.Image)
        Me.PictureBox16.Location = New System.Drawing.Point(507, 119)
        Me.PictureBox16.Name = "PictureBox16"
        Me.PictureBox16.Size = New System.Drawing.Size(32, 34)
        Me.PictureBox16.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox16.TabIndex = 78338
        Me.PictureBox16.TabStop = False
        Me.MetroToolTip1.SetToolTip(Me.PictureBox16, "Recolher aba do certificado digital")
        '
        'PictureBox15
        '
        Me.PictureBox15.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox15.BackColor = System.Drawing.Color.White
        Me.PictureBox15.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox15.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox15.Image = CType(resources.GetObject("PictureBox15.Image"), System.Drawing.Image)
        Me.PictureBox15.Location = New System.Drawing.Point(8, 46)
        Me.PictureBox15.Name = "PictureBox15"
        Me.PictureBox15.Size = New System.Drawing.Size(120, 98)
        Me.PictureBox15.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox15.TabIndex = 78328
        Me.PictureBox15.TabStop = False
        Me.MetroToolTip1.SetToolTip(Me.PictureBox15, "Clique aqui se sua empresa emite notas fiscais eletrônicas " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
        "e se você tem em seu computador um certificado digital " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
        "para isso.")
        '
        'ExitPictureBox
        '
        Me.ExitPictureBox.BackColor = System.Drawing.Color.White
        Me.ExitPictureBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ExitPictureBox.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ExitPictureBox.Image = CType(resources.GetObject("picSai.Image"), System.Drawing.Image)
        Me.ExitPictureBox.Location = New System.Drawing.Point(449, 157)
        Me.ExitPictureBox.Name = "picSai"
        Me.ExitPictureBox.Size = New System.Drawing.Size(63, 46)
        Me.ExitPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.ExitPictureBox.TabIndex = 78319
        Me.ExitPictureBox.TabStop = False
        Me.MetroToolTip1.SetToolTip(Me.ExitPictureBox, "Recolher essa aba")
        '
        'PictureBox14
        '
        Me.PictureBox14.BackColor = System.Drawing.Color.White
        Me.PictureBox14.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox14.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox14.Image = CType(resources.GetObject("PictureBox14.Image"), System.Drawing.Image)
        Me.PictureBox14.Location = New System.Drawing.Point(15, 98)
        Me.PictureBox14.Name = "PictureBox14"
        Me.PictureBox14.Size = New System.Drawing.Size(51, 37)
        Me.PictureBox14.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox14.TabIndex = 78322
        Me.PictureBox14.TabStop = False
        Me.MetroToolTip1.SetToolTip(Me.PictureBox14, "Completar cadastro ou conferir dados")
        '
        'MetroButton1
        '
        Me.MetroButton1.BackgroundImage = CType(resources.GetObject("MetroButton1.BackgroundImage"), System.Drawing.Image)
        Me.MetroButton1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.MetroButton1.Location = New System.Drawing.Point(307, 69)
        Me.MetroButton1.Name = "MetroButton1"
        Me.MetroButton1.Size = New System.Drawing.Size(34, 35)
        Me.MetroButton1.TabIndex = 15
        Me.MetroToolTip1.SetToolTip(Me.MetroButton1, "Aponte a pasta de instalação do SOLAR")
        Me.MetroButton1.UseSelectable = True
        '
        'picFoto
        '
        Me.picFoto.BackColor = System.Drawing.Color.White
        Me.picFoto.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picFoto.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picFoto.Image = CType(resources.GetObject("picFoto.Image"), System.Drawing.Image)
        Me.picFoto.Location = New System.Drawing.Point(27, 249)
        Me.picFoto.Name = "picFoto"
        Me.picFoto.Size = New System.Drawing.Size(84, 59)
        Me.picFoto.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picFoto.TabIndex = 78318
        Me.picFoto.TabStop = False
        Me.MetroToolTip1.SetToolTip(Me.picFoto, "Clique na imagem para localizar o LOGOTIPO" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "P" &
        "edimos que converta sua LOGOTIPO em bmp" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "p" &
        "ara que possa carregar no sistema.")
        '
        'PictureBox17
        '
        Me.PictureBox17.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox17.Image = CType(resources.GetObject("PictureBox17.Image"), System.Drawing.Image)
        Me.PictureBox17.Location = New System.Drawing.Point(490, 38)
        Me.PictureBox17.Name = "PictureBox17"
        Me.PictureBox17.Size = New System.Drawing.Size(50, 38)
        Me.PictureBox17.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox17.TabIndex = 78327
        Me.PictureBox17.TabStop = False
        Me.MetroToolTip1.SetToolTip(Me.PictureBox17, "Caso vá apenas migrar clique aqui.")
        '
        'pnConcluido
        '
        Me.pnConcluido.Controls.Add(Me.SecondProgressBar)
        Me.pnConcluido.Controls.Add(Me.PictureBox6)
        Me.pnConcluido.Controls.Add(Me.PictureBox5)
        Me.pnConcluido.Controls.Add(Me.PictureBox4)
        Me.pnConcluido.Controls.Add(Me.PictureBox3)
        Me.pnConcluido.Controls.Add(Me.PictureBox2)
        Me.pnConcluido.Controls.Add(Me.txtInfo1)
        Me.pnConcluido.Controls.Add(Me.btnInstalorAtual)
        Me.pnConcluido.Controls.Add(Me.MetroLabel3)
        Me.pnConcluido.Location = New System.Drawing.Point(336, 19)
        Me.pnConcluido.Name = "pnConcluido"
        Me.pnConcluido.Size = New System.Drawing.Size(102, 337)
        Me.pnConcluido.TabIndex = 8
        Me.pnConcluido.Visible = False
        '
        'SecondProgressBar
        '
        Me.SecondProgressBar.Location = New System.Drawing.Point(3, 290)
        Me.SecondProgressBar.Name = "pb2"
        Me.SecondProgressBar.Size = New System.Drawing.Size(288, 44)
        Me.SecondProgressBar.Style = MetroFramework.MetroColorStyle.Red
        Me.SecondProgressBar.TabIndex = 19
        '
        'PictureBox6
        '
        Me.PictureBox6.Image = CType(resources.GetObject("PictureBox6.Image"), System.Drawing.Image)
        Me.PictureBox6.Location = New System.Drawing.Point(293, 47)
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.Size = New System.Drawing.Size(258, 288)
        Me.PictureBox6.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox6.TabIndex = 18
        Me.PictureBox6.TabStop = False
        '
        'PictureBox5
        '
        Me.PictureBox5.Image = CType(resources.GetObject("PictureBox5.Image"), System.Drawing.Image)
        Me.PictureBox5.Location = New System.Drawing.Point(219, 220)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(71, 66)
        Me.PictureBox5.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox5.TabIndex = 17
        Me.PictureBox5.TabStop = False
        '
        'PictureBox4
        '
        Me.PictureBox4.Image = CType(resources.GetObject("PictureBox4.Image"), System.Drawing.Image)
        Me.PictureBox4.Location = New System.Drawing.Point(146, 220)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(71, 66)
        Me.PictureBox4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox4.TabIndex = 16
        Me.PictureBox4.TabStop = False
        '
        'PictureBox3
        '
        Me.PictureBox3.Image = CType(resources.GetObject("PictureBox3.Image"), System.Drawing.Image)
        Me.PictureBox3.Location = New System.Drawing.Point(73, 220)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(71, 66)
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox3.TabIndex = 15
        Me.PictureBox3.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(0, 220)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(71, 66)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox2.TabIndex = 14
        Me.PictureBox2.TabStop = False
        '
        'txtInfo1
        '
        Me.txtInfo1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtInfo1.Location = New System.Drawing.Point(13, 150)
        Me.txtInfo1.Multiline = True
        Me.txtInfo1.Name = "txtInfo1"
        Me.txtInfo1.Size = New System.Drawing.Size(269, 64)
        Me.txtInfo1.TabIndex = 12
        '
        'btnInstalorAtual
        '
        Me.btnInstalorAtual.ActiveControl = Nothing
        Me.btnInstalorAtual.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnInstalorAtual.Enabled = False
        Me.btnInstalorAtual.Location = New System.Drawing.Point(0, 46)
        Me.btnInstalorAtual.Name = "btnInstalorAtual"
        Me.btnInstalorAtual.Size = New System.Drawing.Size(291, 97)
        Me.btnInstalorAtual.Style = MetroFramework.MetroColorStyle.Red
        Me.btnInstalorAtual.TabIndex = 11
        Me.btnInstalorAtual.Tag = "livre"
        Me.btnInstalorAtual.Text = "Ainda trabalhando."
        Me.btnInstalorAtual.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnInstalorAtual.TileImage = CType(resources.GetObject("btnInstalorAtual.TileImage"), System.Drawing.Image)
        Me.btnInstalorAtual.TileImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnInstalorAtual.TileTextFontSize = MetroFramework.MetroTileTextSize.Tall
        Me.btnInstalorAtual.TileTextFontWeight = MetroFramework.MetroTileTextWeight.Bold
        Me.btnInstalorAtual.UseSelectable = True
        '
        'MetroLabel3
        '
        Me.MetroLabel3.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.MetroLabel3.FontSize = MetroFramework.MetroLabelSize.Tall
        Me.MetroLabel3.ForeColor = System.Drawing.Color.White
        Me.MetroLabel3.Location = New System.Drawing.Point(0, 0)
        Me.MetroLabel3.Name = "MetroLabel3"
        Me.MetroLabel3.Size = New System.Drawing.Size(558, 35)
        Me.MetroLabel3.TabIndex = 10
        Me.MetroLabel3.Text = "Arquivos de Instalação e Atualização"
        Me.MetroLabel3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.MetroLabel3.UseCustomBackColor = True
        Me.MetroLabel3.UseCustomForeColor = True
        Me.MetroLabel3.UseStyleColors = True
        '
        'BackgroundWorker1
        '
        Me.BackgroundWorker1.WorkerSupportsCancellation = True
        '
        'pnMigrando
        '
        Me.pnMigrando.Controls.Add(Me.MetroLabel12)
        Me.pnMigrando.Controls.Add(Me.MetroTile1)
        Me.pnMigrando.Controls.Add(Me.PictureBox13)
        Me.pnMigrando.Controls.Add(Me.pnPastasSolarFalha)
        Me.pnMigrando.Controls.Add(Me.pnPastasSolar)
        Me.pnMigrando.Controls.Add(Me.pnDadosFalha)
        Me.pnMigrando.Controls.Add(Me.pnDados)
        Me.pnMigrando.Controls.Add(Me.pnUninfeFalha)
        Me.pnMigrando.Controls.Add(Me.pnUninfe)
        Me.pnMigrando.Controls.Add(Me.MetroButton1)
        Me.pnMigrando.Controls.Add(Me.txtLocalJA)
        Me.pnMigrando.Controls.Add(Me.MetroLabel5)
        Me.pnMigrando.Controls.Add(Me.txtCNPJJa)
        Me.pnMigrando.Controls.Add(Me.MetroLabel4)
        Me.pnMigrando.Location = New System.Drawing.Point(494, 6)
        Me.pnMigrando.Name = "pnMigrando"
        Me.pnMigrando.Size = New System.Drawing.Size(68, 160)
        Me.pnMigrando.TabIndex = 9
        Me.pnMigrando.Visible = False
        '
        'MetroLabel12
        '
        Me.MetroLabel12.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.MetroLabel12.FontWeight = MetroFramework.MetroLabelWeight.Bold
        Me.MetroLabel12.Location = New System.Drawing.Point(6, 47)
        Me.MetroLabel12.Name = "MetroLabel12"
        Me.MetroLabel12.Size = New System.Drawing.Size(335, 19)
        Me.MetroLabel12.TabIndex = 26
        Me.MetroLabel12.Text = "Aponte para o banco de dados da EMPRESA"
        Me.MetroLabel12.UseCustomBackColor = True
        Me.MetroLabel12.UseCustomForeColor = True
        '
        'MetroTile1
        '
        Me.MetroTile1.ActiveControl = Nothing
        Me.MetroTile1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.MetroTile1.Enabled = False
        Me.MetroTile1.Location = New System.Drawing.Point(190, 150)
        Me.MetroTile1.Name = "MetroTile1"
        Me.MetroTile1.Size = New System.Drawing.Size(354, 140)
        Me.MetroTile1.Style = MetroFramework.MetroColorStyle.Red
        Me.MetroTile1.TabIndex = 25
        Me.MetroTile1.Text = "Aponte o local da pasta" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "do SOLAR"
        Me.MetroTile1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.MetroTile1.TileImage = CType(resources.GetObject("MetroTile1.TileImage"), System.Drawing.Image)
        Me.MetroTile1.TileImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.MetroTile1.TileTextFontSize = MetroFramework.MetroTileTextSize.Tall
        Me.MetroTile1.TileTextFontWeight = MetroFramework.MetroTileTextWeight.Bold
        Me.MetroTile1.UseSelectable = True
        '
        'PictureBox13
        '
        Me.PictureBox13.Image = My.Resources.Resources._93874_workingg
        Me.PictureBox13.Location = New System.Drawing.Point(6, 152)
        Me.PictureBox13.Name = "PictureBox13"
        Me.PictureBox13.Size = New System.Drawing.Size(164, 138)
        Me.PictureBox13.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox13.TabIndex = 24
        Me.PictureBox13.TabStop = False
        '
        'pnPastasSolar
        '
        Me.pnPastasSolar.Controls.Add(Me.PictureBox12)
        Me.pnPastasSolar.Controls.Add(Me.MetroLabel11)
        Me.pnPastasSolar.Location = New System.Drawing.Point(377, 112)
        Me.pnPastasSolar.Name = "pnPastasSolar"
        Me.pnPastasSolar.Size = New System.Drawing.Size(167, 33)
        Me.pnPastasSolar.TabIndex = 22
        Me.pnPastasSolar.Visible = False
        '
        'PictureBox12
        '
        Me.PictureBox12.Image = CType(resources.GetObject("PictureBox12.Image"), System.Drawing.Image)
        Me.PictureBox12.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox12.Name = "PictureBox12"
        Me.PictureBox12.Size = New System.Drawing.Size(31, 30)
        Me.PictureBox12.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox12.TabIndex = 17
        Me.PictureBox12.TabStop = False
        '
        'MetroLabel11
        '
        Me.MetroLabel11.AutoSize = True
        Me.MetroLabel11.Location = New System.Drawing.Point(34, 7)
        Me.MetroLabel11.Name = "MetroLabel11"
        Me.MetroLabel11.Size = New System.Drawing.Size(108, 19)
        Me.MetroLabel11.TabIndex = 16
        Me.MetroLabel11.Text = "Mover pastas ok."
        Me.MetroLabel11.UseCustomBackColor = True
        Me.MetroLabel11.UseCustomForeColor = True
        '
        'pnDados
        '
        Me.pnDados.Controls.Add(Me.PictureBox10)
        Me.pnDados.Controls.Add(Me.MetroLabel9)
        Me.pnDados.Location = New System.Drawing.Point(190, 112)
        Me.pnDados.Name = "pnDados"
        Me.pnDados.Size = New System.Drawing.Size(167, 33)
        Me.pnDados.TabIndex = 20
        Me.pnDados.Visible = False
        '
        'PictureBox10
        '
        Me.PictureBox10.Image = CType(resources.GetObject("PictureBox10.Image"), System.Drawing.Image)
        Me.PictureBox10.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox10.Name = "PictureBox10"
        Me.PictureBox10.Size = New System.Drawing.Size(31, 30)
        Me.PictureBox10.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox10.TabIndex = 17
        Me.PictureBox10.TabStop = False
        '
        'MetroLabel9
        '
        Me.MetroLabel9.AutoSize = True
        Me.MetroLabel9.Location = New System.Drawing.Point(34, 7)
        Me.MetroLabel9.Name = "MetroLabel9"
        Me.MetroLabel9.Size = New System.Drawing.Size(125, 19)
        Me.MetroLabel9.TabIndex = 16
        Me.MetroLabel9.Text = "Banco de dados ok."
        Me.MetroLabel9.UseCustomBackColor = True
        Me.MetroLabel9.UseCustomForeColor = True
        '
        'pnUninfe
        '
        Me.pnUninfe.Controls.Add(Me.PictureBox7)
        Me.pnUninfe.Controls.Add(Me.MetroLabel6)
        Me.pnUninfe.Location = New System.Drawing.Point(6, 113)
        Me.pnUninfe.Name = "pnUninfe"
        Me.pnUninfe.Size = New System.Drawing.Size(167, 33)
        Me.pnUninfe.TabIndex = 18
        Me.pnUninfe.Visible = False
        '
        'PictureBox7
        '
        Me.PictureBox7.Image = CType(resources.GetObject("PictureBox7.Image"), System.Drawing.Image)
        Me.PictureBox7.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox7.Name = "PictureBox7"
        Me.PictureBox7.Size = New System.Drawing.Size(31, 30)
        Me.PictureBox7.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox7.TabIndex = 17
        Me.PictureBox7.TabStop = False
        '
        'MetroLabel6
        '
        Me.MetroLabel6.AutoSize = True
        Me.MetroLabel6.Location = New System.Drawing.Point(34, 7)
        Me.MetroLabel6.Name = "MetroLabel6"
        Me.MetroLabel6.Size = New System.Drawing.Size(117, 19)
        Me.MetroLabel6.TabIndex = 16
        Me.MetroLabel6.Text = "Pasta de apoio ok."
        Me.MetroLabel6.UseCustomBackColor = True
        Me.MetroLabel6.UseCustomForeColor = True
        '
        'txtLocalJA
        '
        Me.txtLocalJA.CustomButton.Image = Nothing
        Me.txtLocalJA.CustomButton.Location = New System.Drawing.Point(266, 1)
        Me.txtLocalJA.CustomButton.Name = ""
        Me.txtLocalJA.CustomButton.Size = New System.Drawing.Size(33, 33)
        Me.txtLocalJA.CustomButton.Style = MetroFramework.MetroColorStyle.Blue
        Me.txtLocalJA.CustomButton.TabIndex = 1
        Me.txtLocalJA.CustomButton.Theme = MetroFramework.MetroThemeStyle.Light
        Me.txtLocalJA.CustomButton.UseSelectable = True
        Me.txtLocalJA.CustomButton.Visible = False
        Me.txtLocalJA.FontSize = MetroFramework.MetroTextBoxSize.Tall
        Me.txtLocalJA.Icon = CType(resources.GetObject("txtLocalJA.Icon"), System.Drawing.Image)
        Me.txtLocalJA.Lines = New String() {"C:\SOLAR\DADOS"}
        Me.txtLocalJA.Location = New System.Drawing.Point(6, 69)
        Me.txtLocalJA.MaxLength = 32767
        Me.txtLocalJA.Name = "txtLocalJA"
        Me.txtLocalJA.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.txtLocalJA.PromptText = "Clique no botão ao lado para começar,"
        Me.txtLocalJA.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtLocalJA.SelectedText = ""
        Me.txtLocalJA.SelectionLength = 0
        Me.txtLocalJA.SelectionStart = 0
        Me.txtLocalJA.ShortcutsEnabled = True
        Me.txtLocalJA.Size = New System.Drawing.Size(300, 35)
        Me.txtLocalJA.TabIndex = 14
        Me.txtLocalJA.Text = "C:\SOLAR\DADOS"
        Me.txtLocalJA.UseSelectable = True
        Me.txtLocalJA.WaterMark = "Clique no botão ao lado para começar,"
        Me.txtLocalJA.WaterMarkColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(109, Byte), Integer), CType(CType(109, Byte), Integer))
        Me.txtLocalJA.WaterMarkFont = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Pixel)
        '
        'MetroLabel5
        '
        Me.MetroLabel5.AutoSize = True
        Me.MetroLabel5.Location = New System.Drawing.Point(347, 47)
        Me.MetroLabel5.Name = "MetroLabel5"
        Me.MetroLabel5.Size = New System.Drawing.Size(156, 19)
        Me.MetroLabel5.TabIndex = 13
        Me.MetroLabel5.Text = "Identificação da Empresa"
        Me.MetroLabel5.UseCustomBackColor = True
        Me.MetroLabel5.UseCustomForeColor = True
        '
        'txtCNPJJa
        '
        Me.txtCNPJJa.CustomButton.Image = Nothing
        Me.txtCNPJJa.CustomButton.Location = New System.Drawing.Point(163, 1)
        Me.txtCNPJJa.CustomButton.Name = ""
        Me.txtCNPJJa.CustomButton.Size = New System.Drawing.Size(33, 33)
        Me.txtCNPJJa.CustomButton.Style = MetroFramework.MetroColorStyle.Blue
        Me.txtCNPJJa.CustomButton.TabIndex = 1
        Me.txtCNPJJa.CustomButton.Theme = MetroFramework.MetroThemeStyle.Light
        Me.txtCNPJJa.CustomButton.UseSelectable = True
        Me.txtCNPJJa.CustomButton.Visible = False
        Me.txtCNPJJa.Enabled = False
        Me.txtCNPJJa.FontSize = MetroFramework.MetroTextBoxSize.Tall
        Me.txtCNPJJa.Lines = New String(-1) {}
        Me.txtCNPJJa.Location = New System.Drawing.Point(347, 69)
        Me.txtCNPJJa.MaxLength = 32767
        Me.txtCNPJJa.Name = "txtCNPJJa"
        Me.txtCNPJJa.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.txtCNPJJa.PromptText = "Aqui vai o CNPJ ou CPF da empresa"
        Me.txtCNPJJa.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtCNPJJa.SelectedText = ""
        Me.txtCNPJJa.SelectionLength = 0
        Me.txtCNPJJa.SelectionStart = 0
        Me.txtCNPJJa.ShortcutsEnabled = True
        Me.txtCNPJJa.Size = New System.Drawing.Size(197, 35)
        Me.txtCNPJJa.TabIndex = 12
        Me.txtCNPJJa.UseSelectable = True
        Me.txtCNPJJa.WaterMark = "Aqui vai o CNPJ ou CPF da empresa"
        Me.txtCNPJJa.WaterMarkColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(109, Byte), Integer), CType(CType(109, Byte), Integer))
        Me.txtCNPJJa.WaterMarkFont = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Pixel)
        '
        'MetroLabel4
        '
        Me.MetroLabel4.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.MetroLabel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.MetroLabel4.FontSize = MetroFramework.MetroLabelSize.Tall
        Me.MetroLabel4.ForeColor = System.Drawing.Color.White
        Me.MetroLabel4.Location = New System.Drawing.Point(0, 0)
        Me.MetroLabel4.Name = "MetroLabel4"
        Me.MetroLabel4.Size = New System.Drawing.Size(68, 35)
        Me.MetroLabel4.TabIndex = 11
        Me.MetroLabel4.Text = "Prontos para continuar a migração ?"
        Me.MetroLabel4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.MetroLabel4.UseCustomBackColor = True
        Me.MetroLabel4.UseCustomForeColor = True
        Me.MetroLabel4.UseStyleColors = True
        '
        'pnNovaEmpresa
        '
        Me.pnNovaEmpresa.Controls.Add(Me.picFiscalOpen)
        Me.pnNovaEmpresa.Controls.Add(Me.groupFiscal)
        Me.pnNovaEmpresa.Controls.Add(Me.pnComplete)
        Me.pnNovaEmpresa.Controls.Add(Me.MetroTile3_1)
        Me.pnNovaEmpresa.Controls.Add(Me.txtxRegApur)
        Me.pnNovaEmpresa.Controls.Add(Me.metroLabel16)
        Me.pnNovaEmpresa.Controls.Add(Me.MetroTile3)
        Me.pnNovaEmpresa.Controls.Add(Me.PictureBox14)
        Me.pnNovaEmpresa.Controls.Add(Me.GroupBox1)
        Me.pnNovaEmpresa.Controls.Add(Me.MetroLabel15)
        Me.pnNovaEmpresa.Controls.Add(Me.txtxIE)
        Me.pnNovaEmpresa.Controls.Add(Me.MetroLabel14)
        Me.pnNovaEmpresa.Controls.Add(Me.txtCNPJ_CPF)
        Me.pnNovaEmpresa.Controls.Add(Me.MetroLabel13)
        Me.pnNovaEmpresa.Location = New System.Drawing.Point(-22, 75)
        Me.pnNovaEmpresa.Name = "pnNovaEmpresa"
        Me.pnNovaEmpresa.Size = New System.Drawing.Size(137, 336)
        Me.pnNovaEmpresa.TabIndex = 10
        '
        'groupFiscal
        '
        Me.groupFiscal.Controls.Add(Me.PictureBox16)
        Me.groupFiscal.Controls.Add(Me.A3CheckBox)
        Me.groupFiscal.Controls.Add(Me.MetroLabel34)
        Me.groupFiscal.Controls.Add(Me.txtCSCToken)
        Me.groupFiscal.Controls.Add(Me.txtCertificadoPIN)
        Me.groupFiscal.Controls.Add(Me.Panel1)
        Me.groupFiscal.Controls.Add(Me.PictureBox15)
        Me.groupFiscal.Controls.Add(Me.txtIdentificadorCSC)
        Me.groupFiscal.Controls.Add(Me.chkTermica)
        Me.groupFiscal.Controls.Add(Me.MetroLabel33)
        Me.groupFiscal.Controls.Add(Me.MetroLabel35)
        Me.groupFiscal.Controls.Add(Me.SolarLabel2)
        Me.groupFiscal.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.groupFiscal.Location = New System.Drawing.Point(16, 144)
        Me.groupFiscal.Name = "groupFiscal"
        Me.groupFiscal.Size = New System.Drawing.Size(539, 20)
        Me.groupFiscal.TabIndex = 78337
        Me.groupFiscal.TabStop = False
        Me.groupFiscal.Text = "Se emissor de NF-e, CT-e, NFC-e, MDF-e ou qualquer documento fiscal digital "
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.CheckBox1)
        Me.Panel1.Controls.Add(Me.txtResponsavel)
        Me.Panel1.Controls.Add(Me.txtCertificadoArquivo)
        Me.Panel1.Controls.Add(Me.txtCertificadoDigitalThumbPrint)
        Me.Panel1.Controls.Add(Me.txtNomeDaBasedeDados)
        Me.Panel1.Controls.Add(Me.txtCertificadoDigital)
        Me.Panel1.Location = New System.Drawing.Point(180, 25)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(21, 15)
        Me.Panel1.TabIndex = 78338
        Me.Panel1.Visible = False
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(5, 47)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(132, 17)
        Me.CheckBox1.TabIndex = 78116
        Me.CheckBox1.Text = "Registrar OFFLINE"
        Me.CheckBox1.UseVisualStyleBackColor = True
        Me.CheckBox1.Visible = False
        '
        'chkTermica
        '
        Me.chkTermica.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(35, Byte), Integer), CType(CType(46, Byte), Integer))
        Me.chkTermica.Location = New System.Drawing.Point(138, 27)
        Me.chkTermica.Name = "chkTermica"
        Me.chkTermica.Size = New System.Drawing.Size(348, 21)
        Me.chkTermica.TabIndex = 78332
        Me.chkTermica.Text = "Impressora Termica em caso de NFC-e ?"
        '
        'pnComplete
        '
        Me.pnComplete.Controls.Add(Me.MetroTile3_2)
        Me.pnComplete.Controls.Add(Me.ExitPictureBox)
        Me.pnComplete.Controls.Add(Me.txtFone)
        Me.pnComplete.Controls.Add(Me.MetroLabel41)
        Me.pnComplete.Controls.Add(Me.txtIBGE)
        Me.pnComplete.Controls.Add(Me.MetroLabel40)
        Me.pnComplete.Controls.Add(Me.txtCEP)
        Me.pnComplete.Controls.Add(Me.txtUF)
        Me.pnComplete.Controls.Add(Me.MetroLabel21)
        Me.pnComplete.Controls.Add(Me.MetroLabel22)
        Me.pnComplete.Controls.Add(Me.MunicipalityTextBox)
        Me.pnComplete.Controls.Add(Me.txtxBairro)
        Me.pnComplete.Controls.Add(Me.txtxEnder)
        Me.pnComplete.Controls.Add(Me.txtxFant)
        Me.pnComplete.Controls.Add(Me.txtxNome)
        Me.pnComplete.Controls.Add(Me.MetroLabel23)
        Me.pnComplete.Controls.Add(Me.MetroLabel24)
        Me.pnComplete.Controls.Add(Me.MetroLabel27)
        Me.pnComplete.Controls.Add(Me.MetroLabel28)
        Me.pnComplete.Controls.Add(Me.MetroLabel29)
        Me.pnComplete.HorizontalScrollbarBarColor = True
        Me.pnComplete.HorizontalScrollbarHighlightOnWheel = False
        Me.pnComplete.HorizontalScrollbarSize = 10
        Me.pnComplete.Location = New System.Drawing.Point(13, 38)
        Me.pnComplete.Name = "pnComplete"
        Me.pnComplete.Size = New System.Drawing.Size(39, 82)
        Me.pnComplete.TabIndex = 19
        Me.pnComplete.VerticalScrollbarBarColor = True
        Me.pnComplete.VerticalScrollbarHighlightOnWheel = False
        Me.pnComplete.VerticalScrollbarSize = 10
        Me.pnComplete.Visible = False
        '
        'MetroTile3_2
        '
        Me.MetroTile3_2.ActiveControl = Nothing
        Me.MetroTile3_2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.MetroTile3_2.Location = New System.Drawing.Point(79, 216)
        Me.MetroTile3_2.Name = "MetroTile3_2"
        Me.MetroTile3_2.Size = New System.Drawing.Size(433, 41)
        Me.MetroTile3_2.Style = MetroFramework.MetroColorStyle.Red
        Me.MetroTile3_2.TabIndex = 78340
        Me.MetroTile3_2.Text = "Terminou ? Clique aqui."
        Me.MetroTile3_2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.MetroTile3_2.TileImage = CType(resources.GetObject("MetroTile3_2.TileImage"), System.Drawing.Image)
        Me.MetroTile3_2.TileImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.MetroTile3_2.TileTextFontWeight = MetroFramework.MetroTileTextWeight.Bold
        Me.MetroTile3_2.UseSelectable = True
        '
        'MetroTile3_1
        '
        Me.MetroTile3_1.ActiveControl = Nothing
        Me.MetroTile3_1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.MetroTile3_1.Location = New System.Drawing.Point(16, 170)
        Me.MetroTile3_1.Name = "MetroTile3_1"
        Me.MetroTile3_1.Size = New System.Drawing.Size(539, 129)
        Me.MetroTile3_1.Style = MetroFramework.MetroColorStyle.Red
        Me.MetroTile3_1.TabIndex = 78342
        Me.MetroTile3_1.Text = "Terminou ? Clique aqui."
        Me.MetroTile3_1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.MetroTile3_1.TileImage = CType(resources.GetObject("MetroTile3_1.TileImage"), System.Drawing.Image)
        Me.MetroTile3_1.TileImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.MetroTile3_1.TileTextFontSize = MetroFramework.MetroTileTextSize.Tall
        Me.MetroTile3_1.TileTextFontWeight = MetroFramework.MetroTileTextWeight.Bold
        Me.MetroTile3_1.UseSelectable = True
        '
        'MetroTile3
        '
        Me.MetroTile3.ActiveControl = Nothing
        Me.MetroTile3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.MetroTile3.Location = New System.Drawing.Point(72, 98)
        Me.MetroTile3.Name = "MetroTile3"
        Me.MetroTile3.Size = New System.Drawing.Size(187, 37)
        Me.MetroTile3.Style = MetroFramework.MetroColorStyle.Red
        Me.MetroTile3.TabIndex = 78339
        Me.MetroTile3.Text = "Terminou ? Clique aqui."
        Me.MetroTile3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.MetroTile3.TileImage = CType(resources.GetObject("MetroTile3.TileImage"), System.Drawing.Image)
        Me.MetroTile3.TileImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.MetroTile3.TileTextFontWeight = MetroFramework.MetroTileTextWeight.Bold
        Me.MetroTile3.UseSelectable = True
        Me.MetroTile3.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.optInstal)
        Me.GroupBox1.Controls.Add(Me.optTrial)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(423, 38)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(132, 58)
        Me.GroupBox1.TabIndex = 18
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Como vai ser?"
        Me.GroupBox1.Visible = False
        '
        'MetroLabel15
        '
        Me.MetroLabel15.AutoSize = True
        Me.MetroLabel15.FontWeight = MetroFramework.MetroLabelWeight.Bold
        Me.MetroLabel15.Location = New System.Drawing.Point(217, 44)
        Me.MetroLabel15.Name = "MetroLabel15"
        Me.MetroLabel15.Size = New System.Drawing.Size(181, 19)
        Me.MetroLabel15.TabIndex = 17
        Me.MetroLabel15.Text = "Inscrição estadual se tiver"
        Me.MetroLabel15.UseCustomBackColor = True
        Me.MetroLabel15.UseCustomForeColor = True
        '
        'txtxIE
        '
        Me.txtxIE.CustomButton.Image = Nothing
        Me.txtxIE.CustomButton.Location = New System.Drawing.Point(169, 2)
        Me.txtxIE.CustomButton.Name = ""
        Me.txtxIE.CustomButton.Size = New System.Drawing.Size(25, 25)
        Me.txtxIE.CustomButton.Style = MetroFramework.MetroColorStyle.Blue
        Me.txtxIE.CustomButton.TabIndex = 1
        Me.txtxIE.CustomButton.Theme = MetroFramework.MetroThemeStyle.Light
        Me.txtxIE.CustomButton.UseSelectable = True
        Me.txtxIE.CustomButton.Visible = False
        Me.txtxIE.FontSize = MetroFramework.MetroTextBoxSize.Medium
        Me.txtxIE.Lines = New String(-1) {}
        Me.txtxIE.Location = New System.Drawing.Point(220, 66)
        Me.txtxIE.MaxLength = 32767
        Me.txtxIE.Name = "txtxIE"
        Me.txtxIE.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.txtxIE.PromptText = "Informe a Inscrição Estadual"
        Me.txtxIE.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtxIE.SelectedText = ""
        Me.txtxIE.SelectionLength = 0
        Me.txtxIE.SelectionStart = 0
        Me.txtxIE.ShortcutsEnabled = True
        Me.txtxIE.Size = New System.Drawing.Size(197, 30)
        Me.txtxIE.TabIndex = 16
        Me.txtxIE.UseSelectable = True
        Me.txtxIE.WaterMark = "Informe a Inscrição Estadual"
        Me.txtxIE.WaterMarkColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(109, Byte), Integer), CType(CType(109, Byte), Integer))
        Me.txtxIE.WaterMarkFont = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Pixel)
        '
        'MetroLabel14
        '
        Me.MetroLabel14.AutoSize = True
        Me.MetroLabel14.Location = New System.Drawing.Point(13, 44)
        Me.MetroLabel14.Name = "MetroLabel14"
        Me.MetroLabel14.Size = New System.Drawing.Size(156, 19)
        Me.MetroLabel14.TabIndex = 15
        Me.MetroLabel14.Text = "Identificação da Empresa"
        Me.MetroLabel14.UseCustomBackColor = True
        Me.MetroLabel14.UseCustomForeColor = True
        '
        'txtCNPJ_CPF
        '
        Me.txtCNPJ_CPF.CustomButton.Image = Nothing
        Me.txtCNPJ_CPF.CustomButton.Location = New System.Drawing.Point(169, 2)
        Me.txtCNPJ_CPF.CustomButton.Name = ""
        Me.txtCNPJ_CPF.CustomButton.Size = New System.Drawing.Size(25, 25)
        Me.txtCNPJ_CPF.CustomButton.Style = MetroFramework.MetroColorStyle.Blue
        Me.txtCNPJ_CPF.CustomButton.TabIndex = 1
        Me.txtCNPJ_CPF.CustomButton.Theme = MetroFramework.MetroThemeStyle.Light
        Me.txtCNPJ_CPF.CustomButton.UseSelectable = True
        Me.txtCNPJ_CPF.CustomButton.Visible = False
        Me.txtCNPJ_CPF.FontSize = MetroFramework.MetroTextBoxSize.Medium
        Me.txtCNPJ_CPF.Lines = New String(-1) {}
        Me.txtCNPJ_CPF.Location = New System.Drawing.Point(16, 66)
        Me.txtCNPJ_CPF.MaxLength = 32767
        Me.txtCNPJ_CPF.Name = "txtCNPJ_CPF"
        Me.txtCNPJ_CPF.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.txtCNPJ_CPF.PromptText = "Informe o CNPJ ou CPF da empresa"
        Me.txtCNPJ_CPF.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtCNPJ_CPF.SelectedText = ""
        Me.txtCNPJ_CPF.SelectionLength = 0
        Me.txtCNPJ_CPF.SelectionStart = 0
        Me.txtCNPJ_CPF.ShortcutsEnabled = True
        Me.txtCNPJ_CPF.Size = New System.Drawing.Size(197, 30)
        Me.txtCNPJ_CPF.TabIndex = 14
        Me.txtCNPJ_CPF.UseSelectable = True
        Me.txtCNPJ_CPF.WaterMark = "Informe o CNPJ ou CPF da empresa"
        Me.txtCNPJ_CPF.WaterMarkColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(109, Byte), Integer), CType(CType(109, Byte), Integer))
        Me.txtCNPJ_CPF.WaterMarkFont = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Pixel)
        '
        'MetroLabel13
        '
        Me.MetroLabel13.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.MetroLabel13.Dock = System.Windows.Forms.DockStyle.Top
        Me.MetroLabel13.FontSize = MetroFramework.MetroLabelSize.Tall
        Me.MetroLabel13.ForeColor = System.Drawing.Color.White
        Me.MetroLabel13.Location = New System.Drawing.Point(0, 0)
        Me.MetroLabel13.Name = "MetroLabel13"
        Me.MetroLabel13.Size = New System.Drawing.Size(137, 35)
        Me.MetroLabel13.TabIndex = 12
        Me.MetroLabel13.Text = "Precisamos de algumas informações"
        Me.MetroLabel13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.MetroLabel13.UseCustomBackColor = True
        Me.MetroLabel13.UseCustomForeColor = True
        Me.MetroLabel13.UseStyleColors = True
        '
        'pnEstado
        '
        Me.pnEstado.Controls.Add(Me.PictureBox17)
        Me.pnEstado.Controls.Add(Me.Panel2)
        Me.pnEstado.Controls.Add(Me.MetroLabel25)
        Me.pnEstado.Controls.Add(Me.txtEmail)
        Me.pnEstado.Controls.Add(Me.MetroLabel20)
        Me.pnEstado.Controls.Add(Me.WhatsAppTextBox)
        Me.pnEstado.Controls.Add(Me.MetroTile2)
        Me.pnEstado.Controls.Add(Me.MetroLabel19)
        Me.pnEstado.Controls.Add(Me.SolarLabel1)
        Me.pnEstado.Controls.Add(Me.txtCidade)
        Me.pnEstado.Controls.Add(Me.picFoto)
        Me.pnEstado.Controls.Add(Me.MetroLabel18)
        Me.pnEstado.Controls.Add(Me.StateComboBox)
        Me.pnEstado.Controls.Add(Me.MetroLabel17)
        Me.pnEstado.Location = New System.Drawing.Point(4, 302)
        Me.pnEstado.Name = "pnEstado"
        Me.pnEstado.Size = New System.Drawing.Size(260, 109)
        Me.pnEstado.TabIndex = 78337
        Me.pnEstado.Visible = False
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Gainsboro
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Location = New System.Drawing.Point(27, 196)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(513, 27)
        Me.Panel2.TabIndex = 78326
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(487, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Estes dados serão os que irão aparecer em seus orçamentos e documentos fiscais par" &
    "a seus clientes."
        '
        'MetroLabel25
        '
        Me.MetroLabel25.AutoSize = True
        Me.MetroLabel25.FontSize = MetroFramework.MetroLabelSize.Tall
        Me.MetroLabel25.FontWeight = MetroFramework.MetroLabelWeight.Bold
        Me.MetroLabel25.Location = New System.Drawing.Point(261, 126)
        Me.MetroLabel25.Name = "MetroLabel25"
        Me.MetroLabel25.Size = New System.Drawing.Size(65, 25)
        Me.MetroLabel25.TabIndex = 78325
        Me.MetroLabel25.Text = "E-mail"
        Me.MetroLabel25.UseCustomBackColor = True
        Me.MetroLabel25.UseCustomForeColor = True
        '
        'MetroTile2
        '
        Me.MetroTile2.ActiveControl = Nothing
        Me.MetroTile2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.MetroTile2.Location = New System.Drawing.Point(115, 229)
        Me.MetroTile2.Name = "MetroTile2"
        Me.MetroTile2.Size = New System.Drawing.Size(425, 79)
        Me.MetroTile2.Style = MetroFramework.MetroColorStyle.Red
        Me.MetroTile2.TabIndex = 1117
        Me.MetroTile2.Text = "Se já informou os dados" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Clique aqui."
        Me.MetroTile2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.MetroTile2.TileImage = CType(resources.GetObject("MetroTile2.TileImage"), System.Drawing.Image)
        Me.MetroTile2.TileImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.MetroTile2.TileTextFontSize = MetroFramework.MetroTileTextSize.Tall
        Me.MetroTile2.TileTextFontWeight = MetroFramework.MetroTileTextWeight.Bold
        Me.MetroTile2.UseSelectable = True
        '
        'MetroLabel20
        '
        Me.MetroLabel20.AutoSize = True
        Me.MetroLabel20.FontSize = MetroFramework.MetroLabelSize.Tall
        Me.MetroLabel20.FontWeight = MetroFramework.MetroLabelWeight.Bold
        Me.MetroLabel20.Location = New System.Drawing.Point(22, 126)
        Me.MetroLabel20.Name = "MetroLabel20"
        Me.MetroLabel20.Size = New System.Drawing.Size(203, 25)
        Me.MetroLabel20.TabIndex = 1119
        Me.MetroLabel20.Text = "Telefone ou Whatsapp"
        Me.MetroLabel20.UseCustomBackColor = True
        Me.MetroLabel20.UseCustomForeColor = True
        '
        'MetroLabel19
        '
        Me.MetroLabel19.AutoSize = True
        Me.MetroLabel19.FontSize = MetroFramework.MetroLabelSize.Tall
        Me.MetroLabel19.FontWeight = MetroFramework.MetroLabelWeight.Bold
        Me.MetroLabel19.Location = New System.Drawing.Point(115, 50)
        Me.MetroLabel19.Name = "MetroLabel19"
        Me.MetroLabel19.Size = New System.Drawing.Size(197, 25)
        Me.MetroLabel19.TabIndex = 1116
        Me.MetroLabel19.Text = "CIDADE DA EMPRESA"
        Me.MetroLabel19.UseCustomBackColor = True
        Me.MetroLabel19.UseCustomForeColor = True
        '
        'MetroLabel18
        '
        Me.MetroLabel18.AutoSize = True
        Me.MetroLabel18.FontSize = MetroFramework.MetroLabelSize.Tall
        Me.MetroLabel18.FontWeight = MetroFramework.MetroLabelWeight.Bold
        Me.MetroLabel18.Location = New System.Drawing.Point(27, 50)
        Me.MetroLabel18.Name = "MetroLabel18"
        Me.MetroLabel18.Size = New System.Drawing.Size(34, 25)
        Me.MetroLabel18.TabIndex = 1114
        Me.MetroLabel18.Text = "UF"
        Me.MetroLabel18.UseCustomBackColor = True
        Me.MetroLabel18.UseCustomForeColor = True
        '
        'MetroLabel17
        '
        Me.MetroLabel17.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.MetroLabel17.Dock = System.Windows.Forms.DockStyle.Top
        Me.MetroLabel17.FontSize = MetroFramework.MetroLabelSize.Tall
        Me.MetroLabel17.ForeColor = System.Drawing.Color.White
        Me.MetroLabel17.Location = New System.Drawing.Point(0, 0)
        Me.MetroLabel17.Name = "MetroLabel17"
        Me.MetroLabel17.Size = New System.Drawing.Size(260, 35)
        Me.MetroLabel17.TabIndex = 13
        Me.MetroLabel17.Text = "Em que Estado e cidade está sua empresa ?"
        Me.MetroLabel17.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.MetroLabel17.UseCustomBackColor = True
        Me.MetroLabel17.UseCustomForeColor = True
        Me.MetroLabel17.UseStyleColors = True
        '
        'MetroLabel34
        '
        Me.MetroLabel34.AutoSize = True
        Me.MetroLabel34.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.MetroLabel34.FontSize = Solar.Core.SolarLabel.MetroLabelSize.Small
        Me.MetroLabel34.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(35, Byte), Integer), CType(CType(46, Byte), Integer))
        Me.MetroLabel34.Location = New System.Drawing.Point(293, 99)
        Me.MetroLabel34.Name = "MetroLabel34"
        Me.MetroLabel34.Size = New System.Drawing.Size(148, 19)
        Me.MetroLabel34.TabIndex = 78336
        Me.MetroLabel34.Text = "CSC Token para NFC-e"
        Me.MetroToolTip1.SetToolTip(Me.MetroLabel34, "Caso vá emitir NFC-e pelo sistema ligua para seu contador" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "e peça o CSC Token para NFC" &
        "-e")
        '
        'txtCSCToken
        '
        Me.txtCSCToken.ArrowColor = System.Drawing.Color.FromArgb(CType(CType(74, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(132, Byte), Integer))
        Me.txtCSCToken.ArrowPersonalized = False
        Me.txtCSCToken.ArrowStyle = Solar.Core.SolarTextBox_.enumArrowStyle.Rectangle
        Me.txtCSCToken.BackColor = System.Drawing.SystemColors.Window
        Me.txtCSCToken.BorderColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.txtCSCToken.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCSCToken.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.txtCSCToken.FontSize = Solar.Core.SolarTextBox_.MetroTextBoxSize.Small
        Me.txtCSCToken.Location = New System.Drawing.Point(298, 121)
        Me.txtCSCToken.MEUBloqueiaDigitacao = Solar.Core.SolarTextBox_.BloqueiaDigitacao.Desbloqueado
        Me.txtCSCToken.MEUDecimais = 2
        Me.txtCSCToken.MEUFocusColor = System.Drawing.Color.Gold
        Me.txtCSCToken.MEULostFocusColor = System.Drawing.Color.White
        Me.txtCSCToken.MEUObrigatorio = Solar.Core.SolarTextBox_.Obrigatorio.Desbloqueado
        Me.txtCSCToken.MEUPassaFoco = Solar.Core.SimNao.Não
        Me.txtCSCToken.MEUPercentagem = Solar.Core.SolarTextBox_.SimNao2.Não
        Me.txtCSCToken.MEUTipodeCampo = Solar.Core.SolarTextBox_.TipoCampo._Vazio
        Me.txtCSCToken.Name = "txtCSCToken"
        Me.txtCSCToken.PassaFoco = Nothing
        Me.txtCSCToken.Size = New System.Drawing.Size(197, 25)
        Me.txtCSCToken.SizeHeight = 25
        Me.txtCSCToken.TabIndex = 78334
        Me.txtCSCToken.UF = Nothing
        Me.txtCSCToken.WaterMarkColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(109, Byte), Integer), CType(CType(109, Byte), Integer))
        Me.txtCSCToken.WaterMarkOption = Solar.Core.SolarTextBox_.WaterMarkOP.Personalizado
        Me.txtCSCToken.WaterMarkText = "CSC Token"
        '
        'txtCertificadoPIN
        '
        Me.txtCertificadoPIN.ArrowColor = System.Drawing.Color.FromArgb(CType(CType(74, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(132, Byte), Integer))
        Me.txtCertificadoPIN.ArrowPersonalized = False
        Me.txtCertificadoPIN.ArrowStyle = Solar.Core.SolarTextBox_.enumArrowStyle.Rectangle
        Me.txtCertificadoPIN.BackColor = System.Drawing.Color.Snow
        Me.txtCertificadoPIN.BorderColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.txtCertificadoPIN.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCertificadoPIN.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.txtCertificadoPIN.FontSize = Solar.Core.SolarTextBox_.MetroTextBoxSize.Small
        Me.txtCertificadoPIN.Location = New System.Drawing.Point(138, 121)
        Me.txtCertificadoPIN.MEUBloqueiaDigitacao = Solar.Core.SolarTextBox_.BloqueiaDigitacao.Desbloqueado
        Me.txtCertificadoPIN.MEUDecimais = 2
        Me.txtCertificadoPIN.MEUFocusColor = System.Drawing.Color.Gold
        Me.txtCertificadoPIN.MEULostFocusColor = System.Drawing.Color.White
        Me.txtCertificadoPIN.MEUObrigatorio = Solar.Core.SolarTextBox_.Obrigatorio.Bloqueado
        Me.txtCertificadoPIN.MEUPassaFoco = Solar.Core.SimNao.Não
        Me.txtCertificadoPIN.MEUPercentagem = Solar.Core.SolarTextBox_.SimNao2.Não
        Me.txtCertificadoPIN.MEUTipodeCampo = Solar.Core.SolarTextBox_.TipoCampo._Vazio
        Me.txtCertificadoPIN.Name = "txtCertificadoPIN"
        Me.txtCertificadoPIN.PassaFoco = Nothing
        Me.txtCertificadoPIN.Size = New System.Drawing.Size(141, 25)
        Me.txtCertificadoPIN.SizeHeight = 25
        Me.txtCertificadoPIN.TabIndex = 78325
        Me.txtCertificadoPIN.UF = Nothing
        Me.txtCertificadoPIN.WaterMarkColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.txtCertificadoPIN.WaterMarkOption = Solar.Core.SolarTextBox_.WaterMarkOP.Personalizado
        Me.txtCertificadoPIN.WaterMarkText = "Obrigatório Senha A1"
        '
        'txtResponsavel
        '
        Me.txtResponsavel.ArrowColor = System.Drawing.Color.FromArgb(CType(CType(74, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(132, Byte), Integer))
        Me.txtResponsavel.ArrowPersonalized = False
        Me.txtResponsavel.ArrowStyle = Solar.Core.SolarTextBox_.enumArrowStyle.Rectangle
        Me.txtResponsavel.BackColor = System.Drawing.SystemColors.Window
        Me.txtResponsavel.BorderColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.txtResponsavel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtResponsavel.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtResponsavel.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.txtResponsavel.FontSize = Solar.Core.SolarTextBox_.MetroTextBoxSize.Small
        Me.txtResponsavel.Location = New System.Drawing.Point(5, 66)
        Me.txtResponsavel.MEUBloqueiaDigitacao = Solar.Core.SolarTextBox_.BloqueiaDigitacao.Desbloqueado
        Me.txtResponsavel.MEUDecimais = 2
        Me.txtResponsavel.MEUFocusColor = System.Drawing.Color.Gold
        Me.txtResponsavel.MEULostFocusColor = System.Drawing.Color.White
        Me.txtResponsavel.MEUObrigatorio = Solar.Core.SolarTextBox_.Obrigatorio.Desbloqueado
        Me.txtResponsavel.MEUPassaFoco = Solar.Core.SimNao.Não
        Me.txtResponsavel.MEUPercentagem = Solar.Core.SolarTextBox_.SimNao2.Não
        Me.txtResponsavel.MEUTipodeCampo = Solar.Core.SolarTextBox_.TipoCampo._Vazio
        Me.txtResponsavel.Name = "txtResponsavel"
        Me.txtResponsavel.PassaFoco = Nothing
        Me.txtResponsavel.Size = New System.Drawing.Size(195, 25)
        Me.txtResponsavel.SizeHeight = 25
        Me.txtResponsavel.TabIndex = 78115
        Me.txtResponsavel.UF = Nothing
        Me.txtResponsavel.WaterMarkColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.txtResponsavel.WaterMarkOption = Solar.Core.SolarTextBox_.WaterMarkOP.Personalizado
        Me.txtResponsavel.WaterMarkText = "Obrigatório"
        '
        'txtCertificadoArquivo
        '
        Me.txtCertificadoArquivo.ArrowColor = System.Drawing.Color.FromArgb(CType(CType(74, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(132, Byte), Integer))
        Me.txtCertificadoArquivo.ArrowPersonalized = False
        Me.txtCertificadoArquivo.ArrowStyle = Solar.Core.SolarTextBox_.enumArrowStyle.Rectangle
        Me.txtCertificadoArquivo.BackColor = System.Drawing.SystemColors.Window
        Me.txtCertificadoArquivo.BorderColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.txtCertificadoArquivo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCertificadoArquivo.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtCertificadoArquivo.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.txtCertificadoArquivo.FontSize = Solar.Core.SolarTextBox_.MetroTextBoxSize.Small
        Me.txtCertificadoArquivo.Location = New System.Drawing.Point(5, 94)
        Me.txtCertificadoArquivo.MEUBloqueiaDigitacao = Solar.Core.SolarTextBox_.BloqueiaDigitacao.Desbloqueado
        Me.txtCertificadoArquivo.MEUDecimais = 2
        Me.txtCertificadoArquivo.MEUFocusColor = System.Drawing.Color.Gold
        Me.txtCertificadoArquivo.MEULostFocusColor = System.Drawing.Color.White
        Me.txtCertificadoArquivo.MEUObrigatorio = Solar.Core.SolarTextBox_.Obrigatorio.Desbloqueado
        Me.txtCertificadoArquivo.MEUPassaFoco = Solar.Core.SimNao.Não
        Me.txtCertificadoArquivo.MEUPercentagem = Solar.Core.SolarTextBox_.SimNao2.Não
        Me.txtCertificadoArquivo.MEUTipodeCampo = Solar.Core.SolarTextBox_.TipoCampo._Vazio
        Me.txtCertificadoArquivo.Name = "txtCertificadoArquivo"
        Me.txtCertificadoArquivo.PassaFoco = Nothing
        Me.txtCertificadoArquivo.Size = New System.Drawing.Size(120, 25)
        Me.txtCertificadoArquivo.SizeHeight = 25
        Me.txtCertificadoArquivo.TabIndex = 78323
        Me.txtCertificadoArquivo.UF = Nothing
        Me.txtCertificadoArquivo.Visible = False
        Me.txtCertificadoArquivo.WaterMarkColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(109, Byte), Integer), CType(CType(109, Byte), Integer))
        Me.txtCertificadoArquivo.WaterMarkOption = Solar.Core.SolarTextBox_.WaterMarkOP.Personalizado
        Me.txtCertificadoArquivo.WaterMarkText = "Local Certificado"
        '
        'txtCertificadoDigitalThumbPrint
        '
        Me.txtCertificadoDigitalThumbPrint.ArrowColor = System.Drawing.Color.FromArgb(CType(CType(74, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(132, Byte), Integer))
        Me.txtCertificadoDigitalThumbPrint.ArrowPersonalized = False
        Me.txtCertificadoDigitalThumbPrint.ArrowStyle = Solar.Core.SolarTextBox_.enumArrowStyle.Rectangle
        Me.txtCertificadoDigitalThumbPrint.BackColor = System.Drawing.SystemColors.Window
        Me.txtCertificadoDigitalThumbPrint.BorderColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.txtCertificadoDigitalThumbPrint.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCertificadoDigitalThumbPrint.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.txtCertificadoDigitalThumbPrint.FontSize = Solar.Core.SolarTextBox_.MetroTextBoxSize.Small
        Me.txtCertificadoDigitalThumbPrint.Location = New System.Drawing.Point(5, 132)
        Me.txtCertificadoDigitalThumbPrint.MEUBloqueiaDigitacao = Solar.Core.SolarTextBox_.BloqueiaDigitacao.Desbloqueado
        Me.txtCertificadoDigitalThumbPrint.MEUDecimais = 2
        Me.txtCertificadoDigitalThumbPrint.MEUFocusColor = System.Drawing.Color.Gold
        Me.txtCertificadoDigitalThumbPrint.MEULostFocusColor = System.Drawing.Color.White
        Me.txtCertificadoDigitalThumbPrint.MEUObrigatorio = Solar.Core.SolarTextBox_.Obrigatorio.Desbloqueado
        Me.txtCertificadoDigitalThumbPrint.MEUPassaFoco = Solar.Core.SimNao.Não
        Me.txtCertificadoDigitalThumbPrint.MEUPercentagem = Solar.Core.SolarTextBox_.SimNao2.Não
        Me.txtCertificadoDigitalThumbPrint.MEUTipodeCampo = Solar.Core.SolarTextBox_.TipoCampo._Vazio
        Me.txtCertificadoDigitalThumbPrint.Name = "txtCertificadoDigitalThumbPrint"
        Me.txtCertificadoDigitalThumbPrint.PassaFoco = Me.txtCertificadoPIN
        Me.txtCertificadoDigitalThumbPrint.Size = New System.Drawing.Size(115, 25)
        Me.txtCertificadoDigitalThumbPrint.SizeHeight = 25
        Me.txtCertificadoDigitalThumbPrint.TabIndex = 78330
        Me.txtCertificadoDigitalThumbPrint.Text = "BB305BF383C02280945AA2B6538C6BB469940D36"
        Me.txtCertificadoDigitalThumbPrint.UF = Nothing
        Me.txtCertificadoDigitalThumbPrint.WaterMarkColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(109, Byte), Integer), CType(CType(109, Byte), Integer))
        Me.txtCertificadoDigitalThumbPrint.WaterMarkOption = Solar.Core.SolarTextBox_.WaterMarkOP.Personalizado
        Me.txtCertificadoDigitalThumbPrint.WaterMarkText = "ThumbPrint do Certificado"
        '
        'txtNomeDaBasedeDados
        '
        Me.txtNomeDaBasedeDados.ArrowColor = System.Drawing.Color.FromArgb(CType(CType(74, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(132, Byte), Integer))
        Me.txtNomeDaBasedeDados.ArrowPersonalized = False
        Me.txtNomeDaBasedeDados.ArrowStyle = Solar.Core.SolarTextBox_.enumArrowStyle.Rectangle
        Me.txtNomeDaBasedeDados.BackColor = System.Drawing.SystemColors.Window
        Me.txtNomeDaBasedeDados.BorderColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.txtNomeDaBasedeDados.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNomeDaBasedeDados.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtNomeDaBasedeDados.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.txtNomeDaBasedeDados.FontSize = Solar.Core.SolarTextBox_.MetroTextBoxSize.Small
        Me.txtNomeDaBasedeDados.Location = New System.Drawing.Point(3, 16)
        Me.txtNomeDaBasedeDados.MEUBloqueiaDigitacao = Solar.Core.SolarTextBox_.BloqueiaDigitacao.Desbloqueado
        Me.txtNomeDaBasedeDados.MEUDecimais = 2
        Me.txtNomeDaBasedeDados.MEUFocusColor = System.Drawing.Color.Gold
        Me.txtNomeDaBasedeDados.MEULostFocusColor = System.Drawing.Color.White
        Me.txtNomeDaBasedeDados.MEUObrigatorio = Solar.Core.SolarTextBox_.Obrigatorio.Desbloqueado
        Me.txtNomeDaBasedeDados.MEUPassaFoco = Solar.Core.SimNao.Não
        Me.txtNomeDaBasedeDados.MEUPercentagem = Solar.Core.SolarTextBox_.SimNao2.Não
        Me.txtNomeDaBasedeDados.MEUTipodeCampo = Solar.Core.SolarTextBox_.TipoCampo._Vazio
        Me.txtNomeDaBasedeDados.Name = "txtNomeDaBasedeDados"
        Me.txtNomeDaBasedeDados.PassaFoco = Nothing
        Me.txtNomeDaBasedeDados.Size = New System.Drawing.Size(195, 25)
        Me.txtNomeDaBasedeDados.SizeHeight = 25
        Me.txtNomeDaBasedeDados.TabIndex = 78114
        Me.txtNomeDaBasedeDados.UF = Nothing
        Me.txtNomeDaBasedeDados.WaterMarkColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.txtNomeDaBasedeDados.WaterMarkOption = Solar.Core.SolarTextBox_.WaterMarkOP.Personalizado
        Me.txtNomeDaBasedeDados.WaterMarkText = "Obrigatório"
        '
        'txtCertificadoDigital
        '
        Me.txtCertificadoDigital.ArrowColor = System.Drawing.Color.FromArgb(CType(CType(74, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(132, Byte), Integer))
        Me.txtCertificadoDigital.ArrowPersonalized = False
        Me.txtCertificadoDigital.ArrowStyle = Solar.Core.SolarTextBox_.enumArrowStyle.Rectangle
        Me.txtCertificadoDigital.BackColor = System.Drawing.SystemColors.Window
        Me.txtCertificadoDigital.BorderColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.txtCertificadoDigital.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.txtCertificadoDigital.FontSize = Solar.Core.SolarTextBox_.MetroTextBoxSize.Small
        Me.txtCertificadoDigital.Location = New System.Drawing.Point(126, 116)
        Me.txtCertificadoDigital.MEUBloqueiaDigitacao = Solar.Core.SolarTextBox_.BloqueiaDigitacao.Desbloqueado
        Me.txtCertificadoDigital.MEUDecimais = 2
        Me.txtCertificadoDigital.MEUFocusColor = System.Drawing.Color.Gold
        Me.txtCertificadoDigital.MEULostFocusColor = System.Drawing.Color.White
        Me.txtCertificadoDigital.MEUObrigatorio = Solar.Core.SolarTextBox_.Obrigatorio.Desbloqueado
        Me.txtCertificadoDigital.MEUPassaFoco = Solar.Core.SimNao.Sim
        Me.txtCertificadoDigital.MEUPercentagem = Solar.Core.SolarTextBox_.SimNao2.Não
        Me.txtCertificadoDigital.MEUTipodeCampo = Solar.Core.SolarTextBox_.TipoCampo._Vazio
        Me.txtCertificadoDigital.Multiline = True
        Me.txtCertificadoDigital.Name = "txtCertificadoDigital"
        Me.txtCertificadoDigital.PassaFoco = Nothing
        Me.txtCertificadoDigital.Size = New System.Drawing.Size(96, 48)
        Me.txtCertificadoDigital.SizeHeight = 25
        Me.txtCertificadoDigital.TabIndex = 78331
        Me.txtCertificadoDigital.Text = resources.GetString("txtCertificadoDigital.Text")
        Me.txtCertificadoDigital.UF = Nothing
        Me.txtCertificadoDigital.WaterMarkColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(109, Byte), Integer), CType(CType(109, Byte), Integer))
        Me.txtCertificadoDigital.WaterMarkOption = Solar.Core.SolarTextBox_.WaterMarkOP.Personalizado
        Me.txtCertificadoDigital.WaterMarkText = "Certificado Digital"
        '
        'txtIdentificadorCSC
        '
        Me.txtIdentificadorCSC.ArrowColor = System.Drawing.Color.FromArgb(CType(CType(74, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(132, Byte), Integer))
        Me.txtIdentificadorCSC.ArrowPersonalized = False
        Me.txtIdentificadorCSC.ArrowStyle = Solar.Core.SolarTextBox_.enumArrowStyle.Rectangle
        Me.txtIdentificadorCSC.BackColor = System.Drawing.SystemColors.Window
        Me.txtIdentificadorCSC.BorderColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.txtIdentificadorCSC.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtIdentificadorCSC.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.txtIdentificadorCSC.FontSize = Solar.Core.SolarTextBox_.MetroTextBoxSize.Small
        Me.txtIdentificadorCSC.Location = New System.Drawing.Point(297, 71)
        Me.txtIdentificadorCSC.MEUBloqueiaDigitacao = Solar.Core.SolarTextBox_.BloqueiaDigitacao.Desbloqueado
        Me.txtIdentificadorCSC.MEUDecimais = 2
        Me.txtIdentificadorCSC.MEUFocusColor = System.Drawing.Color.Gold
        Me.txtIdentificadorCSC.MEULostFocusColor = System.Drawing.Color.White
        Me.txtIdentificadorCSC.MEUObrigatorio = Solar.Core.SolarTextBox_.Obrigatorio.Desbloqueado
        Me.txtIdentificadorCSC.MEUPassaFoco = Solar.Core.SimNao.Não
        Me.txtIdentificadorCSC.MEUPercentagem = Solar.Core.SolarTextBox_.SimNao2.Não
        Me.txtIdentificadorCSC.MEUTipodeCampo = Solar.Core.SolarTextBox_.TipoCampo._Vazio
        Me.txtIdentificadorCSC.Name = "txtIdentificadorCSC"
        Me.txtIdentificadorCSC.PassaFoco = Me.txtCSCToken
        Me.txtIdentificadorCSC.Size = New System.Drawing.Size(198, 25)
        Me.txtIdentificadorCSC.SizeHeight = 25
        Me.txtIdentificadorCSC.TabIndex = 78333
        Me.MetroToolTip1.SetToolTip(Me.txtIdentificadorCSC, "Caso vá emitir NFC-e pelo sistema ligua para seu contador" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "e peça o ID" &
        " Token para NFC-e" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        Me.txtIdentificadorCSC.UF = Nothing
        Me.txtIdentificadorCSC.WaterMarkColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(109, Byte), Integer), CType(CType(109, Byte), Integer))
        Me.txtIdentificadorCSC.WaterMarkOption = Solar.Core.SolarTextBox_.WaterMarkOP.Personalizado
        Me.txtIdentificadorCSC.WaterMarkText = "ex : 000001 id Token NFC-e"
        '
        'MetroLabel33
        '
        Me.MetroLabel33.AutoSize = True
        Me.MetroLabel33.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.MetroLabel33.FontSize = Solar.Core.SolarLabel.MetroLabelSize.Small
        Me.MetroLabel33.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(35, Byte), Integer), CType(CType(46, Byte), Integer))
        Me.MetroLabel33.Location = New System.Drawing.Point(293, 49)
        Me.MetroLabel33.Name = "MetroLabel33"
        Me.MetroLabel33.Size = New System.Drawing.Size(137, 19)
        Me.MetroLabel33.TabIndex = 78335
        Me.MetroLabel33.Text = "ID Token para NFC-e"
        '
        'MetroLabel35
        '
        Me.MetroLabel35.AutoSize = True
        Me.MetroLabel35.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.MetroLabel35.FontSize = Solar.Core.SolarLabel.MetroLabelSize.Small
        Me.MetroLabel35.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(35, Byte), Integer), CType(CType(46, Byte), Integer))
        Me.MetroLabel35.Location = New System.Drawing.Point(134, 99)
        Me.MetroLabel35.Name = "MetroLabel35"
        Me.MetroLabel35.Size = New System.Drawing.Size(136, 19)
        Me.MetroLabel35.TabIndex = 78326
        Me.MetroLabel35.Text = "Senha Certificado A1"
        '
        'SolarLabel2
        '
        Me.SolarLabel2.AutoSize = True
        Me.SolarLabel2.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.SolarLabel2.FontSize = Solar.Core.SolarLabel.MetroLabelSize.Small
        Me.SolarLabel2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(35, Byte), Integer), CType(CType(46, Byte), Integer))
        Me.SolarLabel2.Location = New System.Drawing.Point(4, 25)
        Me.SolarLabel2.Margin = New System.Windows.Forms.Padding(3)
        Me.SolarLabel2.Name = "SolarLabel2"
        Me.SolarLabel2.Size = New System.Drawing.Size(78, 19)
        Me.SolarLabel2.TabIndex = 78329
        Me.SolarLabel2.Text = "Certificado "
        '
        'txtFone
        '
        Me.txtFone.ArrowColor = System.Drawing.Color.FromArgb(CType(CType(74, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(132, Byte), Integer))
        Me.txtFone.ArrowPersonalized = False
        Me.txtFone.ArrowStyle = Solar.Core.SolarTextBox_.enumArrowStyle.Rectangle
        Me.txtFone.BackColor = System.Drawing.SystemColors.Window
        Me.txtFone.BorderColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.txtFone.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFone.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtFone.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.txtFone.FontSize = Solar.Core.SolarTextBox_.MetroTextBoxSize.Small
        Me.txtFone.Location = New System.Drawing.Point(325, 177)
        Me.txtFone.MaxLength = 20
        Me.txtFone.MEUBloqueiaDigitacao = Solar.Core.SolarTextBox_.BloqueiaDigitacao.Desbloqueado
        Me.txtFone.MEUDecimais = 2
        Me.txtFone.MEUFocusColor = System.Drawing.Color.Gold
        Me.txtFone.MEULostFocusColor = System.Drawing.Color.White
        Me.txtFone.MEUObrigatorio = Solar.Core.SolarTextBox_.Obrigatorio.Desbloqueado
        Me.txtFone.MEUPassaFoco = Solar.Core.SimNao.Não
        Me.txtFone.MEUPercentagem = Solar.Core.SolarTextBox_.SimNao2.Não
        Me.txtFone.MEUTipodeCampo = Solar.Core.SolarTextBox_.TipoCampo._Vazio
        Me.txtFone.Name = "txtFone"
        Me.txtFone.PassaFoco = Me.txtIBGE
        Me.txtFone.Size = New System.Drawing.Size(122, 25)
        Me.txtFone.SizeHeight = 25
        Me.txtFone.TabIndex = 77861
        Me.txtFone.UF = Nothing
        Me.txtFone.WaterMarkColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.txtFone.WaterMarkOption = Solar.Core.SolarTextBox_.WaterMarkOP.Personalizado
        Me.txtFone.WaterMarkText = "TELEFONE"
        '
        'txtIBGE
        '
        Me.txtIBGE.ArrowColor = System.Drawing.Color.FromArgb(CType(CType(74, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(132, Byte), Integer))
        Me.txtIBGE.ArrowPersonalized = False
        Me.txtIBGE.ArrowStyle = Solar.Core.SolarTextBox_.enumArrowStyle.Rectangle
        Me.txtIBGE.BackColor = System.Drawing.SystemColors.Window
        Me.txtIBGE.BorderColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.txtIBGE.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtIBGE.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtIBGE.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.txtIBGE.FontSize = Solar.Core.SolarTextBox_.MetroTextBoxSize.Small
        Me.txtIBGE.Location = New System.Drawing.Point(230, 177)
        Me.txtIBGE.MaxLength = 7
        Me.txtIBGE.MEUBloqueiaDigitacao = Solar.Core.SolarTextBox_.BloqueiaDigitacao.Desbloqueado
        Me.txtIBGE.MEUDecimais = 2
        Me.txtIBGE.MEUFocusColor = System.Drawing.Color.Gold
        Me.txtIBGE.MEULostFocusColor = System.Drawing.Color.White
        Me.txtIBGE.MEUObrigatorio = Solar.Core.SolarTextBox_.Obrigatorio.Desbloqueado
        Me.txtIBGE.MEUPassaFoco = Solar.Core.SimNao.Não
        Me.txtIBGE.MEUPercentagem = Solar.Core.SolarTextBox_.SimNao2.Não
        Me.txtIBGE.MEUTipodeCampo = Solar.Core.SolarTextBox_.TipoCampo._Vazio
        Me.txtIBGE.Name = "txtIBGE"
        Me.txtIBGE.PassaFoco = Nothing
        Me.txtIBGE.Size = New System.Drawing.Size(90, 25)
        Me.txtIBGE.SizeHeight = 25
        Me.txtIBGE.TabIndex = 77859
        Me.txtIBGE.UF = Nothing
        Me.txtIBGE.WaterMarkColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.txtIBGE.WaterMarkOption = Solar.Core.SolarTextBox_.WaterMarkOP.Personalizado
        Me.txtIBGE.WaterMarkText = "IBGE"
        '
        'MetroLabel41
        '
        Me.MetroLabel41.AutoSize = True
        Me.MetroLabel41.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.MetroLabel41.FontSize = Solar.Core.SolarLabel.MetroLabelSize.Small
        Me.MetroLabel41.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(35, Byte), Integer), CType(CType(46, Byte), Integer))
        Me.MetroLabel41.Location = New System.Drawing.Point(321, 152)
        Me.MetroLabel41.Margin = New System.Windows.Forms.Padding(3)
        Me.MetroLabel41.Name = "MetroLabel41"
        Me.MetroLabel41.Size = New System.Drawing.Size(39, 19)
        Me.MetroLabel41.TabIndex = 77862
        Me.MetroLabel41.Text = "Fone"
        '
        'MetroLabel40
        '
        Me.MetroLabel40.AutoSize = True
        Me.MetroLabel40.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.MetroLabel40.FontSize = Solar.Core.SolarLabel.MetroLabelSize.Small
        Me.MetroLabel40.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(35, Byte), Integer), CType(CType(46, Byte), Integer))
        Me.MetroLabel40.Location = New System.Drawing.Point(222, 152)
        Me.MetroLabel40.Margin = New System.Windows.Forms.Padding(3)
        Me.MetroLabel40.Name = "MetroLabel40"
        Me.MetroLabel40.Size = New System.Drawing.Size(38, 19)
        Me.MetroLabel40.TabIndex = 77860
        Me.MetroLabel40.Text = "IBGE"
        '
        'txtCEP
        '
        Me.txtCEP.ArrowColor = System.Drawing.Color.FromArgb(CType(CType(74, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(132, Byte), Integer))
        Me.txtCEP.ArrowPersonalized = False
        Me.txtCEP.ArrowStyle = Solar.Core.SolarTextBox_.enumArrowStyle.Rectangle
        Me.txtCEP.BackColor = System.Drawing.SystemColors.Window
        Me.txtCEP.BorderColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.txtCEP.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCEP.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtCEP.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.txtCEP.FontSize = Solar.Core.SolarTextBox_.MetroTextBoxSize.Small
        Me.txtCEP.Location = New System.Drawing.Point(134, 177)
        Me.txtCEP.MaxLength = 8
        Me.txtCEP.MEUBloqueiaDigitacao = Solar.Core.SolarTextBox_.BloqueiaDigitacao.Desbloqueado
        Me.txtCEP.MEUDecimais = 2
        Me.txtCEP.MEUFocusColor = System.Drawing.Color.Gold
        Me.txtCEP.MEULostFocusColor = System.Drawing.Color.White
        Me.txtCEP.MEUObrigatorio = Solar.Core.SolarTextBox_.Obrigatorio.Desbloqueado
        Me.txtCEP.MEUPassaFoco = Solar.Core.SimNao.Não
        Me.txtCEP.MEUPercentagem = Solar.Core.SolarTextBox_.SimNao2.Não
        Me.txtCEP.MEUTipodeCampo = Solar.Core.SolarTextBox_.TipoCampo.Cep
        Me.txtCEP.Name = "txtCEP"
        Me.txtCEP.PassaFoco = Nothing
        Me.txtCEP.Size = New System.Drawing.Size(90, 25)
        Me.txtCEP.SizeHeight = 25
        Me.txtCEP.TabIndex = 77856
        Me.txtCEP.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtCEP.UF = Nothing
        Me.txtCEP.WaterMarkColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.txtCEP.WaterMarkOption = Solar.Core.SolarTextBox_.WaterMarkOP.Personalizado
        Me.txtCEP.WaterMarkText = "CEP"
        '
        'txtUF
        '
        Me.txtUF.ArrowColor = System.Drawing.Color.FromArgb(CType(CType(74, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(132, Byte), Integer))
        Me.txtUF.ArrowPersonalized = False
        Me.txtUF.ArrowStyle = Solar.Core.SolarTextBox_.enumArrowStyle.Rectangle
        Me.txtUF.BackColor = System.Drawing.SystemColors.Window
        Me.txtUF.BorderColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.txtUF.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtUF.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtUF.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.txtUF.FontSize = Solar.Core.SolarTextBox_.MetroTextBoxSize.Small
        Me.txtUF.Location = New System.Drawing.Point(79, 177)
        Me.txtUF.MaxLength = 2
        Me.txtUF.MEUBloqueiaDigitacao = Solar.Core.SolarTextBox_.BloqueiaDigitacao.Desbloqueado
        Me.txtUF.MEUDecimais = 2
        Me.txtUF.MEUFocusColor = System.Drawing.Color.Gold
        Me.txtUF.MEULostFocusColor = System.Drawing.Color.White
        Me.txtUF.MEUObrigatorio = Solar.Core.SolarTextBox_.Obrigatorio.Desbloqueado
        Me.txtUF.MEUPassaFoco = Solar.Core.SimNao.Não
        Me.txtUF.MEUPercentagem = Solar.Core.SolarTextBox_.SimNao2.Não
        Me.txtUF.MEUTipodeCampo = Solar.Core.SolarTextBox_.TipoCampo._Vazio
        Me.txtUF.Name = "txtUF"
        Me.txtUF.PassaFoco = Me.txtCEP
        Me.txtUF.Size = New System.Drawing.Size(49, 25)
        Me.txtUF.SizeHeight = 25
        Me.txtUF.TabIndex = 77855
        Me.txtUF.UF = Nothing
        Me.txtUF.WaterMarkColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.txtUF.WaterMarkOption = Solar.Core.SolarTextBox_.WaterMarkOP.Personalizado
        Me.txtUF.WaterMarkText = "UF"
        '
        'MetroLabel21
        '
        Me.MetroLabel21.AutoSize = True
        Me.MetroLabel21.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.MetroLabel21.FontSize = Solar.Core.SolarLabel.MetroLabelSize.Small
        Me.MetroLabel21.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(35, Byte), Integer), CType(CType(46, Byte), Integer))
        Me.MetroLabel21.Location = New System.Drawing.Point(134, 152)
        Me.MetroLabel21.Margin = New System.Windows.Forms.Padding(3)
        Me.MetroLabel21.Name = "MetroLabel21"
        Me.MetroLabel21.Size = New System.Drawing.Size(33, 19)
        Me.MetroLabel21.TabIndex = 77858
        Me.MetroLabel21.Text = "CEP"
        '
        'MetroLabel22
        '
        Me.MetroLabel22.AutoSize = True
        Me.MetroLabel22.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.MetroLabel22.FontSize = Solar.Core.SolarLabel.MetroLabelSize.Small
        Me.MetroLabel22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(35, Byte), Integer), CType(CType(46, Byte), Integer))
        Me.MetroLabel22.Location = New System.Drawing.Point(77, 152)
        Me.MetroLabel22.Margin = New System.Windows.Forms.Padding(3)
        Me.MetroLabel22.Name = "MetroLabel22"
        Me.MetroLabel22.Size = New System.Drawing.Size(50, 19)
        Me.MetroLabel22.TabIndex = 77857
        Me.MetroLabel22.Text = "Estado"
        '
        'MunicipalityTextBox
        '
        Me.MunicipalityTextBox.ArrowColor = System.Drawing.Color.FromArgb(CType(CType(74, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(132, Byte), Integer))
        Me.MunicipalityTextBox.ArrowPersonalized = False
        Me.MunicipalityTextBox.ArrowStyle = Solar.Core.SolarTextBox_.enumArrowStyle.Rectangle
        Me.MunicipalityTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.MunicipalityTextBox.BorderColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.MunicipalityTextBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MunicipalityTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.MunicipalityTextBox.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.MunicipalityTextBox.FontSize = Solar.Core.SolarTextBox_.MetroTextBoxSize.Small
        Me.MunicipalityTextBox.Location = New System.Drawing.Point(79, 117)
        Me.MunicipalityTextBox.MaxLength = 150
        Me.MunicipalityTextBox.MEUBloqueiaDigitacao = Solar.Core.SolarTextBox_.BloqueiaDigitacao.Desbloqueado
        Me.MunicipalityTextBox.MEUDecimais = 2
        Me.MunicipalityTextBox.MEUFocusColor = System.Drawing.Color.Gold
        Me.MunicipalityTextBox.MEULostFocusColor = System.Drawing.Color.White
        Me.MunicipalityTextBox.MEUObrigatorio = Solar.Core.SolarTextBox_.Obrigatorio.Desbloqueado
        Me.MunicipalityTextBox.MEUPassaFoco = Solar.Core.SimNao.Não
        Me.MunicipalityTextBox.MEUPercentagem = Solar.Core.SolarTextBox_.SimNao2.Não
        Me.MunicipalityTextBox.MEUTipodeCampo = Solar.Core.SolarTextBox_.TipoCampo._Vazio
        Me.MunicipalityTextBox.Name = "txtxMun"
        Me.MunicipalityTextBox.PassaFoco = Me.txtUF
        Me.MunicipalityTextBox.Size = New System.Drawing.Size(433, 25)
        Me.MunicipalityTextBox.SizeHeight = 25
        Me.MunicipalityTextBox.TabIndex = 77849
        Me.MunicipalityTextBox.UF = Nothing
        Me.MunicipalityTextBox.WaterMarkColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.MunicipalityTextBox.WaterMarkOption = Solar.Core.SolarTextBox_.WaterMarkOP.Personalizado
        Me.MunicipalityTextBox.WaterMarkText = "Obrigatório"
        '
        'txtxBairro
        '
        Me.txtxBairro.ArrowColor = System.Drawing.Color.FromArgb(CType(CType(74, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(132, Byte), Integer))
        Me.txtxBairro.ArrowPersonalized = False
        Me.txtxBairro.ArrowStyle = Solar.Core.SolarTextBox_.enumArrowStyle.Rectangle
        Me.txtxBairro.BackColor = System.Drawing.SystemColors.Window
        Me.txtxBairro.BorderColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.txtxBairro.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtxBairro.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtxBairro.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.txtxBairro.FontSize = Solar.Core.SolarTextBox_.MetroTextBoxSize.Small
        Me.txtxBairro.Location = New System.Drawing.Point(79, 88)
        Me.txtxBairro.MaxLength = 150
        Me.txtxBairro.MEUBloqueiaDigitacao = Solar.Core.SolarTextBox_.BloqueiaDigitacao.Desbloqueado
        Me.txtxBairro.MEUDecimais = 2
        Me.txtxBairro.MEUFocusColor = System.Drawing.Color.Gold
        Me.txtxBairro.MEULostFocusColor = System.Drawing.Color.White
        Me.txtxBairro.MEUObrigatorio = Solar.Core.SolarTextBox_.Obrigatorio.Desbloqueado
        Me.txtxBairro.MEUPassaFoco = Solar.Core.SimNao.Não
        Me.txtxBairro.MEUPercentagem = Solar.Core.SolarTextBox_.SimNao2.Não
        Me.txtxBairro.MEUTipodeCampo = Solar.Core.SolarTextBox_.TipoCampo._Vazio
        Me.txtxBairro.Name = "txtxBairro"
        Me.txtxBairro.PassaFoco = Me.MunicipalityTextBox
        Me.txtxBairro.Size = New System.Drawing.Size(433, 25)
        Me.txtxBairro.SizeHeight = 25
        Me.txtxBairro.TabIndex = 77848
        Me.txtxBairro.UF = Nothing
        Me.txtxBairro.WaterMarkColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.txtxBairro.WaterMarkOption = Solar.Core.SolarTextBox_.WaterMarkOP.Personalizado
        Me.txtxBairro.WaterMarkText = "Obrigatório"
        '
        'txtxEnder
        '
        Me.txtxEnder.ArrowColor = System.Drawing.Color.FromArgb(CType(CType(74, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(132, Byte), Integer))
        Me.txtxEnder.ArrowPersonalized = False
        Me.txtxEnder.ArrowStyle = Solar.Core.SolarTextBox_.enumArrowStyle.Rectangle
        Me.txtxEnder.BackColor = System.Drawing.SystemColors.Window
        Me.txtxEnder.BorderColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.txtxEnder.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtxEnder.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtxEnder.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.txtxEnder.FontSize = Solar.Core.SolarTextBox_.MetroTextBoxSize.Small
        Me.txtxEnder.Location = New System.Drawing.Point(79, 59)
        Me.txtxEnder.MaxLength = 140
        Me.txtxEnder.MEUBloqueiaDigitacao = Solar.Core.SolarTextBox_.BloqueiaDigitacao.Desbloqueado
        Me.txtxEnder.MEUDecimais = 2
        Me.txtxEnder.MEUFocusColor = System.Drawing.Color.Gold
        Me.txtxEnder.MEULostFocusColor = System.Drawing.Color.White
        Me.txtxEnder.MEUObrigatorio = Solar.Core.SolarTextBox_.Obrigatorio.Desbloqueado
        Me.txtxEnder.MEUPassaFoco = Solar.Core.SimNao.Não
        Me.txtxEnder.MEUPercentagem = Solar.Core.SolarTextBox_.SimNao2.Não
        Me.txtxEnder.MEUTipodeCampo = Solar.Core.SolarTextBox_.TipoCampo._Vazio
        Me.txtxEnder.Name = "txtxEnder"
        Me.txtxEnder.PassaFoco = Me.txtxBairro
        Me.txtxEnder.Size = New System.Drawing.Size(433, 25)
        Me.txtxEnder.SizeHeight = 25
        Me.txtxEnder.TabIndex = 77847
        Me.txtxEnder.UF = Nothing
        Me.txtxEnder.WaterMarkColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.txtxEnder.WaterMarkOption = Solar.Core.SolarTextBox_.WaterMarkOP.Personalizado
        Me.txtxEnder.WaterMarkText = "Obrigatório"
        '
        'txtxFant
        '
        Me.txtxFant.ArrowColor = System.Drawing.Color.FromArgb(CType(CType(74, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(132, Byte), Integer))
        Me.txtxFant.ArrowPersonalized = False
        Me.txtxFant.ArrowStyle = Solar.Core.SolarTextBox_.enumArrowStyle.Rectangle
        Me.txtxFant.BackColor = System.Drawing.SystemColors.Window
        Me.txtxFant.BorderColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.txtxFant.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtxFant.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtxFant.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.txtxFant.FontSize = Solar.Core.SolarTextBox_.MetroTextBoxSize.Small
        Me.txtxFant.Location = New System.Drawing.Point(79, 31)
        Me.txtxFant.MaxLength = 150
        Me.txtxFant.MEUBloqueiaDigitacao = Solar.Core.SolarTextBox_.BloqueiaDigitacao.Desbloqueado
        Me.txtxFant.MEUDecimais = 2
        Me.txtxFant.MEUFocusColor = System.Drawing.Color.Gold
        Me.txtxFant.MEULostFocusColor = System.Drawing.Color.White
        Me.txtxFant.MEUObrigatorio = Solar.Core.SolarTextBox_.Obrigatorio.Desbloqueado
        Me.txtxFant.MEUPassaFoco = Solar.Core.SimNao.Não
        Me.txtxFant.MEUPercentagem = Solar.Core.SolarTextBox_.SimNao2.Não
        Me.txtxFant.MEUTipodeCampo = Solar.Core.SolarTextBox_.TipoCampo._Vazio
        Me.txtxFant.Name = "txtxFant"
        Me.txtxFant.PassaFoco = Me.txtxEnder
        Me.txtxFant.Size = New System.Drawing.Size(433, 25)
        Me.txtxFant.SizeHeight = 25
        Me.txtxFant.TabIndex = 77846
        Me.txtxFant.UF = Nothing
        Me.txtxFant.WaterMarkColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.txtxFant.WaterMarkOption = Solar.Core.SolarTextBox_.WaterMarkOP.Personalizado
        Me.txtxFant.WaterMarkText = "Obrigatório"
        '
        'txtxNome
        '
        Me.txtxNome.ArrowColor = System.Drawing.Color.FromArgb(CType(CType(74, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(132, Byte), Integer))
        Me.txtxNome.ArrowPersonalized = False
        Me.txtxNome.ArrowStyle = Solar.Core.SolarTextBox_.enumArrowStyle.Rectangle
        Me.txtxNome.BackColor = System.Drawing.SystemColors.Window
        Me.txtxNome.BorderColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.txtxNome.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtxNome.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtxNome.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.txtxNome.FontSize = Solar.Core.SolarTextBox_.MetroTextBoxSize.Small
        Me.txtxNome.Location = New System.Drawing.Point(79, 3)
        Me.txtxNome.MaxLength = 150
        Me.txtxNome.MEUBloqueiaDigitacao = Solar.Core.SolarTextBox_.BloqueiaDigitacao.Desbloqueado
        Me.txtxNome.MEUDecimais = 2
        Me.txtxNome.MEUFocusColor = System.Drawing.Color.Gold
        Me.txtxNome.MEULostFocusColor = System.Drawing.Color.White
        Me.txtxNome.MEUObrigatorio = Solar.Core.SolarTextBox_.Obrigatorio.Desbloqueado
        Me.txtxNome.MEUPassaFoco = Solar.Core.SimNao.Não
        Me.txtxNome.MEUPercentagem = Solar.Core.SolarTextBox_.SimNao2.Não
        Me.txtxNome.MEUTipodeCampo = Solar.Core.SolarTextBox_.TipoCampo._Vazio
        Me.txtxNome.Name = "txtxNome"
        Me.txtxNome.PassaFoco = Me.txtxFant
        Me.txtxNome.Size = New System.Drawing.Size(433, 25)
        Me.txtxNome.SizeHeight = 25
        Me.txtxNome.TabIndex = 77845
        Me.txtxNome.UF = Nothing
        Me.txtxNome.WaterMarkColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.txtxNome.WaterMarkOption = Solar.Core.SolarTextBox_.WaterMarkOP.Personalizado
        Me.txtxNome.WaterMarkText = "Obrigatório"
        '
        'MetroLabel23
        '
        Me.MetroLabel23.AutoSize = True
        Me.MetroLabel23.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.MetroLabel23.FontSize = Solar.Core.SolarLabel.MetroLabelSize.Small
        Me.MetroLabel23.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(35, Byte), Integer), CType(CType(46, Byte), Integer))
        Me.MetroLabel23.Location = New System.Drawing.Point(5, 119)
        Me.MetroLabel23.Margin = New System.Windows.Forms.Padding(3)
        Me.MetroLabel23.Name = "MetroLabel23"
        Me.MetroLabel23.Size = New System.Drawing.Size(51, 19)
        Me.MetroLabel23.TabIndex = 77854
        Me.MetroLabel23.Text = "Cidade"
        '
        'MetroLabel24
        '
        Me.MetroLabel24.AutoSize = True
        Me.MetroLabel24.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.MetroLabel24.FontSize = Solar.Core.SolarLabel.MetroLabelSize.Small
        Me.MetroLabel24.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(35, Byte), Integer), CType(CType(46, Byte), Integer))
        Me.MetroLabel24.Location = New System.Drawing.Point(5, 88)
        Me.MetroLabel24.Margin = New System.Windows.Forms.Padding(3)
        Me.MetroLabel24.Name = "MetroLabel24"
        Me.MetroLabel24.Size = New System.Drawing.Size(45, 19)
        Me.MetroLabel24.TabIndex = 77853
        Me.MetroLabel24.Text = "Bairro"
        '
        'MetroLabel27
        '
        Me.MetroLabel27.AutoSize = True
        Me.MetroLabel27.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.MetroLabel27.FontSize = Solar.Core.SolarLabel.MetroLabelSize.Small
        Me.MetroLabel27.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(35, Byte), Integer), CType(CType(46, Byte), Integer))
        Me.MetroLabel27.Location = New System.Drawing.Point(5, 62)
        Me.MetroLabel27.Margin = New System.Windows.Forms.Padding(3)
        Me.MetroLabel27.Name = "MetroLabel27"
        Me.MetroLabel27.Size = New System.Drawing.Size(65, 19)
        Me.MetroLabel27.TabIndex = 77852
        Me.MetroLabel27.Text = "Endereço"
        '
        'MetroLabel28
        '
        Me.MetroLabel28.AutoSize = True
        Me.MetroLabel28.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.MetroLabel28.FontSize = Solar.Core.SolarLabel.MetroLabelSize.Small
        Me.MetroLabel28.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(35, Byte), Integer), CType(CType(46, Byte), Integer))
        Me.MetroLabel28.Location = New System.Drawing.Point(5, 31)
        Me.MetroLabel28.Margin = New System.Windows.Forms.Padding(3)
        Me.MetroLabel28.Name = "MetroLabel28"
        Me.MetroLabel28.Size = New System.Drawing.Size(59, 19)
        Me.MetroLabel28.TabIndex = 77851
        Me.MetroLabel28.Text = "Fantasia"
        '
        'MetroLabel29
        '
        Me.MetroLabel29.AutoSize = True
        Me.MetroLabel29.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.MetroLabel29.FontSize = Solar.Core.SolarLabel.MetroLabelSize.Small
        Me.MetroLabel29.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(35, Byte), Integer), CType(CType(46, Byte), Integer))
        Me.MetroLabel29.Location = New System.Drawing.Point(5, 3)
        Me.MetroLabel29.Margin = New System.Windows.Forms.Padding(3)
        Me.MetroLabel29.Name = "MetroLabel29"
        Me.MetroLabel29.Size = New System.Drawing.Size(46, 19)
        Me.MetroLabel29.TabIndex = 77850
        Me.MetroLabel29.Text = "Nome"
        '
        'txtxRegApur
        '
        Me.txtxRegApur.ArrowColor = System.Drawing.Color.FromArgb(CType(CType(74, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(132, Byte), Integer))
        Me.txtxRegApur.ArrowPersonalized = False
        Me.txtxRegApur.ArrowStyle = Solar.Core.SolarComboBox_.enumArrowStyle.Rectangle
        Me.txtxRegApur.BorderColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.txtxRegApur.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.txtxRegApur.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.txtxRegApur.FontSize = Solar.Core.SolarComboBox_.MetroTextBoxSize.Small
        Me.txtxRegApur.FormattingEnabled = True
        Me.txtxRegApur.HighlightColor = System.Drawing.SystemColors.ActiveCaption
        Me.txtxRegApur.ItemHeight = 17
        Me.txtxRegApur.Items.AddRange(New Object() {"1 - Simples Nacional.", "2 - Simples Nacional - Excesso de Sublimite de Receita Bruta.", "3 - Regime Normal."})
        Me.txtxRegApur.Location = New System.Drawing.Point(322, 100)
        Me.txtxRegApur.MEUBloqueiaDigitacao = Solar.Core.SolarComboBox_.BloqueiaDigitacao.Desbloqueado
        Me.txtxRegApur.MEUFocusColor = System.Drawing.Color.Gold
        Me.txtxRegApur.MEULostFocusColor = System.Drawing.Color.White
        Me.txtxRegApur.MEUPassaFoco = Solar.Core.SimNao.Sim
        Me.txtxRegApur.MEUWatermark = "Opcional"
        Me.txtxRegApur.Name = "txtxRegApur"
        Me.txtxRegApur.PassaFoco = Nothing
        Me.txtxRegApur.Size = New System.Drawing.Size(233, 25)
        Me.txtxRegApur.SizeHeight = 25
        Me.txtxRegApur.TabIndex = 78341
        Me.MetroToolTip1.SetToolTip(Me.txtxRegApur, "Se a empresa sua é Lucro presumido, simples nacional etc." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Se não sabe deixe SIMPLES")
        Me.txtxRegApur.WaterMarkColor = System.Drawing.Color.Silver
        Me.txtxRegApur.WaterMarkOption = Solar.Core.SolarComboBox_.WaterMarkOP.Padrao
        Me.txtxRegApur.WaterMarkText = "Opcional"
        '
        'metroLabel16
        '
        Me.metroLabel16.AutoSize = True
        Me.metroLabel16.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.metroLabel16.FontSize = Solar.Core.SolarLabel.MetroLabelSize.Small
        Me.metroLabel16.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(35, Byte), Integer), CType(CType(46, Byte), Integer))
        Me.metroLabel16.Location = New System.Drawing.Point(265, 102)
        Me.metroLabel16.Margin = New System.Windows.Forms.Padding(3)
        Me.metroLabel16.Name = "metroLabel16"
        Me.metroLabel16.Size = New System.Drawing.Size(54, 19)
        Me.metroLabel16.TabIndex = 78340
        Me.metroLabel16.Text = "Regime"
        '
        'txtEmail
        '
        Me.txtEmail.ArrowColor = System.Drawing.Color.FromArgb(CType(CType(74, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(132, Byte), Integer))
        Me.txtEmail.ArrowPersonalized = False
        Me.txtEmail.ArrowStyle = Solar.Core.SolarTextBox_.enumArrowStyle.Rectangle
        Me.txtEmail.BackColor = System.Drawing.SystemColors.Window
        Me.txtEmail.BorderColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.txtEmail.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtEmail.CharacterCasing = System.Windows.Forms.CharacterCasing.Lower
        Me.txtEmail.Font = New System.Drawing.Font("Segoe UI", 15.0!)
        Me.txtEmail.FontSize = Solar.Core.SolarTextBox_.MetroTextBoxSize.Large
        Me.txtEmail.Location = New System.Drawing.Point(267, 156)
        Me.txtEmail.MaxLength = 50
        Me.txtEmail.MEUBloqueiaDigitacao = Solar.Core.SolarTextBox_.BloqueiaDigitacao.Desbloqueado
        Me.txtEmail.MEUDecimais = 2
        Me.txtEmail.MEUFocusColor = System.Drawing.Color.Gold
        Me.txtEmail.MEULostFocusColor = System.Drawing.Color.White
        Me.txtEmail.MEUObrigatorio = Solar.Core.SolarTextBox_.Obrigatorio.Desbloqueado
        Me.txtEmail.MEUPassaFoco = Solar.Core.SimNao.Não
        Me.txtEmail.MEUPercentagem = Solar.Core.SolarTextBox_.SimNao2.Não
        Me.txtEmail.MEUTipodeCampo = Solar.Core.SolarTextBox_.TipoCampo.EMAIL
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.PassaFoco = Me.MetroTile2
        Me.txtEmail.Size = New System.Drawing.Size(272, 34)
        Me.txtEmail.SizeHeight = 25
        Me.txtEmail.TabIndex = 78324
        Me.txtEmail.UF = Nothing
        Me.txtEmail.WaterMarkColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(109, Byte), Integer), CType(CType(109, Byte), Integer))
        Me.txtEmail.WaterMarkOption = Solar.Core.SolarTextBox_.WaterMarkOP.Personalizado
        Me.txtEmail.WaterMarkText = "Informe seu melhor email"
        '
        'WhatsAppTextBox
        '
        Me.WhatsAppTextBox.ArrowColor = System.Drawing.Color.FromArgb(CType(CType(74, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(132, Byte), Integer))
        Me.WhatsAppTextBox.ArrowPersonalized = False
        Me.WhatsAppTextBox.ArrowStyle = Solar.Core.SolarTextBox_.enumArrowStyle.Rectangle
        Me.WhatsAppTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.WhatsAppTextBox.BorderColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.WhatsAppTextBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.WhatsAppTextBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.WhatsAppTextBox.Font = New System.Drawing.Font("Segoe UI", 15.0!)
        Me.WhatsAppTextBox.FontSize = Solar.Core.SolarTextBox_.MetroTextBoxSize.Large
        Me.WhatsAppTextBox.Location = New System.Drawing.Point(27, 156)
        Me.WhatsAppTextBox.MaxLength = 150
        Me.WhatsAppTextBox.MEUBloqueiaDigitacao = Solar.Core.SolarTextBox_.BloqueiaDigitacao.Desbloqueado
        Me.WhatsAppTextBox.MEUDecimais = 2
        Me.WhatsAppTextBox.MEUFocusColor = System.Drawing.Color.Gold
        Me.WhatsAppTextBox.MEULostFocusColor = System.Drawing.Color.White
        Me.WhatsAppTextBox.MEUObrigatorio = Solar.Core.SolarTextBox_.Obrigatorio.Desbloqueado
        Me.WhatsAppTextBox.MEUPassaFoco = Solar.Core.SimNao.Não
        Me.WhatsAppTextBox.MEUPercentagem = Solar.Core.SolarTextBox_.SimNao2.Não
        Me.WhatsAppTextBox.MEUTipodeCampo = Solar.Core.SolarTextBox_.TipoCampo.Telefone
        Me.WhatsAppTextBox.Name = "tztZap"
        Me.WhatsAppTextBox.PassaFoco = Me.txtEmail
        Me.WhatsAppTextBox.Size = New System.Drawing.Size(234, 34)
        Me.WhatsAppTextBox.SizeHeight = 25
        Me.WhatsAppTextBox.TabIndex = 1118
        Me.WhatsAppTextBox.UF = Nothing
        Me.WhatsAppTextBox.WaterMarkColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.WhatsAppTextBox.WaterMarkOption = Solar.Core.SolarTextBox_.WaterMarkOP.Personalizado
        Me.WhatsAppTextBox.WaterMarkText = "EX: 65900000000"
        '
        'SolarLabel1
        '
        Me.SolarLabel1.AutoSize = True
        Me.SolarLabel1.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.SolarLabel1.FontSize = Solar.Core.SolarLabel.MetroLabelSize.Small
        Me.SolarLabel1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(35, Byte), Integer), CType(CType(46, Byte), Integer))
        Me.SolarLabel1.Location = New System.Drawing.Point(23, 227)
        Me.SolarLabel1.Margin = New System.Windows.Forms.Padding(3)
        Me.SolarLabel1.Name = "SolarLabel1"
        Me.SolarLabel1.Size = New System.Drawing.Size(94, 19)
        Me.SolarLabel1.TabIndex = 78319
        Me.SolarLabel1.Text = "Seu Logotipo "
        '
        'txtCidade
        '
        Me.txtCidade.ArrowColor = System.Drawing.Color.FromArgb(CType(CType(74, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(132, Byte), Integer))
        Me.txtCidade.ArrowPersonalized = False
        Me.txtCidade.ArrowStyle = Solar.Core.SolarTextBox_.enumArrowStyle.Rectangle
        Me.txtCidade.BackColor = System.Drawing.SystemColors.Window
        Me.txtCidade.BorderColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.txtCidade.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCidade.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtCidade.Font = New System.Drawing.Font("Segoe UI", 18.0!)
        Me.txtCidade.FontSize = Solar.Core.SolarTextBox_.MetroTextBoxSize.Large
        Me.txtCidade.Location = New System.Drawing.Point(117, 81)
        Me.txtCidade.MaxLength = 150
        Me.txtCidade.MEUBloqueiaDigitacao = Solar.Core.SolarTextBox_.BloqueiaDigitacao.Desbloqueado
        Me.txtCidade.MEUDecimais = 2
        Me.txtCidade.MEUFocusColor = System.Drawing.Color.Gold
        Me.txtCidade.MEULostFocusColor = System.Drawing.Color.White
        Me.txtCidade.MEUObrigatorio = Solar.Core.SolarTextBox_.Obrigatorio.Desbloqueado
        Me.txtCidade.MEUPassaFoco = Solar.Core.SimNao.Não
        Me.txtCidade.MEUPercentagem = Solar.Core.SolarTextBox_.SimNao2.Não
        Me.txtCidade.MEUTipodeCampo = Solar.Core.SolarTextBox_.TipoCampo._Vazio
        Me.txtCidade.Name = "txtCidade"
        Me.txtCidade.PassaFoco = Me.WhatsAppTextBox
        Me.txtCidade.Size = New System.Drawing.Size(422, 39)
        Me.txtCidade.SizeHeight = 25
        Me.txtCidade.TabIndex = 1115
        Me.txtCidade.UF = Nothing
        Me.txtCidade.WaterMarkColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.txtCidade.WaterMarkOption = Solar.Core.SolarTextBox_.WaterMarkOP.Personalizado
        Me.txtCidade.WaterMarkText = "Informe a Cidade"
        '
        'StateComboBox
        '
        Me.StateComboBox.ArrowColor = System.Drawing.Color.FromArgb(CType(CType(74, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(132, Byte), Integer))
        Me.StateComboBox.ArrowPersonalized = False
        Me.StateComboBox.ArrowStyle = Solar.Core.SolarComboBox_.enumArrowStyle.Rectangle
        Me.StateComboBox.BorderColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.StateComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.StateComboBox.Font = New System.Drawing.Font("Segoe UI", 17.0!)
        Me.StateComboBox.FontSize = Solar.Core.SolarComboBox_.MetroTextBoxSize.Large
        Me.StateComboBox.FormattingEnabled = True
        Me.StateComboBox.HighlightColor = System.Drawing.SystemColors.ActiveCaption
        Me.StateComboBox.ItemHeight = 31
        Me.StateComboBox.Items.AddRange(New Object() {"AC", "AL", "AM", "AP", "BA", "CE", "DF", "ES", "GO", "MA", "MG", "MS", "MT", "PA", "PB", "PE", "PI", "PR", "RJ", "RN", "RO", "RR", "RS", "SC", "SE", "SP", "TO"})
        Me.StateComboBox.Location = New System.Drawing.Point(29, 81)
        Me.StateComboBox.MEUBloqueiaDigitacao = Solar.Core.SolarComboBox_.BloqueiaDigitacao.Desbloqueado
        Me.StateComboBox.MEUFocusColor = System.Drawing.Color.Gold
        Me.StateComboBox.MEULostFocusColor = System.Drawing.Color.White
        Me.StateComboBox.MEUPassaFoco = Solar.Core.SimNao.Não
        Me.StateComboBox.MEUWatermark = "Opcional"
        Me.StateComboBox.Name = "cboUF"
        Me.StateComboBox.PassaFoco = Me.txtCidade
        Me.StateComboBox.Size = New System.Drawing.Size(82, 39)
        Me.StateComboBox.SizeHeight = 25
        Me.StateComboBox.TabIndex = 1113
        Me.StateComboBox.WaterMarkColor = System.Drawing.Color.Silver
        Me.StateComboBox.WaterMarkOption = Solar.Core.SolarComboBox_.WaterMarkOP.Padrao
        Me.StateComboBox.WaterMarkText = "Opcional"
        '
        'txtPortaMysql
        '
        Me.txtPortaMysql.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtPortaMysql.ArrowColor = System.Drawing.Color.FromArgb(CType(CType(74, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(132, Byte), Integer))
        Me.txtPortaMysql.ArrowPersonalized = False
        Me.txtPortaMysql.ArrowStyle = Solar.Core.SolarTextBox_.enumArrowStyle.Rectangle
        Me.txtPortaMysql.BackColor = System.Drawing.SystemColors.Window
        Me.txtPortaMysql.BorderColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.txtPortaMysql.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPortaMysql.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtPortaMysql.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.txtPortaMysql.FontSize = Solar.Core.SolarTextBox_.MetroTextBoxSize.Small
        Me.txtPortaMysql.Location = New System.Drawing.Point(401, 215)
        Me.txtPortaMysql.MEUBloqueiaDigitacao = Solar.Core.SolarTextBox_.BloqueiaDigitacao.Desbloqueado
        Me.txtPortaMysql.MEUDecimais = 2
        Me.txtPortaMysql.MEUFocusColor = System.Drawing.Color.Gold
        Me.txtPortaMysql.MEULostFocusColor = System.Drawing.Color.White
        Me.txtPortaMysql.MEUObrigatorio = Solar.Core.SolarTextBox_.Obrigatorio.Desbloqueado
        Me.txtPortaMysql.MEUPassaFoco = Solar.Core.SimNao.Sim
        Me.txtPortaMysql.MEUPercentagem = Solar.Core.SolarTextBox_.SimNao2.Não
        Me.txtPortaMysql.MEUTipodeCampo = Solar.Core.SolarTextBox_.TipoCampo._Vazio
        Me.txtPortaMysql.Name = "txtPortaMysql"
        Me.txtPortaMysql.PassaFoco = Nothing
        Me.txtPortaMysql.Size = New System.Drawing.Size(95, 25)
        Me.txtPortaMysql.SizeHeight = 25
        Me.txtPortaMysql.TabIndex = 78118
        Me.txtPortaMysql.Text = My.Settings.PortaMysql
        Me.txtPortaMysql.UF = Nothing
        Me.txtPortaMysql.WaterMarkColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.txtPortaMysql.WaterMarkOption = Solar.Core.SolarTextBox_.WaterMarkOP.Personalizado
        Me.txtPortaMysql.WaterMarkText = "Obrigatório"
        '
        'txtIPMysql
        '
        Me.txtIPMysql.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtIPMysql.ArrowColor = System.Drawing.Color.FromArgb(CType(CType(74, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(132, Byte), Integer))
        Me.txtIPMysql.ArrowPersonalized = False
        Me.txtIPMysql.ArrowStyle = Solar.Core.SolarTextBox_.enumArrowStyle.Rectangle
        Me.txtIPMysql.BackColor = System.Drawing.SystemColors.Window
        Me.txtIPMysql.BorderColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.txtIPMysql.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtIPMysql.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtIPMysql.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.txtIPMysql.FontSize = Solar.Core.SolarTextBox_.MetroTextBoxSize.Small
        Me.txtIPMysql.Location = New System.Drawing.Point(301, 215)
        Me.txtIPMysql.MEUBloqueiaDigitacao = Solar.Core.SolarTextBox_.BloqueiaDigitacao.Desbloqueado
        Me.txtIPMysql.MEUDecimais = 2
        Me.txtIPMysql.MEUFocusColor = System.Drawing.Color.Gold
        Me.txtIPMysql.MEULostFocusColor = System.Drawing.Color.White
        Me.txtIPMysql.MEUObrigatorio = Solar.Core.SolarTextBox_.Obrigatorio.Desbloqueado
        Me.txtIPMysql.MEUPassaFoco = Solar.Core.SimNao.Sim
        Me.txtIPMysql.MEUPercentagem = Solar.Core.SolarTextBox_.SimNao2.Não
        Me.txtIPMysql.MEUTipodeCampo = Solar.Core.SolarTextBox_.TipoCampo._Vazio
        Me.txtIPMysql.Name = "txtIPMysql"
        Me.txtIPMysql.PassaFoco = Nothing
        Me.txtIPMysql.Size = New System.Drawing.Size(95, 25)
        Me.txtIPMysql.SizeHeight = 25
        Me.txtIPMysql.TabIndex = 78116
        Me.txtIPMysql.Text = My.Settings.IpServidorMysql
        Me.txtIPMysql.UF = Nothing
        Me.txtIPMysql.WaterMarkColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.txtIPMysql.WaterMarkOption = Solar.Core.SolarTextBox_.WaterMarkOP.Personalizado
        Me.txtIPMysql.WaterMarkText = "Obrigatório"
        '
        'MetroLabel44
        '
        Me.MetroLabel44.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.MetroLabel44.AutoSize = True
        Me.MetroLabel44.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.MetroLabel44.FontSize = Solar.Core.SolarLabel.MetroLabelSize.Small
        Me.MetroLabel44.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(35, Byte), Integer), CType(CType(46, Byte), Integer))
        Me.MetroLabel44.Location = New System.Drawing.Point(297, 193)
        Me.MetroLabel44.Margin = New System.Windows.Forms.Padding(3)
        Me.MetroLabel44.Name = "MetroLabel44"
        Me.MetroLabel44.Size = New System.Drawing.Size(139, 19)
        Me.MetroLabel44.TabIndex = 78117
        Me.MetroLabel44.Text = "Ip do servidor / Porta"
        '
        'frmInstalador
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(604, 423)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnNovaEmpresa)
        Me.Controls.Add(Me.pnEstado)
        Me.Controls.Add(Me.pnInicio)
        Me.Controls.Add(Me.pnMigrando)
        Me.Controls.Add(Me.pnConcluido)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmInstalador"
        Me.Style = MetroFramework.MetroColorStyle.Red
        Me.Text = "Aurora Software"
        Me.pnInicio.ResumeLayout(False)
        Me.pnInicio.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnUninfeFalha.ResumeLayout(False)
        Me.pnUninfeFalha.PerformLayout()
        CType(Me.PictureBox8, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnDadosFalha.ResumeLayout(False)
        Me.pnDadosFalha.PerformLayout()
        CType(Me.PictureBox9, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnPastasSolarFalha.ResumeLayout(False)
        Me.pnPastasSolarFalha.PerformLayout()
        CType(Me.PictureBox11, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picFiscalOpen, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox16, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox15, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ExitPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox14, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picFoto, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox17, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnConcluido.ResumeLayout(False)
        Me.pnConcluido.PerformLayout()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnMigrando.ResumeLayout(False)
        Me.pnMigrando.PerformLayout()
        CType(Me.PictureBox13, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnPastasSolar.ResumeLayout(False)
        Me.pnPastasSolar.PerformLayout()
        CType(Me.PictureBox12, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnDados.ResumeLayout(False)
        Me.pnDados.PerformLayout()
        CType(Me.PictureBox10, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnUninfe.ResumeLayout(False)
        Me.pnUninfe.PerformLayout()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnNovaEmpresa.ResumeLayout(False)
        Me.pnNovaEmpresa.PerformLayout()
        Me.groupFiscal.ResumeLayout(False)
        Me.groupFiscal.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.pnComplete.ResumeLayout(False)
        Me.pnComplete.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.pnEstado.ResumeLayout(False)
        Me.pnEstado.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
