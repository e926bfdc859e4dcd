''' <summary>
''' Runs a query and gives back its rows. Each call makes its own DAO, since a DAO serves one call.
''' </summary>
Public Class ConsultaGenericaBo
    Public Function ConsultaGenerica(ByVal strSql As String) As DataTable
        Return New ConsultaGenericaDao().ConsultaGenerica(strSql)
    End Function

    Public Function ConsultaGenericaAsync(ByVal strSql As String) As Task(Of DataTable)
        Return New ConsultaGenericaDao().ConsultaGenericaAsync(strSql)
    End Function
End Class
