Imports System.Data.OleDb
Imports System.Reflection
Imports Loguin.DAL

''' <summary>
''' The connection, transaction and parameter work that the DAOs of this part share. Values go in
''' as parameters @p0, @p1, … bound in the order they are given. Errors reach the caller as they
''' were raised: ObterRelacaoFaturaBo retries on the HResult of a plain Exception.
''' </summary>
Friend Module Comandos

    ''' <summary>
    ''' Runs one statement once for each set of values, all in one ReadCommitted transaction, and
    ''' returns the number of rows it touched. Any failure rolls every set back.
    ''' </summary>
    Function ExecutarVarios(sql As String, conjuntos As IEnumerable(Of Object())) As Integer
        Dim transacao As OleDbTransaction = Nothing
        Dim Command As New OleDbCommand
        Try
            Conexao.Conectar()
            transacao = Conexao.connection.BeginTransaction(IsolationLevel.ReadCommitted)
            Command.Connection = Conexao.connection
            Command.Transaction = transacao
            Command.CommandText = sql
            Dim linhas As Integer = 0
            For Each valores In conjuntos
                Command.Parameters.Clear()
                Parametros(Command, valores)
                linhas += Command.ExecuteNonQuery()
            Next
            transacao.Commit()
            Return linhas
        Catch
            If transacao IsNot Nothing Then transacao.Rollback()
            Throw
        Finally
            If transacao IsNot Nothing Then transacao.Dispose()
            Command.Dispose()
            Conexao.Desconectar()
        End Try
    End Function

    Function Executar(sql As String, ParamArray valores() As Object) As Integer
        Return ExecutarVarios(sql, {valores})
    End Function

    ''' <summary>
    ''' Reads the rows of a query into a new table.
    ''' </summary>
    Function Consultar(sql As String, ParamArray valores() As Object) As DataTable
        Dim Command As New OleDbCommand
        Try
            Conexao.Conectar()
            Command.Connection = Conexao.connection
            Command.CommandText = sql
            Parametros(Command, valores)
            Dim tabela As New DataTable
            Using dr = Command.ExecuteReader()
                tabela.Load(dr)
            End Using
            Return tabela
        Finally
            Command.Dispose()
            Conexao.Desconectar()
        End Try
    End Function

    Private Sub Parametros(Command As OleDbCommand, valores() As Object)
        For i = 0 To valores.Length - 1
            Command.Parameters.AddWithValue("@p" & i, If(valores(i), DBNull.Value))
        Next
    End Sub

    ''' <summary>
    ''' The columns of a record that hold a value, by property name: a property that is Nothing or
    ''' a blank string is left out, and so is the column named in fora.
    ''' </summary>
    Private Function Campos(registro As Object, fora As String) As List(Of KeyValuePair(Of String, Object))
        Dim lista As New List(Of KeyValuePair(Of String, Object))
        For Each p As PropertyInfo In registro.GetType().GetProperties()
            Dim valor = p.GetValue(registro)
            If p.Name = fora OrElse valor Is Nothing OrElse (TypeOf valor Is String AndAlso CStr(valor).Trim = "") Then Continue For
            lista.Add(New KeyValuePair(Of String, Object)(p.Name, valor))
        Next
        Return lista
    End Function

    ''' <summary>
    ''' Inserts one row from the filled properties of the record; ID is left to the table.
    ''' </summary>
    Function Inserir(tabela As String, registro As Object) As Boolean
        Dim c = Campos(registro, "ID")
        Dim sql = "INSERT INTO " & tabela & " (" & String.Join(",", c.Select(Function(k) "[" & k.Key & "]")) &
                  ") VALUES (" & String.Join(",", c.Select(Function(k, i) "@p" & i)) & ")"
        Return Executar(sql, c.Select(Function(k) k.Value).ToArray()) > 0
    End Function

    ''' <summary>
    ''' Updates the row whose chave column equals the record's chave property, from the filled
    ''' properties: blank ones leave their columns unchanged. False when no row has that key.
    ''' </summary>
    Function Alterar(tabela As String, registro As Object, chave As String) As Boolean
        Dim c = Campos(registro, chave)
        Dim valores = c.Select(Function(k) k.Value).ToList()
        valores.Add(CallByName(registro, chave, CallType.Get))
        Dim sql = "UPDATE " & tabela & " SET " & String.Join(",", c.Select(Function(k, i) "[" & k.Key & "]=@p" & i)) &
                  " WHERE [" & chave & "]=@p" & c.Count
        Return Executar(sql, valores.ToArray()) > 0
    End Function

End Module
