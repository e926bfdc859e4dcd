' Stand-in for the MetroFramework library: its controls, each on the matching WinForms control.

Namespace Controls

    Public Class MetroButton
        Inherits Button

        Public Property Style As MetroColorStyle
        Public Property Theme As MetroThemeStyle
        Public Property UseSelectable As Boolean
    End Class

    Public Class MetroCheckBox
        Inherits CheckBox

        Public Property FontSize As MetroCheckBoxSize
        Public Property FontWeight As MetroCheckBoxWeight
        Public Property Style As MetroColorStyle
        Public Property UseSelectable As Boolean
    End Class

    Public Class MetroRadioButton
        Inherits RadioButton

        Public Property Style As MetroColorStyle
        Public Property UseSelectable As Boolean
    End Class

    Public Class MetroLabel
        Inherits Label

        Public Property FontSize As MetroLabelSize
        Public Property FontWeight As MetroLabelWeight
        Public Property UseCustomBackColor As Boolean
        Public Property UseCustomForeColor As Boolean
        Public Property UseStyleColors As Boolean
    End Class

    Public Class MetroPanel
        Inherits Panel

        Public Property HorizontalScrollbarBarColor As Boolean
        Public Property HorizontalScrollbarHighlightOnWheel As Boolean
        Public Property HorizontalScrollbarSize As Integer
        Public Property VerticalScrollbarBarColor As Boolean
        Public Property VerticalScrollbarHighlightOnWheel As Boolean
        Public Property VerticalScrollbarSize As Integer
    End Class

    Public Class MetroProgressBar
        Inherits ProgressBar

        Public Property Style As MetroColorStyle
    End Class

    ''' <summary>A text box; CustomButton is its side button, which the forms keep hidden.</summary>
    Public Class MetroTextBox
        Inherits TextBox

        Public ReadOnly Property CustomButton As New MetroButton With {.Visible = False}
        Public Property FontSize As MetroTextBoxSize
        Public Property Icon As Image
        Public Property PromptText As String
        Public Property UseSelectable As Boolean
        Public Property WaterMark As String
        Public Property WaterMarkColor As Color
        Public Property WaterMarkFont As Font
    End Class

    ''' <summary>A button shown as a tile: TileImage and TileImageAlign are the button's image.</summary>
    Public Class MetroTile
        Inherits Button

        Private estilo As MetroColorStyle

        Public Property ActiveControl As Control
        Public Property TileTextFontSize As MetroTileTextSize
        Public Property TileTextFontWeight As MetroTileTextWeight
        Public Property UseSelectable As Boolean

        Public Property TileImage As Image
            Get
                Return Image
            End Get
            Set(value As Image)
                Image = value
            End Set
        End Property

        Public Property TileImageAlign As ContentAlignment
            Get
                Return ImageAlign
            End Get
            Set(value As ContentAlignment)
                ImageAlign = value
            End Set
        End Property

        ''' <summary>The tile's colour: white text on the style's colour.</summary>
        Public Property Style As MetroColorStyle
            Get
                Return estilo
            End Get
            Set(value As MetroColorStyle)
                estilo = value
                BackColor = {Color.DodgerBlue, Color.SeaGreen, Color.Crimson}(value)
                ForeColor = Color.White
            End Set
        End Property
    End Class

End Namespace
