''' <summary>
''' The CT-e numbers, kept in CONTROLE_CTE (see NumeradorDao).
''' </summary>
Public Class ObterUltimaCTeDao
    Inherits NumeradorDao

    Public Sub New()
        MyBase.New("CONTROLE_CTE")
    End Sub

    ''' <summary>
    ''' Creates the table when it is missing, then adds the numbers as AdicionaNumeradoresAtabela.
    ''' </summary>
    Public Function AdicionarNumeradoresCTEe(Loops As Integer, apartirdDO As Integer) As Boolean
        TabelaExiste()
        Return AdicionaNumeradoresAtabela(Loops, apartirdDO)
    End Function
End Class
