''' <summary>Adds one configuration key of the system (KEY_SYS); Valor goes to its Dados.</summary>
Public Class IncluirKey_SysDao
    Public Function IncluirKey_Sys(ByVal Chave As Int32, ByVal Nome As String, ByVal Valor As String, ByVal Desab As Boolean) As Boolean
        ComandoSimples.Executar("INSERT INTO KEY_SYS (CHAVE, NOME, DADOS, DESAB) VALUES (@p0, @p1, @p2, @p3)", Chave, Nome, Valor, Desab)
        Return True
    End Function
End Class
