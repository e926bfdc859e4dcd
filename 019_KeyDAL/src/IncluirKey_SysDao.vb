''' <summary>Adds one configuration key of the system (KEY_SYS); Valor is its value.</summary>
Public Class IncluirKey_SysDao
    Public Function IncluirKey_Sys(ByVal Chave As Int32, ByVal Nome As String, ByVal Valor As String, ByVal Desab As Boolean) As Boolean
        ComandoSimples.Executar("INSERT INTO KEY_SYS (Chave, Nome, Valor, Desab) VALUES (@p0, @p1, @p2, @p3)", Chave, Nome, Valor, Desab)
        Return True
    End Function
End Class
