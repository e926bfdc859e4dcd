''' <summary>
''' Runs the caller's whole SELECT. A non-blank valor is bound to its one placeholder.
''' </summary>
Public Class ObterRelacaoClientesDao
    Public Function ObterRelacaoClientes(ByVal sql As String, Optional ByVal valor As String = "") As DataTable
        If valor.Trim = "" Then Return ComandoSimples.Consultar(sql)
        Return ComandoSimples.Consultar(sql, valor)
    End Function
End Class
