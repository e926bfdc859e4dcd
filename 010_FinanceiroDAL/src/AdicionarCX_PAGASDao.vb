' Inserts one row into the CX_PAGAS table from the entity held in _CX_Pagas, inside a
' ReadCommitted OleDb transaction. The caller assigns _CX_Pagas and then calls AdicionarCX_PAGAS.
' That method opens Conexao, builds a column list and a matching list of positional "?"
' placeholders for only the fields that carry a value, and adds the parameters in the same order.
' It then executes the insert and commits. Any failure rolls back and rethrows, and the Finally
' block always disposes the transaction and command and disconnects.
Imports System.Data.OleDb
Imports Extencoes_Solar.Solar.Extencao
Imports Key.Entidades
Imports Loguin.DAL

Public Class AdicionarCX_PAGASDao

    Private _transacao As OleDbTransaction = Nothing
    Private _retvalor As Boolean = False
    ''' <summary>
    ''' Must be assigned before AdicionarCX_PAGAS is called. Its string properties are trimmed with
    ''' no null check, so a Nothing string makes .Trim throw, which goes to the Catch block and
    ''' rolls back.
    ''' </summary>
    Public _CX_Pagas As CX_PAGAS
    ''' <summary>
    ''' Created with the instance, then cancelled, disposed and set to Nothing in the Finally block
    ''' of AdicionarCX_PAGAS.
    ''' </summary>
    Private Command As New OleDbCommand
    ''' <summary>
    ''' Returns True once the row is committed. On any error it throws instead of returning False.
    ''' </summary>
    Public Function AdicionarCX_PAGAS() As Boolean
        Dim returno As Boolean = False


        Try
            Conexao.Conectar()

            ' Started on the connection opened just above. The command is attached to this
            ' transaction right before it executes.
            _transacao = conexao.connection.BeginTransaction(IsolationLevel.ReadCommitted) 'inicia a transação

            With Command
                .Connection = Conexao.connection
                .CommandType = CommandType.Text
                Dim sql As String = ""

                ' Holds thirty rows of column name and placeholder. Column 1 is "?" when the field
                ' is sent and "" when it is skipped. Each "?" gets its AddWithValue call while its
                ' row is filled, so the parameter collection ends up in the same order as the
                ' joined columns. OleDb binds "?" by position, so moving a row without moving its
                ' AddWithValue call would write values into the wrong columns.
                Dim Dados(29, 1)
                Dim i As Integer = 0

                Dim adiciona As Object = ""
                Dim adiciona_VALOR As Object = ""



                Dados(0, 0) = "Origem1"
                ' Text fields are sent only when non-blank after trimming, and pass through
                ' ExtencaoSolar.Left with a per-field limit (100 here, 10 or 2 for some others). A
                ' blank value leaves the column out of the INSERT, so the table supplies its
                ' default or NULL.
                If _CX_Pagas.Origem1.Trim <> "" Then
                    Dados(0, 1) = "?"
                    .Parameters.AddWithValue("?", ExtencaoSolar.Left(_CX_Pagas.Origem1.Trim, 100))
                Else
                    Dados(0, 1) = ""
                End If

                Dados(1, 0) = "Origem2"
                If _CX_Pagas.Origem2.Trim <> "" Then
                    Dados(1, 1) = "?"
                    .Parameters.AddWithValue("?", ExtencaoSolar.Left(_CX_Pagas.Origem2.Trim, 100))
                Else
                    Dados(1, 1) = ""
                End If
                
                Dados(2, 0) = "CCliFor"
                ' Numeric codes and amounts are sent only when greater than zero. A zero or
                ' negative value, for example Juro = 0, leaves the column out instead of writing
                ' 0.
                If _CX_Pagas.CCliFor>0 Then
                    Dados(2, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_Pagas.CCliFor)
                Else
                    Dados(2, 1) = ""
                End If
                
                Dados(3, 0) = "NCliFor"
                If _CX_Pagas.NCliFor.Trim <> "" Then
                    Dados(3, 1) = "?"
                    .Parameters.AddWithValue("?", ExtencaoSolar.Left(_CX_Pagas.NCliFor.Trim, 100))
                Else
                    Dados(3, 1) = ""
                End If
                
                Dados(4, 0) = "Cheque"
                If _CX_Pagas.Cheque.Trim <> "" Then
                    Dados(4, 1) = "?"
                    .Parameters.AddWithValue("?", ExtencaoSolar.Left(_CX_Pagas.Cheque.Trim, 10))
                Else
                    Dados(4, 1) = ""
                End If
                
                Dados(5, 0) = "CConta"
                If _CX_Pagas.CConta>0 Then
                    Dados(5, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_Pagas.CConta)
                Else
                    Dados(5, 1) = ""
                End If
                
                Dados(6, 0) = "CMoeda"
                If _CX_Pagas.CMoeda>0 Then
                    Dados(6, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_Pagas.CMoeda)
                Else
                    Dados(6, 1) = ""
                End If
                
                Dados(7, 0) = "TDoc"
                If _CX_Pagas.TDoc.Trim <> "" Then
                    Dados(7, 1) = "?"
                    .Parameters.AddWithValue("?", ExtencaoSolar.Left(_CX_Pagas.TDoc.Trim, 10))
                Else
                    Dados(7, 1) = ""
                End If
                
                Dados(8, 0) = "Bco"
                If _CX_Pagas.Bco.Trim <> "" Then
                    Dados(8, 1) = "?"
                    .Parameters.AddWithValue("?", ExtencaoSolar.Left(_CX_Pagas.Bco.Trim, 10))
                Else
                    Dados(8, 1) = ""
                End If
                
                Dados(9, 0) = "DMov"
                ' Dates are sent only when IsDate accepts the value. The property value itself is
                ' bound, not a converted date.
                If IsDate(_CX_Pagas.DMov) Then
                    Dados(9, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_Pagas.DMov)
                Else
                    Dados(9, 1) = ""
                End If
                
                Dados(10, 0) = "DEmis"
                If IsDate(_CX_Pagas.DEmis) Then
                    Dados(10, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_Pagas.DEmis)
                Else
                    Dados(10, 1) = ""
                End If
                
                Dados(11, 0) = "DVenc"
                If IsDate(_CX_Pagas.DVenc) Then
                    Dados(11, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_Pagas.DVenc)
                Else
                    Dados(11, 1) = ""
                End If
                
                Dados(12, 0) = "DDesc"
                If IsDate(_CX_Pagas.DDesc) Then
                    Dados(12, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_Pagas.DDesc)
                Else
                    Dados(12, 1) = ""
                End If
                
                Dados(13, 0) = "Doc"
                If _CX_Pagas.Doc.Trim <> "" Then
                    Dados(13, 1) = "?"
                    .Parameters.AddWithValue("?", ExtencaoSolar.Left(_CX_Pagas.Doc.Trim, 100))
                Else
                    Dados(13, 1) = ""
                End If
                
                Dados(14, 0) = "Valor"
                If _CX_Pagas.Valor>0 Then
                    Dados(14, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_Pagas.Valor)
                Else
                    Dados(14, 1) = ""
                End If
                
                Dados(15, 0) = "Pago"
                If _CX_Pagas.Pago>0 Then
                    Dados(15, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_Pagas.Pago)
                Else
                    Dados(15, 1) = ""
                End If
                
                Dados(16, 0) = "Juro"
                If _CX_Pagas.Juro>0 Then
                    Dados(16, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_Pagas.Juro)
                Else
                    Dados(16, 1) = ""
                End If
                
                Dados(17, 0) = "iDesc"
                If _CX_Pagas.iDesc>0 Then
                    Dados(17, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_Pagas.iDesc)
                Else
                    Dados(17, 1) = ""
                End If
                
                ' Desc is bracketed in the SQL text because DESC is a reserved SQL keyword.
                Dados(18, 0) = "[Desc]"
                If _CX_Pagas.Desc>0 Then
                    Dados(18, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_Pagas.Desc)
                Else
                    Dados(18, 1) = ""
                End If
                
                Dados(19, 0) = "Obs2"
                ' Obs2 and Obs1 are trimmed but are not passed through a length limit.
                If _CX_Pagas.Obs2.Trim <> "" Then
                    Dados(19, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_Pagas.Obs2.Trim)
                Else
                    Dados(19, 1) = ""
                End If
                
                Dados(20, 0) = "Obs1"
                If _CX_Pagas.Obs1.Trim <> "" Then
                    Dados(20, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_Pagas.Obs1.Trim)
                Else
                    Dados(20, 1) = ""
                End If
                
                Dados(21, 0) = "CVend"
                If _CX_Pagas.CVend>0 Then
                    Dados(21, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_Pagas.CVend)
                Else
                    Dados(21, 1) = ""
                End If
                
                Dados(22, 0) = "CCusto"
                If _CX_Pagas.CCusto>0 Then
                    Dados(22, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_Pagas.CCusto)
                Else
                    Dados(22, 1) = ""
                End If
                
                Dados(23, 0) = "COutro"
                If _CX_Pagas.COutro>0 Then
                    Dados(23, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_Pagas.COutro)
                Else
                    Dados(23, 1) = ""
                End If
                
                Dados(24, 0) = "TPgto"
                If _CX_Pagas.TPgto.Trim <> "" Then
                    Dados(24, 1) = "?"
                    .Parameters.AddWithValue("?", ExtencaoSolar.Left(_CX_Pagas.TPgto.Trim, 2))
                Else
                    Dados(24, 1) = ""
                End If
                
                Dados(25, 0) = "Forma"
                If _CX_Pagas.Forma.Trim <> "" Then
                    Dados(25, 1) = "?"
                    .Parameters.AddWithValue("?", ExtencaoSolar.Left(_CX_Pagas.Forma.Trim, 10))
                Else
                    Dados(25, 1) = ""
                End If
                
                Dados(26, 0) = "CBco"
                If _CX_Pagas.CBco>0 Then
                    Dados(26, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_Pagas.CBco)
                Else
                    Dados(26, 1) = ""
                End If
                
                ' Row 27 only gets an empty placeholder, so it never adds a column.
                Dados(27, 1) = ""

                ' Desab is always sent, which keeps the column list from ever being empty.
                Dados(28, 0) = "Desab"
                Dados(28, 1) = "?"
                .Parameters.AddWithValue("?", _CX_Pagas.Desab)

                ' Appends each sent column name followed by a comma, then drops the final comma.
                ' For example, Origem1 and Desab give "Origem1,Desab," (14 characters), which is
                ' cut to its first 13 characters, "Origem1,Desab".
                For i = 0 To 29
                    If Dados(i, 1) <> "" Then
                        adiciona = adiciona & Dados(i, 0) & ","
                    End If
                Next
                Dim adiciona_pos_tamanho As Integer = adiciona.ToString.Length - 1
                If ExtencaoSolar.Right(adiciona, 1) = "," Then
                    adiciona = ExtencaoSolar.Left(adiciona, adiciona_pos_tamanho)
                End If

                ' Walks the same rows to build the placeholder list, so its count matches the
                ' column list. The example above yields "?,?".
                For i = 0 To 29
                    If Dados(i, 1) <> "" Then
                        adiciona_VALOR = adiciona_VALOR & Dados(i, 1) & ","
                    End If
                Next
                adiciona_pos_tamanho = adiciona_VALOR.ToString.Length - 1
                If ExtencaoSolar.Right(adiciona_VALOR, 1) = "," Then
                    adiciona_VALOR = ExtencaoSolar.Left(adiciona_VALOR, adiciona_pos_tamanho)
                End If

                ' sinc gets a literal true instead of "?", so it adds no parameter and leaves the
                ' positional binding unchanged. When Sinc is False the column is left out
                ' entirely.
                If _CX_Pagas.Sinc = True Then
                    adiciona = adiciona & ",sinc"
                    adiciona_VALOR = adiciona_VALOR & ",true"
                    sql = "INSERT  INTO  CX_PAGAS  (" & adiciona & ")" & " VALUES " & "(" & adiciona_VALOR & ")"
                Else
                    sql = "INSERT  INTO  CX_PAGAS  (" & adiciona & ")" & " VALUES " & "(" & adiciona_VALOR & ")"
                End If

                .CommandText = sql
                ' The command must be enlisted in the open transaction, or OleDb will not run it
                ' on a connection that has a pending transaction.
                .Transaction = _transacao
                .ExecuteNonQuery()
                .Parameters.Clear()
            End With
            ' Reached only after ExecuteNonQuery returns without error, so the row is committed
            ' only on success.
            _transacao.Commit()
            _retvalor = True
            returno = True
            Return returno
        Catch ex As Exception
            ' Rolls back only when the transaction was begun; a failure inside Conectar leaves
            ' _transacao as Nothing. The rethrow wraps only the message, so callers lose the
            ' original exception type and stack trace.
            If _transacao IsNot Nothing Then
                _transacao.Rollback()
            End If
            Throw New Exception(ex.Message)
        Finally
            ' Runs on both success and failure. It disposes the transaction and clears the field
            ' so no stale transaction remains on the instance.
            If (_transacao IsNot Nothing) Then
                _transacao.Dispose()
                _transacao = Nothing
            End If

            If Command IsNot Nothing Then
                Command.Cancel()
                Command.Dispose()
                command = Nothing
            End If

            ' Closes the connection opened by Conectar at the start, whatever the outcome.
            Conexao.Desconectar()
        End Try
    End Function
End Class
