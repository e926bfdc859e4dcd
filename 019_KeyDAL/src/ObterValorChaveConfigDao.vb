''' <summary>
''' KEY_SYS as a table of Chave and Dados (its Valor), with Nome, in key order. A non-blank Chave
''' or Nome narrows it to that key or name; both blank give the whole table.
''' </summary>
Public Class ObterValorChaveConfigDao
    Public Function ObterDadosChave(ByVal Chave As String, ByVal Nome As String) As DataTable
        Return ComandoSimples.Consultar("SELECT Chave, Valor AS Dados, Nome FROM KEY_SYS " &
                                        "WHERE (@p0='' OR Chave=@p1) AND (@p2='' OR Nome=@p3) ORDER BY Chave",
                                        Chave.Trim, Val(Chave), Nome.Trim, Nome.Trim)
    End Function
End Class
