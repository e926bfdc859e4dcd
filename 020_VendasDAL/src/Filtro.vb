''' <summary>
''' Gathers the conditions of a list's WHERE clause and their values. Each "?" of a condition
''' becomes the next parameter @pN, so values are bound in the order the conditions are added.
''' </summary>
Friend Class Filtro
    Public ReadOnly Valores As New List(Of Object)
    Private ReadOnly condicoes As New List(Of String)

    Sub Add(condicao As String, ParamArray valores() As Object)
        For Each v In valores
            Dim i = condicao.IndexOf("?"c)
            condicao = condicao.Substring(0, i) & "@p" & Me.Valores.Count & condicao.Substring(i + 1)
            Me.Valores.Add(v)
        Next
        condicoes.Add(condicao)
    End Sub

    ''' <summary>
    ''' A text filter: blank adds none; likes matches the text anywhere in the column, otherwise
    ''' the column must equal it.
    ''' </summary>
    Sub Texto(coluna As String, valor As String, Optional likes As Boolean = True)
        If valor Is Nothing OrElse valor.Trim = "" Then Return
        If likes Then
            Add(coluna & " LIKE ?", "%" & valor.Trim & "%")
        Else
            Add(coluna & " = ?", valor.Trim)
        End If
    End Sub

    ''' <summary>
    ''' A code filter: zero or less adds none.
    ''' </summary>
    Sub Codigo(coluna As String, valor As Integer)
        If valor > 0 Then Add(coluna & " = ?", valor)
    End Sub

    ''' <summary>
    ''' Whole days from dInicio to dTFim, both included, written as Access date literals; applied
    ''' only when both dates are given.
    ''' </summary>
    Sub Periodo(coluna As String, dInicio As Date?, dTFim As Date?)
        If dInicio.HasValue AndAlso dTFim.HasValue Then
            condicoes.Add(coluna & " BETWEEN #" & dInicio.Value.ToString("MM/dd/yyyy", Globalization.CultureInfo.InvariantCulture) & "# AND #" & dTFim.Value.ToString("MM/dd/yyyy", Globalization.CultureInfo.InvariantCulture) & "#")
        End If
    End Sub

    ''' <summary>
    ''' The WHERE clause with a leading space, or "" when there is no condition.
    ''' </summary>
    Function Where() As String
        Return If(condicoes.Count = 0, "", " WHERE " & String.Join(" AND ", condicoes))
    End Function

    ''' <summary>
    ''' Runs the query with this WHERE clause. A failure is raised as a DataException: the runner
    ''' raises a plain Exception, on whose HResult ObterRelacaoFaturaBo runs the query again, so a
    ''' failing list would be run again without end instead of reported.
    ''' </summary>
    Function Consultar(sql As String, Optional ordem As String = "") As DataTable
        Try
            Return Loguin.DAL.ComandoSimples.Consultar(sql & Where() & ordem, Valores.ToArray())
        Catch ex As Exception
            Throw New DataException(ex.Message, ex)
        End Try
    End Function
End Class
