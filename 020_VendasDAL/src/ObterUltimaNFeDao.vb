''' <summary>
''' The NF-e numbers, kept in CONTROLE_NFE (see NumeradorDao).
''' </summary>
Public Class ObterUltimaNFeDao
    Inherits NumeradorDao

    Public Sub New()
        MyBase.New("CONTROLE_NFE")
    End Sub

    ''' <summary>
    ''' The number after the highest NF-e number taken, or 1 when none is taken.
    ''' </summary>
    Public Function ObterUltimaNFe() As Integer
        Return ProximoNumero()
    End Function

    Public Function ModificoStatusUltimoNUmeroNF(numero As String, status As Integer) As Boolean
        Return ModificarStatus(numero, status)
    End Function
End Class
