''' <summary>The text box of the forms.</summary>
Public Class SolarTextBox_
    Inherits TextBox
End Class
