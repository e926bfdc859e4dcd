''' <summary>Runs one statement that creates or alters tables or columns; True or throws.</summary>
Public Class QueryCriarOuAltearCamposBo
    Public Function CriarouAlterarCamposQuery(ByVal sql As String) As Boolean
        Return New QueryCriarOuAltearCamposDao().CriarouAlterarCamposQuery(sql)
    End Function
End Class
