''' <summary>
''' Changes a table's structure. Each call makes its own DAO, since a DAO serves one call. A
''' statement that does not apply throws AlterarTabelaExceptions2; any other failure throws
''' AlterarTabelaExceptions with its message.
''' </summary>
Public Class AlterarTabelaBo
    Public Function AlterarTabela(ByVal query As String, Optional ByVal CampoExiste As Boolean = False, Optional ByVal strCampo As String = "", Optional ByVal strTabela As String = "") As Boolean
        Dim _ret As Boolean
        Try
            _ret = New AlterarTabelaDao().AlterarTabela(query, CampoExiste, strCampo, strTabela)
        Catch ex As Exception
            Throw New AlterarTabelaExceptions(ex.Message)
        End Try
        Return Conferir(_ret, query)
    End Function

    Public Async Function AlterarTabelaAsync(ByVal query As String) As Task(Of Boolean)
        Dim _ret As Boolean
        Try
            _ret = Await New AlterarTabelaDao().AlterarTabelaAsync(query)
        Catch ex As Exception
            Throw New AlterarTabelaExceptions(ex.Message)
        End Try
        Return Conferir(_ret, query)
    End Function

    Private Function Conferir(ByVal _ret As Boolean, ByVal query As String) As Boolean
        If Not _ret Then Throw New AlterarTabelaExceptions2("A tabela não foi alterada: " & query)
        Return _ret
    End Function
End Class
