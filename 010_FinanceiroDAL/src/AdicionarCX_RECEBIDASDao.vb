' Builds and runs one parameterized INSERT into CX_RECEBIDAS from the fields of a CX_RECEBIDAS
' entity, inside a ReadCommitted transaction on the connection that Conectar prepares. Each column
' is listed only when its value passes a per-field test: non-blank text, a number above zero, or a
' value IsDate accepts. The last column is always listed. The column list and the "?" placeholder
' list are built from the same array, in the same order as the positional OLE DB parameters. A
' synchronous method and an awaitable method share one transaction field and one command field.
' Both release those fields and call Desconectar when they finish.
Imports Extencoes_Solar.Solar
Imports Extencoes_Solar.Solar.Extencao
Imports Key.Entidades
Imports System.Data.OleDb
Imports Loguin.DAL

''' <summary>
''' The caller fills _CX_Recebidas and then calls one insert method. The methods share the command
''' and transaction fields.
''' </summary>
Public Class AdicionarCX_RECEBIDASDao
    ''' <summary>
    ''' This holds the transaction for one running insert. It is Nothing before Conectar runs, and
    ''' the Finally block sets it back to Nothing.
    ''' </summary>
    Dim _transacao As OleDbTransaction = Nothing
    Dim _retvalor As Boolean = False
    ''' <summary>
    ''' The caller must assign this before calling either method. Every text property tested with
    ''' Trim must be non-Nothing, because Trim on Nothing throws. That exception is caught, so the
    ''' insert rolls back and the error is rethrown.
    ''' </summary>
    Public _CX_Recebidas As CX_RECEBIDAS
    ''' <summary>
    ''' One command for the whole instance. Parameters accumulate on it in column order, and the
    ''' Finally block disposes it and sets it to Nothing, so an instance serves a single insert
    ''' call.
    ''' </summary>
    Dim Command As New OleDbCommand
    ''' <summary>
    ''' Returns True after the row is committed. Any failure rolls back and throws instead of
    ''' returning False, so callers see either True or an exception.
    ''' </summary>
    Public Function AdicionarCX_RECEBIDAS() As Boolean
        Try
            Conectar()
            ' Conectar must leave the connection open before this call. The insert and its commit
            ' or rollback happen inside this transaction.
            _transacao = connection.BeginTransaction(IsolationLevel.ReadCommitted)
            With Command
                .Connection = connection
                .CommandType = CommandType.Text
                Dim StrPaginas = ""
                ' Row i holds the column name in (i, 0) and either "?" or "" in (i, 1). An empty
                ' marker means the column is left out of the statement. The bounds 31 and 1 give
                ' 32 rows and 2 slots per row.
                Dim matriz(31, 1)
                Dim Contador = 0
                Dim camposins As Object = ""
                Dim limp As Object = ""

                ' Each block sets the column name first, then adds a parameter only when the value
                ' passes its test. Parameters must be added in the same row order the loops below
                ' read. OLE DB binds "?" by position, not by name.
                matriz(0, 0) = "Origem1"
                If _CX_Recebidas.Origem1.Trim <> "" Then
                    matriz(0, 1) = "?"
                    ' The trimmed text passes through the Left extension with 100 as its argument
                    ' before binding. The other text fields use their own numbers: 10, 9, 50 or 2.
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.Origem1.Trim().Left(100))
                Else
                    matriz(0, 1) = ""
                End If
                matriz(1, 0) = "Origem2"
                If _CX_Recebidas.Origem2.Trim <> "" Then
                    matriz(1, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.Origem2.Trim().Left(100))
                Else
                    matriz(1, 1) = ""
                End If
                matriz(2, 0) = "CCliFor"
                ' Numeric fields count only when they are above zero. A zero or negative value
                ' omits the column, so the table's default or NULL applies to it.
                If _CX_Recebidas.CCliFor > 0 Then
                    matriz(2, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.CCliFor)
                Else
                    matriz(2, 1) = ""
                End If
                matriz(3, 0) = "NCliFor"
                If _CX_Recebidas.NCliFor.Trim <> "" Then
                    matriz(3, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.NCliFor.Trim().Left(100))
                Else
                    matriz(3, 1) = ""
                End If
                matriz(4, 0) = "CLocal"
                If _CX_Recebidas.CLocal > 0 Then
                    matriz(4, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.CLocal)
                Else
                    matriz(4, 1) = ""
                End If
                matriz(5, 0) = "CConta"
                If _CX_Recebidas.CConta > 0 Then
                    matriz(5, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.CConta)
                Else
                    matriz(5, 1) = ""
                End If
                matriz(6, 0) = "CMoeda"
                If _CX_Recebidas.CMoeda > 0 Then
                    matriz(6, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.CMoeda)
                Else
                    matriz(6, 1) = ""
                End If
                matriz(7, 0) = "TDoc"
                If _CX_Recebidas.TDoc.Trim <> "" Then
                    matriz(7, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.TDoc.Trim().Left(10))
                Else
                    matriz(7, 1) = ""
                End If
                matriz(8, 0) = "Bco"
                If _CX_Recebidas.Bco.Trim <> "" Then
                    matriz(8, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.Bco.Trim().Left(10))
                Else
                    matriz(8, 1) = ""
                End If
                matriz(9, 0) = "DMov"
                ' Dates are tested with IsDate. A value it rejects omits the column rather than
                ' sending something that is not a date.
                If IsDate(_CX_Recebidas.DMov) Then
                    matriz(9, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.DMov)
                Else
                    matriz(9, 1) = ""
                End If
                matriz(10, 0) = "DEmis"
                If IsDate(_CX_Recebidas.DEmis) Then
                    matriz(10, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.DEmis)
                Else
                    matriz(10, 1) = ""
                End If
                matriz(11, 0) = "DVenc"
                If IsDate(_CX_Recebidas.DVenc) Then
                    matriz(11, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.DVenc)
                Else
                    matriz(11, 1) = ""
                End If
                matriz(12, 0) = "DDesc"
                If IsDate(_CX_Recebidas.DDesc) Then
                    matriz(12, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.DDesc)
                Else
                    matriz(12, 1) = ""
                End If
                matriz(13, 0) = "Doc"
                If _CX_Recebidas.Doc.Trim <> "" Then
                    matriz(13, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.Doc.Trim().Left(100))
                Else
                    matriz(13, 1) = ""
                End If
                matriz(14, 0) = "Valor"
                If _CX_Recebidas.Valor > 0 Then
                    matriz(14, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.Valor)
                Else
                    matriz(14, 1) = ""
                End If
                matriz(15, 0) = "Recebido"
                If _CX_Recebidas.Recebido > 0 Then
                    matriz(15, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.Recebido)
                Else
                    matriz(15, 1) = ""
                End If
                matriz(16, 0) = "Juro"
                If _CX_Recebidas.Juro > 0 Then
                    matriz(16, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.Juro)
                Else
                    matriz(16, 1) = ""
                End If
                matriz(17, 0) = "iDesc"
                If _CX_Recebidas.iDesc > 0 Then
                    matriz(17, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.iDesc)
                Else
                    matriz(17, 1) = ""
                End If
                ' Desc is bracketed because DESC is an SQL keyword, and the bracketed name is what
                ' goes into the column list.
                matriz(18, 0) = "[Desc]"
                If _CX_Recebidas.Desc > 0 Then
                    matriz(18, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.Desc)
                Else
                    matriz(18, 1) = ""
                End If
                matriz(19, 0) = "Obs2"
                If _CX_Recebidas.Obs2.Trim <> "" Then
                    matriz(19, 1) = "?"
                    ' Obs2 and Obs1 are only trimmed. They get no Left call, so their full length
                    ' is sent.
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.Obs2.Trim())
                Else
                    matriz(19, 1) = ""
                End If
                matriz(20, 0) = "Obs1"
                If _CX_Recebidas.Obs1.Trim <> "" Then
                    matriz(20, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.Obs1.Trim())
                Else
                    matriz(20, 1) = ""
                End If
                matriz(21, 0) = "CVend"
                If _CX_Recebidas.CVend > 0 Then
                    matriz(21, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.CVend)
                Else
                    matriz(21, 1) = ""
                End If
                matriz(22, 0) = "CCusto"
                If _CX_Recebidas.CCusto > 0 Then
                    matriz(22, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.CCusto)
                Else
                    matriz(22, 1) = ""
                End If
                matriz(23, 0) = "COutro"
                If _CX_Recebidas.COutro > 0 Then
                    matriz(23, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.COutro)
                Else
                    matriz(23, 1) = ""
                End If
                matriz(24, 0) = "TRcbto"
                If _CX_Recebidas.TRcbto.Trim <> "" Then
                    matriz(24, 1) = "?"
                    ' TRcbto is limited by Left with an argument of 2, the smallest limit among
                    ' the text columns.
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.TRcbto.Trim().Left(2))
                Else
                    matriz(24, 1) = ""
                End If
                matriz(25, 0) = "Forma"
                If _CX_Recebidas.Forma.Trim <> "" Then
                    matriz(25, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.Forma.Trim().Left(10))
                Else
                    matriz(25, 1) = ""
                End If
                matriz(26, 0) = "NF"
                If _CX_Recebidas.NF.Trim <> "" Then
                    matriz(26, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.NF.Trim().Left(9))
                Else
                    matriz(26, 1) = ""
                End If
                matriz(27, 0) = "CF"
                If _CX_Recebidas.CF.Trim <> "" Then
                    matriz(27, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.CF.Trim().Left(50))
                Else
                    matriz(27, 1) = ""
                End If
                matriz(28, 0) = "CPR"
                If _CX_Recebidas.CPR.Trim <> "" Then
                    matriz(28, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.CPR.Trim().Left(10))
                Else
                    matriz(28, 1) = ""
                End If
                matriz(29, 0) = "CCob"
                If _CX_Recebidas.CCob.Trim <> "" Then
                    matriz(29, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.CCob.Trim().Left(50))
                Else
                    matriz(29, 1) = ""
                End If
                ' Desab gets no test, so it is always the last placeholder. Because of this, the
                ' column list is never empty.
                matriz(30, 0) = "Desab"
                matriz(30, 1) = "?"
                Command.Parameters.AddWithValue("?", _CX_Recebidas.Desab)
                ' This walks all 32 rows. Row 31 is never assigned, and an unset Object compares
                ' equal to "" under late binding, so the loop skips it.
                For inc = 0 To 31
                    If matriz(inc, 1) <> "" Then
                        camposins = camposins & matriz(inc, 0) & ","
                    End If
                Next
                ' Both lists end with a comma after the loop. Left keeps all but the last
                ' character. For example, "Origem1,Valor,Desab," becomes "Origem1,Valor,Desab".
                Dim strtamanho As Integer = camposins.ToString.Length - 1
                If Right(camposins, 1) = "," Then
                    camposins = Left(camposins, strtamanho)
                End If
                ' This reads the rows in the same order as the column loop, so the count and
                ' position of "?" match both the column list and the parameters added above.
                For inc = 0 To 31
                    If matriz(inc, 1) <> "" Then
                        limp = limp & matriz(inc, 1) & ","
                    End If
                Next

                strtamanho = limp.ToString.Length - 1
                If Right(limp, 1) = "," Then
                    limp = Left(limp, strtamanho)
                End If
                ' With only Origem1, Valor and Desab passing, the text is: INSERT  INTO
                ' CX_RECEBIDAS  (Origem1,Valor,Desab) VALUES (?,?,?). It is bound to three
                ' parameters in that order.
                StrPaginas = "INSERT  INTO  CX_RECEBIDAS  (" & camposins & ")" & " VALUES (" & limp & ")"
                .CommandText = StrPaginas
                ' OleDbCommand refuses to run on a connection that has a pending local transaction
                ' unless its Transaction property names that transaction.
                .Transaction = _transacao
                .ExecuteNonQuery()
                ' Parameters are cleared only after a successful run. On failure they stay until
                ' the Finally block disposes the command.
                .Parameters.Clear()
            End With
            ' The commit happens only after ExecuteNonQuery returns, so a failed insert never
            ' commits.
            _transacao.Commit()
            _retvalor = True
            Return True
        Catch ex As Exception
            ' The transaction is Nothing when Conectar or BeginTransaction failed, and then there
            ' is nothing to roll back.
            If _transacao IsNot Nothing Then
                _transacao.Rollback()
            End If
            ' Callers get a plain Exception carrying only the original message, not the original
            ' exception type.
            Throw New Exception(ex.Message)
        Finally
            ' The Finally block runs on success and on failure. It releases the transaction and
            ' the command before Desconectar.
            If Not _transacao Is Nothing Then
                _transacao.Dispose()
                _transacao = Nothing
            End If
            ' Cancel is called before Dispose, and the field is then set to Nothing. A later call
            ' on this instance would reach the With block with no command.
            If Not Command Is Nothing Then
                Command.Cancel()
                Command.Dispose()
                Command = Nothing
            End If
            ' Desconectar runs on every path, after the transaction and command are released.
            Desconectar()
        End Try
    End Function
    ''' <summary>
    ''' The same insert as AdicionarCX_RECEBIDAS, but the statement runs on a thread-pool task and
    ''' is awaited. It completes with True or faults with the rethrown exception.
    ''' </summary>
    Public Async Function AdicionarCX_RECEBIDASAssinc() As Task(Of Boolean)
        Try
            Conectar()
            ' Conectar and BeginTransaction run synchronously on the calling thread. Only
            ' ExecuteNonQuery is moved off it.
            _transacao = connection.BeginTransaction(IsolationLevel.ReadCommitted)
            With Command
                .Connection = connection
                .CommandType = CommandType.Text
                Dim StrPaginas = ""
                Dim matriz(31, 1)
                Dim Contador = 0
                Dim camposins As Object = ""
                Dim limp As Object = ""

                ' The column tests, Left arguments and row order repeat the synchronous method. A
                ' change to one column must be made in both methods, or the two inserts will
                ' differ.
                matriz(0, 0) = "Origem1"
                If _CX_Recebidas.Origem1.Trim <> "" Then
                    matriz(0, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.Origem1.Trim().Left(100))
                Else
                    matriz(0, 1) = ""
                End If
                matriz(1, 0) = "Origem2"
                If _CX_Recebidas.Origem2.Trim <> "" Then
                    matriz(1, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.Origem2.Trim().Left(100))
                Else
                    matriz(1, 1) = ""
                End If
                matriz(2, 0) = "CCliFor"
                If _CX_Recebidas.CCliFor > 0 Then
                    matriz(2, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.CCliFor)
                Else
                    matriz(2, 1) = ""
                End If
                matriz(3, 0) = "NCliFor"
                If _CX_Recebidas.NCliFor.Trim <> "" Then
                    matriz(3, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.NCliFor.Trim().Left(100))
                Else
                    matriz(3, 1) = ""
                End If
                matriz(4, 0) = "CLocal"
                If _CX_Recebidas.CLocal > 0 Then
                    matriz(4, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.CLocal)
                Else
                    matriz(4, 1) = ""
                End If
                matriz(5, 0) = "CConta"
                If _CX_Recebidas.CConta > 0 Then
                    matriz(5, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.CConta)
                Else
                    matriz(5, 1) = ""
                End If
                matriz(6, 0) = "CMoeda"
                If _CX_Recebidas.CMoeda > 0 Then
                    matriz(6, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.CMoeda)
                Else
                    matriz(6, 1) = ""
                End If
                matriz(7, 0) = "TDoc"
                If _CX_Recebidas.TDoc.Trim <> "" Then
                    matriz(7, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.TDoc.Trim().Left(10))
                Else
                    matriz(7, 1) = ""
                End If
                matriz(8, 0) = "Bco"
                If _CX_Recebidas.Bco.Trim <> "" Then
                    matriz(8, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.Bco.Trim().Left(10))
                Else
                    matriz(8, 1) = ""
                End If
                matriz(9, 0) = "DMov"
                If IsDate(_CX_Recebidas.DMov) Then
                    matriz(9, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.DMov)
                Else
                    matriz(9, 1) = ""
                End If
                matriz(10, 0) = "DEmis"
                If IsDate(_CX_Recebidas.DEmis) Then
                    matriz(10, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.DEmis)
                Else
                    matriz(10, 1) = ""
                End If
                matriz(11, 0) = "DVenc"
                If IsDate(_CX_Recebidas.DVenc) Then
                    matriz(11, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.DVenc)
                Else
                    matriz(11, 1) = ""
                End If
                matriz(12, 0) = "DDesc"
                If IsDate(_CX_Recebidas.DDesc) Then
                    matriz(12, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.DDesc)
                Else
                    matriz(12, 1) = ""
                End If
                matriz(13, 0) = "Doc"
                If _CX_Recebidas.Doc.Trim <> "" Then
                    matriz(13, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.Doc.Trim().Left(100))
                Else
                    matriz(13, 1) = ""
                End If
                matriz(14, 0) = "Valor"
                If _CX_Recebidas.Valor > 0 Then
                    matriz(14, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.Valor)
                Else
                    matriz(14, 1) = ""
                End If
                matriz(15, 0) = "Recebido"
                If _CX_Recebidas.Recebido > 0 Then
                    matriz(15, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.Recebido)
                Else
                    matriz(15, 1) = ""
                End If
                matriz(16, 0) = "Juro"
                If _CX_Recebidas.Juro > 0 Then
                    matriz(16, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.Juro)
                Else
                    matriz(16, 1) = ""
                End If
                matriz(17, 0) = "iDesc"
                If _CX_Recebidas.iDesc > 0 Then
                    matriz(17, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.iDesc)
                Else
                    matriz(17, 1) = ""
                End If
                ' The bracket around Desc is needed here as well, because the name goes straight
                ' into the SQL text.
                matriz(18, 0) = "[Desc]"
                If _CX_Recebidas.Desc > 0 Then
                    matriz(18, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.Desc)
                Else
                    matriz(18, 1) = ""
                End If
                matriz(19, 0) = "Obs2"
                If _CX_Recebidas.Obs2.Trim <> "" Then
                    matriz(19, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.Obs2.Trim())
                Else
                    matriz(19, 1) = ""
                End If
                matriz(20, 0) = "Obs1"
                If _CX_Recebidas.Obs1.Trim <> "" Then
                    matriz(20, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.Obs1.Trim())
                Else
                    matriz(20, 1) = ""
                End If
                matriz(21, 0) = "CVend"
                If _CX_Recebidas.CVend > 0 Then
                    matriz(21, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.CVend)
                Else
                    matriz(21, 1) = ""
                End If
                matriz(22, 0) = "CCusto"
                If _CX_Recebidas.CCusto > 0 Then
                    matriz(22, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.CCusto)
                Else
                    matriz(22, 1) = ""
                End If
                matriz(23, 0) = "COutro"
                If _CX_Recebidas.COutro > 0 Then
                    matriz(23, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.COutro)
                Else
                    matriz(23, 1) = ""
                End If
                matriz(24, 0) = "TRcbto"
                If _CX_Recebidas.TRcbto.Trim <> "" Then
                    matriz(24, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.TRcbto.Trim().Left(2))
                Else
                    matriz(24, 1) = ""
                End If
                matriz(25, 0) = "Forma"
                If _CX_Recebidas.Forma.Trim <> "" Then
                    matriz(25, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.Forma.Trim().Left(10))
                Else
                    matriz(25, 1) = ""
                End If
                matriz(26, 0) = "NF"
                If _CX_Recebidas.NF.Trim <> "" Then
                    matriz(26, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.NF.Trim().Left(9))
                Else
                    matriz(26, 1) = ""
                End If
                matriz(27, 0) = "CF"
                If _CX_Recebidas.CF.Trim <> "" Then
                    matriz(27, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.CF.Trim().Left(50))
                Else
                    matriz(27, 1) = ""
                End If
                matriz(28, 0) = "CPR"
                If _CX_Recebidas.CPR.Trim <> "" Then
                    matriz(28, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.CPR.Trim().Left(10))
                Else
                    matriz(28, 1) = ""
                End If
                matriz(29, 0) = "CCob"
                If _CX_Recebidas.CCob.Trim <> "" Then
                    matriz(29, 1) = "?"
                    Command.Parameters.AddWithValue("?", _CX_Recebidas.CCob.Trim().Left(50))
                Else
                    matriz(29, 1) = ""
                End If
                ' Desab is always bound last, so the statement always has at least one column and
                ' one "?".
                matriz(30, 0) = "Desab"
                matriz(30, 1) = "?"
                Command.Parameters.AddWithValue("?", _CX_Recebidas.Desab)
                ' Row 31 is unset here too and compares equal to "", so only rows 0 to 30 can
                ' contribute a column.
                For inc = 0 To 31
                    If matriz(inc, 1) <> "" Then
                        camposins = camposins & matriz(inc, 0) & ","
                    End If
                Next
                Dim strtamanho As Integer = camposins.ToString.Length - 1
                If Right(camposins, 1) = "," Then
                    camposins = Left(camposins, strtamanho)
                End If
                ' This second pass must keep the same order as the first, so each "?" lines up
                ' with its column and its positional parameter.
                For inc = 0 To 31

                    If matriz(inc, 1) <> "" Then
                        limp = limp & matriz(inc, 1) & ","
                    End If
                Next

                strtamanho = limp.ToString.Length - 1
                If Right(limp, 1) = "," Then
                    limp = Left(limp, strtamanho)
                End If
                ' The statement text joins the trimmed column list and the placeholder list.
                ' Values travel only as parameters, never inside the text.
                StrPaginas = "INSERT  INTO  CX_RECEBIDAS  (" & camposins & ")" & " VALUES (" & limp & ")"
                .CommandText = StrPaginas
                .Transaction = _transacao
                ' The lambda's leading dot refers to the With target, the shared command. Task.Run
                ' moves the blocking call onto the thread pool, and the await resumes only after
                ' the row is written or the call throws.
                Await Task.Run(Sub() .ExecuteNonQuery())
                .Parameters.Clear()
            End With
            ' The commit waits for the awaited execution, so a failed write goes to the Catch
            ' block and rolls back instead.
            _transacao.Commit()
            _retvalor = True
            Return True
        Catch ex As Exception
            If _transacao IsNot Nothing Then
                _transacao.Rollback()
            End If
            ' As in the synchronous method, only the message survives, and the returned task
            ' faults with this new exception.
            Throw New Exception(ex.Message)
        Finally
            ' The Finally block runs after the await has finished, so the transaction is not
            ' disposed while the command is still running.
            If Not _transacao Is Nothing Then
                _transacao.Dispose()
                _transacao = Nothing
            End If
            ' The shared command is cancelled, disposed and set to Nothing here, so this instance
            ' cannot run another insert.
            If Not Command Is Nothing Then
                Command.Cancel()
                Command.Dispose()
                Command = Nothing
            End If
            ' The connection is closed through Desconectar on every path, as in the synchronous
            ' method.
            Desconectar()
        End Try
    End Function
End Class
