Imports System.Reflection
Imports Loguin.DAL

''' <summary>
''' Inserts and updates built from a record's properties, run through Loguin.DAL.ComandoSimples.
''' </summary>
Friend Module Comandos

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
        Return ComandoSimples.Executar(sql, c.Select(Function(k) k.Value).ToArray()) > 0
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
        Return ComandoSimples.Executar(sql, valores.ToArray()) > 0
    End Function

End Module
