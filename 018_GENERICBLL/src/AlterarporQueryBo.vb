''' <summary>
''' Runs one changing statement. Each call makes its own DAO, since a DAO serves one call.
''' </summary>
Public Class AlterarporQueryBo
    Public Function AlterarporQuery(ByVal query As String) As Boolean
        Return New AlterarporQueryDao().AlterarporQuery(query)
    End Function

    Public Function AlterarporQueryAsync(ByVal query As String) As Task(Of Boolean)
        Return New AlterarporQueryDao().AlterarporQueryAsync(query)
    End Function
End Class
