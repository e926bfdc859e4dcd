Imports System.Diagnostics
Imports System.IO
Imports System.Net.Mime.MediaTypeNames
Imports System.Reflection

Imports Solar.Core
Imports Extencoes_Solar.Solar.Extencao
Imports System.Data.OleDb
Imports Key.BLL
Imports Cadastro.BLL
Imports Vendas.BLL
Imports Compras.BLL

Partial Public Class frmInstalador
    Inherits MetroFramework.Forms.MetroForm

    'Exigido pelo Windows Form Designer

    Public Function IncluirEmpresaLocal(NEmpr As String, Fant As String, [End] As String, Bair As String, Cid As String, UF As String, Cep As String, Fone As String, CGC As String, IE As String, CCid As String, Optional CRT As String = "1", Optional email As String = "", Optional CCusto As Integer = 1, Optional DIAS_PARA_VENCER As Integer = 40, Optional Cadastro As Date = Nothing, Optional CONECTADO As Integer = 1, Optional ULTIMO_LOGIN As Date = Nothing) As Boolean
        IncluirEmpresaLocal = False
        Try
            Try
                Dim Gn As New GENERIC.BLL.ConsultaGenericaBo
                Gn.ConsultaGenerica("DELETE FROM CLIFOR")
                Gn.ConsultaGenerica("DELETE FROM KEY_EMPRESA")
            Catch ex As Exception

            End Try

            IncluirKeyEmpresa = New IncluirKey_EmpresaBo
            IncluirEmpresaLocal = IncluirKeyEmpresa.IncluirKey_Empresa(NEmpr, Fant, ExtencaoSolar.PreparaStringNFe([End].Trim, True), ExtencaoSolar.PreparaStringNFe(Bair.Trim, True), ExtencaoSolar.PreparaStringNFe(Cid.Trim, True), UF.Trim, ExtencaoSolar.PreparaStringNFe(Cep.Trim, True, True), Fone.Trim, CGC.Trim, IE.Trim, CCid.Trim, False, CRT, email.Trim, 1)

            If IncluirEmpresaLocal = False Then Throw New IncluirKey_EmpresaExceptions

            AlterarChaveKeySys = New AlterarValorKey_SysBo
            AlterarChaveKeyUsuario = New AlterarCaminhoDadosKey_UsuarioBo

            IncluirEmpresaLocal = AlterarChaveKeySys.AlterarValorKey_Sys(CGC.Trim, 1, "")

            IncluirEmpresaLocal = AlterarChaveKeySys.AlterarValorKey_Sys(UF.Trim, 13, "")

            If CRT.Trim = "1" Then
                IncluirEmpresaLocal = AlterarChaveKeySys.AlterarValorKey_Sys(1, 95, "")
                IncluirEmpresaLocal = AlterarChaveKeySys.AlterarValorKey_Sys(1, 120, "")
                IncluirEmpresaLocal = AlterarChaveKeySys.AlterarValorKey_Sys("500", 504, "")
            Else
                IncluirEmpresaLocal = AlterarChaveKeySys.AlterarValorKey_Sys(0, 95, "")
                IncluirEmpresaLocal = AlterarChaveKeySys.AlterarValorKey_Sys(0, 120, "")
                IncluirEmpresaLocal = AlterarChaveKeySys.AlterarValorKey_Sys("090", 504, "")
            End If

            IncluirEmpresaLocal = AlterarChaveKeySys.AlterarValorKey_Sys(ExtencaoSolar.PreparaStringNFe(Cid.Trim, True), 20, "")
            IncluirEmpresaLocal = AlterarChaveKeySys.AlterarValorKey_Sys(2, 572, "")
            IncluirEmpresaLocal = AlterarChaveKeySys.AlterarValorKey_Sys(3, 573, "")
            IncluirEmpresaLocal = AlterarChaveKeySys.AlterarValorKey_Sys(1, 574, "")

            Dim stxtStringConexao2 As String = stxtStringConexao.Trim.Replace(Provedor, "")

            Try
                IncluirEmpresaLocal = AlterarChaveKeyUsuario.AlterarCaminhoDadosKey_Usuario(stxtStringConexao2)
            Catch exp As AlterarCaminhoDadosKey_UsuarioExceptions
                frmModalGlobal = New MetroMessageBox("Erro.", "Caminho de Dados não alterado na Key_Usuario.", 2, 0, "", "", False, False, "")
                frmModalGlobal.ShowDialog()
            End Try

            Try
                AdicionarCliente = New AdicionarClienteResumidoBo
                IncluirEmpresaLocal = AdicionarCliente.AdicionarClienteResumido(1, NEmpr, IE.Trim, True, CGC.Trim, ExtencaoSolar.PreparaStringNFe(Cep.Trim, True, True), ExtencaoSolar.PreparaStringNFe(Cid.Trim, True), ExtencaoSolar.PreparaStringNFe(Bair.Trim, True), UF.Trim, CCid.Trim, ExtencaoSolar.PreparaStringNFe([End].Trim, True), email.Trim, Fant, "CLI", False)
                If IncluirEmpresaLocal = False Then Throw New AdicionarClienteResumidoExceptions
            Catch adcr As AdicionarClienteResumidoExceptions

            End Try

            Try
                AdicionarCliente = New AdicionarClienteResumidoBo
                IncluirEmpresaLocal = AdicionarCliente.AdicionarClienteResumido(2, "VENDEDOR", "", False, "", ExtencaoSolar.PreparaStringNFe(Cep.Trim, True, True), ExtencaoSolar.PreparaStringNFe(Cid.Trim, True), ExtencaoSolar.PreparaStringNFe(Bair.Trim, True), UF.Trim, CCid.Trim, ExtencaoSolar.PreparaStringNFe([End].Trim, True), "", "VENDEDOR", "FUN", True)
                If IncluirEmpresaLocal = False Then Throw New AdicionarClienteResumidoExceptions
            Catch adcr As AdicionarClienteResumidoExceptions

            End Try

            Try
                AdicionarCliente = New AdicionarClienteResumidoBo
                IncluirEmpresaLocal = AdicionarCliente.AdicionarClienteResumido(3, "CONSUMIDOR", "", False, "", ExtencaoSolar.PreparaStringNFe(Cep.Trim, True, True), ExtencaoSolar.PreparaStringNFe(Cid.Trim, True), ExtencaoSolar.PreparaStringNFe(Bair.Trim, True), UF.Trim, CCid.Trim, ExtencaoSolar.PreparaStringNFe([End].Trim, True), "", "CONSUMIDOR", "CLI", False)
                If IncluirEmpresaLocal = False Then Throw New AdicionarClienteResumidoExceptions
            Catch adcr As AdicionarClienteResumidoExceptions

            End Try


            Dim drv_ As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location.Trim)
            drv_ = drv_.Replace("BIN", "DRIVERS")

            Dim plat As String = ExtencaoSolar.EncryptINI("Win32", "SamplepassWord")
            ExtencaoSolar.WriteINI("Platf", "Plat", plat, drv_ + "\Doc.ini")
            ExtencaoSolar.WriteINI("Drv/Prov", "Drv", "Access", drv_ + "\Doc.ini") ' DRIVE JOIN

            ExtencaoSolar.WriteINI("DLL", "NDLL", "", drv_ + "\Doc.ini")
            ExtencaoSolar.WriteINI("BEMATECH", "ECF", "", drv_ + "\Doc.ini")
            ExtencaoSolar.WriteINI("LINHAACC", "LINHA", stxtStringConexao2, drv_ + "\Doc.ini")
            ExtencaoSolar.WriteINI("NOMECAMINHODB", "NOMECAMIN", stxtStringConexao2, drv_ + "\Doc.ini")

        Catch exp As Exception
            RegistraEvento("Rotina :  IncluirEmpresaLocal " + exp.Message)
        Finally
            IncluirKeyEmpresa = Nothing
        End Try

    End Function

    Public Sub RegistraEvento(texto As String)

        If Directory.Exists("C:\Join\Log") = False Then Directory.CreateDirectory("C:\Join\Log")
        File.AppendAllText(LogArquivo, Convert.ToString(DateTime.Now.ToString() + ": ") + texto + vbNewLine)

    End Sub

    Private Sub MetroTile3_Click(sender As Object, e As EventArgs) Handles MetroTile3.Click

        Try

            If Me.txtxFant.Text.Trim <> "" Then

                Dim NomeEmpresa As String = Me.txtxFant.Text.Trim
                Dim NomeCurto As String = ""

                Try
                    NomeCurto = NomeEmpresa.Substring(0, NomeEmpresa.IndexOf(" "))
                Catch ex As Exception
                    NomeCurto = NomeEmpresa
                End Try

                If File.Exists("C:\JOIN\DADOS\" & NomeCurto & ".mdb") Then NomeCurto = NomeCurto & Me.txtCNPJ_CPF.Text.Trim

                Me.txtNomeDaBasedeDados.Text = NomeCurto
                Me.txtResponsavel.Text = NomeCurto

            Else
                If Me.txtCNPJ_CPF.Text.Trim.Length = 11 Then
                    'Verifica CPF
                    If ExtencaoSolar.validaCPF(Me.txtCNPJ_CPF.Text.Trim) = False Then Exit Sub

                    PictureBox14_Click(Nothing, Nothing)

                    Me.txtxNome.Focus()

                End If

                frmModalGlobal = New MetroMessageBox("Erro inesperado.", "Uma empresa precisa de um nome, preencha os campos Obrigatórios, verifique.", 6, 0, "", "", False, False, "")
                frmModalGlobal.ShowDialog()

                Exit Sub
            End If

            If CheckBox1.Checked = True Then

                frmModalGlobal = New MetroMessageBox("Erro inesperado.", "Você precisa estar conectado a internet para continuar, por favor, verifique.", 6, 0, "", "", False, False, "")
                frmModalGlobal.ShowDialog()

                Exit Sub

            Else
                If primeirasValidacoes() = False Then

                    frmModalGlobal = New MetroMessageBox("Erro inesperado.", "Alguns campos não foram preenchidos, por favor, verifique.", 6, 0, "", "", False, False, "")
                    frmModalGlobal.ShowDialog()

                    Exit Sub
                End If

            End If

            IncluirEmpresaNoBubble()

        Catch ex As Exception
            Exit Sub
        End Try

    End Sub

    Private Sub txtxMun_TextChanged(sender As Object, e As EventArgs) Handles MunicipalityTextBox.TextChanged

    End Sub

    Private Sub txtEmail_KeyDown(sender As Object, e As KeyEventArgs) Handles txtEmail.KeyDown

        If e.KeyCode = Keys.Enter Then
            If Me.txtEmail.Text.Trim <> "" Then
                Dim bValida As Boolean = ExtencaoSolar.ValidaEmail2(Me.txtEmail.Text)
                If bValida Then
                    Me.txtEmail.Text = Me.txtEmail.Text
                Else
                    txtEmail.Focus()
                    frmModalGlobal = New MetroMessageBox("Informe um e-mail válido.", "Por favor informe um e-mail válido o padrão geralmente é xxx@gmail.com." & vbNewLine & "Lembre-se que esta informação é a que sairá em seus relatórios, notas fiscais, pedidos e orçamentos de vendas.", 6, 0, "", "", False, False, "")
                    frmModalGlobal.ShowDialog()
                End If
            End If

        End If

    End Sub

    Private Sub picFiscalOpen_Click(sender As Object, e As EventArgs) Handles picFiscalOpen.Click

        Me.groupFiscal.Location = New Point(16, 144)
        Me.groupFiscal.Size = New Size(539, 158)

        Me.picFiscalOpen.Visible = False
        Me.PictureBox16.Visible = True
        Me.MetroTile3_1.Visible = False
        Me.MetroTile3.Visible = True

    End Sub


    Private Sub PictureBox16_Click(sender As Object, e As EventArgs) Handles PictureBox16.Click

        Me.groupFiscal.Location = New Point(16, 144)
        Me.groupFiscal.Size = New Size(539, 24)

        Me.picFiscalOpen.Visible = True
        Me.PictureBox16.Visible = False
        Me.MetroTile3_1.Visible = True
        Me.MetroTile3.Visible = False
    End Sub

    Private Sub MetroTile3_2_Click(sender As Object, e As EventArgs) Handles MetroTile3_2.Click

        MetroTile3_Click(Nothing, Nothing)

    End Sub


    Private Sub MetroTile3_1_Click(sender As Object, e As EventArgs) Handles MetroTile3_1.Click

        MetroTile3_Click(Nothing, Nothing)

    End Sub

    Private Sub PictureBox17_Click(sender As Object, e As EventArgs) Handles PictureBox17.Click

        If Me.chkMigrando.Checked Then
            ControlaPanels(2)
        End If

    End Sub

    Private Sub MetroLabel1_Click(sender As Object, e As EventArgs) Handles MetroLabel1.Click

    End Sub

    Private Sub MetroTile3_Click_1(sender As Object, e As EventArgs)


        MetroTile3_Click(Nothing, Nothing)
    End Sub

    Private Sub txtxMun_Leave(sender As Object, e As EventArgs) Handles MunicipalityTextBox.Leave

        CarregaDadosIBGE(Me.txtUF.Text.Trim, Me.MunicipalityTextBox.Text.Trim, False, Nothing)

    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
