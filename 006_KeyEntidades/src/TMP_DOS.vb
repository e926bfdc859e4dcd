''' <summary>
''' Carries a set of values with no logic of its own. Text properties default to empty strings, so
''' readers see Nothing there only if it is assigned. Integer, date, double and boolean properties
''' are nullable and start as Nothing, letting callers tell an unset value from zero or False.
''' </summary>
Public Class TMP_DOS
    Public Property Doc As String = ""
    Public Property CCliFor As Integer?
    Public Property NCliFor As String = ""
    Public Property CCOI As Integer?
    Public Property CLocal As Integer?
    Public Property CVend As Integer?
    Public Property DEmis As Date?
    Public Property CVeic As Integer?
    Public Property Placa As String = ""
    Public Property VProd As Double?
    Public Property VServ As Double?
    Public Property Bruto As Double?
    Public Property SubTot As Double?
    Public Property Acresc As Double?
    Public Property iDesc As Double?
    Public Property Desc As Double?
    Public Property VDoc As Double?
    Public Property Obs As String = ""
    Public Property ObsOS As String = ""
    Public Property Cid As String = ""
    Public Property Desab As Boolean?
    Public Property STATUS As String = ""
    Public Property CTEC As Integer?

End Class
