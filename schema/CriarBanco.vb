''' <summary>
''' Makes the local database file from the schema (BANCO.sql: Jet DDL, each statement ending with a
''' semicolon at the end of a line, lines starting with -- are comments), running each statement
''' through OleDb as the program reaches the database.
''' </summary>
Public Module CriarBanco
    Public Sub Criar(arquivoSql As String, arquivoBanco As String)
        File.Delete(arquivoBanco)
        Using conexao As New OleDbConnection("PROVIDER=MICROSOFT.JET.OLEDB.4.0;DATA SOURCE=" & arquivoBanco)
            conexao.Open()
            Dim comando As New StringBuilder
            For Each linha In File.ReadLines(arquivoSql)
                If linha.TrimStart().StartsWith("--") Then Continue For
                comando.AppendLine(linha)
                If linha.TrimEnd().EndsWith(";") Then
                    Call New OleDbCommand(comando.ToString(), conexao).ExecuteNonQuery()
                    comando.Clear()
                End If
            Next
        End Using
    End Sub

    Sub Main(args As String())
        Criar(args(0), args(1))
    End Sub
End Module
