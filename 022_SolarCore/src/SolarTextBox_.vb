''' <summary>
''' The text box of the forms. Besides CampoSolar's focus colours, Enter key and watermark, the
''' keyboard accepts only digits in a Cep or Telefone field (MEUTipodeCampo). The other MEU…, Arrow…,
''' BorderColor, SizeHeight and UF settings are kept for the forms that read them.
''' </summary>
Public Class SolarTextBox_
    Inherits TextBox
    Implements ICampoSolar

    Public Enum enumArrowStyle
        Rectangle
    End Enum

    Public Enum MetroTextBoxSize
        Small
        Large
    End Enum

    Public Enum BloqueiaDigitacao
        Desbloqueado
    End Enum

    Public Enum Obrigatorio
        Desbloqueado
        Bloqueado
    End Enum

    Public Enum SimNao2
        Não
    End Enum

    Public Enum TipoCampo
        _Vazio
        Cep
        EMAIL
        Telefone
    End Enum

    Public Enum WaterMarkOP
        Padrao
        Personalizado
    End Enum

    Private ReadOnly comportamento As CampoSolar
    Private marcaDagua As String = ""

    Public Sub New()
        comportamento = New CampoSolar(Me, Function() TextLength = 0)
    End Sub

    Public Property ArrowColor As Color
    Public Property ArrowPersonalized As Boolean
    Public Property ArrowStyle As enumArrowStyle
    Public Property BorderColor As Color
    Public Property FontSize As MetroTextBoxSize
    Public Property MEUBloqueiaDigitacao As BloqueiaDigitacao
    Public Property MEUDecimais As Integer
    Public Property MEUFocusColor As Color = Color.Gold Implements ICampoSolar.MEUFocusColor
    Public Property MEULostFocusColor As Color = Color.White Implements ICampoSolar.MEULostFocusColor
    Public Property MEUObrigatorio As Obrigatorio
    Public Property MEUPassaFoco As SimNao Implements ICampoSolar.MEUPassaFoco
    Public Property MEUPercentagem As SimNao2
    Public Property MEUTipodeCampo As TipoCampo
    Public Property PassaFoco As Control Implements ICampoSolar.PassaFoco
    Public Property SizeHeight As Integer
    Public Property UF As String
    Public Property WaterMarkColor As Color = Color.Gray Implements ICampoSolar.WaterMarkColor
    Public Property WaterMarkOption As WaterMarkOP

    Public Property WaterMarkText As String Implements ICampoSolar.WaterMarkText
        Get
            Return marcaDagua
        End Get
        Set(value As String)
            marcaDagua = value
            comportamento.Atualizar()
        End Set
    End Property

    Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
        If (MEUTipodeCampo = TipoCampo.Cep OrElse MEUTipodeCampo = TipoCampo.Telefone) AndAlso
           Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
        MyBase.OnKeyPress(e)
    End Sub

End Class
