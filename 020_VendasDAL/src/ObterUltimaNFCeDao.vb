''' <summary>
''' The NFC-e numbers, kept in CONTROLE_NFCE (see NumeradorDao).
''' </summary>
Public Class ObterUltimaNFCeDao
    Inherits NumeradorDao

    Public Sub New()
        MyBase.New("CONTROLE_NFCE")
    End Sub

    ''' <summary>
    ''' The number after the highest NFC-e number taken, or 1 when none is taken.
    ''' </summary>
    Public Function ObterUltimaNFCe() As Integer
        Return ProximoNumero()
    End Function

    Public Function ModificoStatusUltimoNUmeroNFC(numero As String, status As Integer) As Boolean
        Return ModificarStatus(numero, status)
    End Function
End Class
