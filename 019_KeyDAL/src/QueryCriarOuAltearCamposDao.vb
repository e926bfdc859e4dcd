''' <summary>Runs one statement that creates or alters tables or columns.</summary>
Public Class QueryCriarOuAltearCamposDao
    Public Function CriarouAlterarCamposQuery(ByVal sql As String) As Boolean
        ComandoSimples.Executar(sql)
        Return True
    End Function
End Class
