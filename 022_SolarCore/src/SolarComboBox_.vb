''' <summary>
''' The combo box of the forms, with CampoSolar's focus colours, Enter key and watermark (shown
''' while no item is chosen). The other settings are kept for the forms that read them.
''' </summary>
Public Class SolarComboBox_
    Inherits ComboBox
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

    Public Enum WaterMarkOP
        Padrao
    End Enum

    Private ReadOnly comportamento As CampoSolar
    Private marcaDagua As String = ""

    Public Sub New()
        comportamento = New CampoSolar(Me, Function() Text.Length = 0)
        AddHandler SelectedIndexChanged, Sub() comportamento.Atualizar()
    End Sub

    Public Property ArrowColor As Color
    Public Property ArrowPersonalized As Boolean
    Public Property ArrowStyle As enumArrowStyle
    Public Property BorderColor As Color
    Public Property FontSize As MetroTextBoxSize
    Public Property HighlightColor As Color
    Public Property MEUBloqueiaDigitacao As BloqueiaDigitacao
    Public Property MEUFocusColor As Color = Color.Gold Implements ICampoSolar.MEUFocusColor
    Public Property MEULostFocusColor As Color = Color.White Implements ICampoSolar.MEULostFocusColor
    Public Property MEUPassaFoco As SimNao Implements ICampoSolar.MEUPassaFoco
    Public Property MEUWatermark As String
    Public Property PassaFoco As Control Implements ICampoSolar.PassaFoco
    Public Property SizeHeight As Integer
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

End Class
