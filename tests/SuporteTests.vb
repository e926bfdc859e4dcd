Imports System.IO
Imports System.Windows.Forms
Imports ClosedXML.Excel
Imports Xunit

''' <summary>The support libraries: log, message box, text box and grid export (windows under Xvfb).</summary>
<Collection("Janelas")>
Public Class SuporteTests

    <Fact>
    Sub KeyLogEscreveEAcrescenta()
        Dim pasta = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Dim log As New Key.LOG.KeyLog()
        log.Log(pasta, "primeira", "Erros SINC")
        log.Log(pasta, "segunda", "Erros SINC")
        Assert.Equal({"primeira", "segunda"}, File.ReadAllLines(Path.Combine(pasta, "Erros SINC.txt")))
        Directory.Delete(pasta, True)
    End Sub

    <Theory>
    <InlineData(DialogResult.Yes)>
    <InlineData(DialogResult.No)>
    Sub MensagemTipo5RespondeSimOuNao(resposta As DialogResult)
        Dim caixa As New Solar.Core.MetroMessageBox("Sucesso!", "Gostaria de abrir o arquivo?", 5, 0, "", "", False, False, "")
        Dim resultado As DialogResult
        Responder(resposta, Nothing, Sub() resultado = caixa.ShowDialog())
        Assert.Equal(resposta, resultado)
    End Sub

    <Fact>
    Sub CepAceitaSoDigitos()
        Dim cep As New CaixaDeTeste With {.MEUTipodeCampo = Solar.Core.SolarTextBox_.TipoCampo.Cep}
        Assert.True(cep.Aceita("7"c))
        Assert.False(cep.Aceita("a"c))
        Assert.True(New CaixaDeTeste().Aceita("a"c))
    End Sub

    <Fact>
    Sub ExportaGradeParaXlsx()
        Microsoft.Win32.Registry.ClassesRoot.CreateSubKey("Excel.Application").Close()
        ' Mono's file dialog opens on the user's Desktop folder and stops on an error box without it.
        Directory.CreateDirectory(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "Desktop"))
        Dim arquivo = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".xlsx")
        Dim grade As New DataGridView With {.AllowUserToAddRows = False, .ColumnCount = 2}
        grade.Columns(0).HeaderText = "Codigo"
        grade.Columns(1).HeaderText = "Nome"
        grade.Rows.Add(7, "Ana")
        grade.Rows.Add(8, "Bia")
        ' An Excel the user opened before the export keeps running.
        Dim excel = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), "EXCEL")
        Directory.CreateDirectory(Path.GetDirectoryName(excel))
        File.Copy("/bin/sleep", excel)
        Dim doUsuario = Process.Start(excel, "60")
        Responder(DialogResult.No, arquivo, Sub() Call New Extencoes_Solar.clsExportExcel().ExportExcel(grade))
        Assert.False(doUsuario.HasExited)
        doUsuario.Kill()
        Directory.Delete(Path.GetDirectoryName(excel), True)
        Using pasta As New XLWorkbook(arquivo)
            Dim folha = pasta.Worksheet(1)
            For linha = 0 To 2
                For coluna = 0 To 1
                    Dim esperado = If(linha = 0, grade.Columns(coluna).HeaderText, grade.Rows(linha - 1).Cells(coluna).Value.ToString())
                    Assert.Equal(esperado, folha.Cell(linha + 1, coluna + 1).Value.ToString())
                Next
            Next
        End Using
        File.Delete(arquivo)
    End Sub

    ''' <summary>
    ''' Runs acao while a timer answers the dialogs it opens as a user would: a message box with the
    ''' button that gives resposta, a save dialog by typing arquivo and choosing Save.
    ''' </summary>
    Private Shared Sub Responder(resposta As DialogResult, arquivo As String, acao As Action)
        Using relogio As New Timer With {.Interval = 200}
            AddHandler relogio.Tick,
                Sub()
                    For Each janela In Application.OpenForms.Cast(Of Form)().ToList()
                        Dim botao = If(Botoes(janela).FirstOrDefault(Function(b) b.DialogResult = resposta), Botoes(janela).FirstOrDefault())
                        If TypeOf janela Is Solar.Core.MetroMessageBox AndAlso botao IsNot Nothing Then botao.PerformClick()
                        Dim nome = janela.Controls.OfType(Of ComboBox)().FirstOrDefault(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                        Dim salvar = Botoes(janela).FirstOrDefault(Function(b) b.Text = "Save")
                        If arquivo IsNot Nothing AndAlso nome IsNot Nothing AndAlso salvar IsNot Nothing Then
                            nome.Text = arquivo
                            salvar.PerformClick()
                        End If
                    Next
                End Sub
            relogio.Start()
            acao()
        End Using
    End Sub

    Private Shared Iterator Function Botoes(pai As Control) As IEnumerable(Of Button)
        For Each filho As Control In pai.Controls
            If TypeOf filho Is Button Then Yield DirectCast(filho, Button)
            For Each neto In Botoes(filho)
                Yield neto
            Next
        Next
    End Function

    Private Class CaixaDeTeste
        Inherits Solar.Core.SolarTextBox_

        Function Aceita(tecla As Char) As Boolean
            Dim e As New KeyPressEventArgs(tecla)
            OnKeyPress(e)
            Return Not e.Handled
        End Function
    End Class

End Class
