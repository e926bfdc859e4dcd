' Stand-in for the MetroFramework library: the style enums with the values the forms set.

Public Enum MetroColorStyle
    Blue
    Green
    Red
End Enum

Public Enum MetroThemeStyle
    Light
End Enum

Public Enum MetroCheckBoxSize
    Tall
End Enum

Public Enum MetroCheckBoxWeight
    Bold
End Enum

Public Enum MetroLabelSize
    Tall
End Enum

Public Enum MetroLabelWeight
    Bold
End Enum

Public Enum MetroTextBoxSize
    Medium
    Tall
End Enum

Public Enum MetroTileTextSize
    Tall
End Enum

Public Enum MetroTileTextWeight
    Bold
End Enum
