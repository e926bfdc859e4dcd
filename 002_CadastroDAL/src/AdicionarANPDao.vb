Public Class AdicionarANPDao
    Public Function AdicionarANP(ByVal CANP As String, ByVal NANP As String) As Boolean
        ComandoSimples.Executar("INSERT INTO ANP (CANP, NANP) VALUES (@p0, @p1)", CANP, NANP)
        Return True
    End Function
End Class
