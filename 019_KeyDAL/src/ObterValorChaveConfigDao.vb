''' <summary>
''' KEY_SYS as a table of CHAVE and Dados (with NOME), in key order. A non-blank Chave or Nome
''' narrows it to that key or name; both blank give the whole table.
''' </summary>
Public Class ObterValorChaveConfigDao
    Public Function ObterDadosChave(ByVal Chave As String, ByVal Nome As String) As DataTable
        Return ComandoSimples.Consultar("SELECT CHAVE, DADOS AS Dados, NOME FROM KEY_SYS " &
                                        "WHERE (@p0='' OR CHAVE=@p1) AND (@p2='' OR NOME=@p3) ORDER BY CHAVE",
                                        Chave.Trim, Val(Chave), Nome.Trim, Nome.Trim)
    End Function
End Class
