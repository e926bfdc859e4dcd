''' <summary>
''' Holds values with no logic. ID is a nullable integer yet starts at 0, and CProd is a plain
''' integer at 0. Text fields start empty, while the doubles, booleans and CTEC start as Nothing
''' until set.
''' </summary>
Public Class TMP_POS
    Public Property ID As Integer? = 0
    Public Property Doc As String = ""
    Public Property CProd As Integer = 0
    Public Property NProd As String = ""
    Public Property Ref As String = ""
    Public Property Un As String = ""
    Public Property Quant As Double?
    Public Property CUn As Double?
    Public Property VUn1 As Double?
    Public Property VUn2 As Double?
    Public Property VTot As Double?
    Public Property ADesc As Double?
    Public Property chkEdit As Boolean?

    Public Property Cid As String = ""
    Public Property Desab As Boolean?
    Public Property Atend As Double?
    Public Property CTEC As Integer?
End Class
