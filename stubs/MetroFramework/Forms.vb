' Stand-in for the MetroFramework library: its form and components, on the WinForms ones.

Namespace Forms

    Public Class MetroForm
        Inherits Form

        Public Property Style As MetroColorStyle
    End Class

End Namespace

Namespace Components

    Public Class MetroStyleManager
        Inherits System.ComponentModel.Component
    End Class

    Public Class MetroToolTip
        Inherits ToolTip

        Public Property Style As MetroColorStyle
        Public Property StyleManager As MetroStyleManager
        Public Property Theme As MetroThemeStyle
    End Class

End Namespace
