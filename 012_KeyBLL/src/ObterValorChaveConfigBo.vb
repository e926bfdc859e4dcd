Public Class ObterValorChaveConfigBo
    ''' <summary>
    ''' The configuration keys (columns CHAVE and Dados); both arguments blank give them all.
    ''' </summary>
    Public Function ObterDadosChave(ByVal Chave As String, ByVal Nome As String) As DataTable
        Return New ObterValorChaveConfigDao().ObterDadosChave(Chave, Nome)
    End Function
End Class
