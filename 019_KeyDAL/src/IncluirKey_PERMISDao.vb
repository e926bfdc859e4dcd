''' <summary>Grants (or, with status False, records without granting) a module to a user.</summary>
Public Class IncluirKey_PERMISDao
    Public Function IncluirKey_PERMIS(ByVal CModulo As Integer, ByVal CUsuario As Integer, ByVal Chave As String, ByVal status As Boolean) As Boolean
        ComandoSimples.Executar("INSERT INTO KEY_PERMIS (CModulo, CUsuario, Chave, Status) VALUES (@p0, @p1, @p2, @p3)",
                                CModulo, CUsuario, Chave, status)
        Return True
    End Function
End Class
