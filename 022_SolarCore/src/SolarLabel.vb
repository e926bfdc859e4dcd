''' <summary>The label of the forms.</summary>
Public Class SolarLabel
    Inherits Label

    Public Enum MetroLabelSize
        Small
    End Enum

    Public Property FontSize As MetroLabelSize
End Class
