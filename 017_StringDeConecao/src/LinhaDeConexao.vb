''' <summary>
''' Holds the connection string of the local database; Loguin.DAL.Conexao opens its connection
''' with the last one set here.
''' </summary>
Public Class LinhaDeConexao
    Public Shared Property Linha As String = ""

    Public Sub ConnectionString(ByVal LinhaConexao As String)
        Linha = LinhaConexao
    End Sub
End Class
