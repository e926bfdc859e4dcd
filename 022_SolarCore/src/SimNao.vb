''' <summary>A yes/no choice of the Solar controls' properties.</summary>
Public Enum SimNao
    Não = 0
    Sim = 1
End Enum
