''' <summary>
''' Carries one record as auto-implemented properties with no logic. Strings default to empty,
''' numbers to zero, and COmp and COmpAuto to False, while DMOv, DVenc and DCompBco are nullable and
''' stay Nothing until assigned.
''' </summary>
Public Class CX_CARTAO
    Public Property ID As Integer = 0
    Public Property DMOv As Date?
    Public Property DVenc As Date?
    Public Property CCLifor As Integer = 0
    Public Property NCLIFOR As String = ""
    Public Property CBand As Integer = 0
    Public Property NBand As String = ""
    Public Property DOC As String = ""
    Public Property Origem As String = ""
    Public Property COmp As Boolean = False
    Public Property COmpAuto As Boolean = False
    Public Property CBco As Integer = 0
    Public Property NBCO As String = ""
    Public Property DCompBco As DateTime?
    Public Property VALOR As Double = 0
    Public Property OBS As String = ""
End Class
