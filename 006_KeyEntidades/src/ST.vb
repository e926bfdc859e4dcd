''' <summary>
''' Holds five text properties that start as empty strings, plus an integer ID.
''' </summary>
Public Class ST

    Public Property CST As String = ""
    Public Property NST As String = ""
    Public Property _OBS1 As String = ""
    Public Property _OBS2 As String = ""
    Public Property _UF As String = ""

    Public Property ID As Integer
End Class
