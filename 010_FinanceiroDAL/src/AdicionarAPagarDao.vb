' Inserts one payable record from the _Apagar entity into the APAGAR table inside a ReadCommitted
' transaction. AdicionarAPagar reads the entity's fields in a fixed order. For each field with a
' usable value, it stores the column name and a "?" marker in the AA grid and binds the value as
' the next positional OleDb parameter; empty, zero or invalid fields are left out of the
' statement. Two passes over the grid then build the column list and the matching placeholder
' list, and the single INSERT is executed, committed, and the connection closed. Callers must
' assign _Apagar before calling.
Imports System.Data.OleDb
Imports Key.Entidades
Imports Loguin.DAL
Imports Extencoes_Solar.Solar.Extencao
Public Class AdicionarAPagarDao
    ''' <summary>
    ''' Begun at the start of the call, then disposed and cleared in Finally, so it is Nothing
    ''' outside a running insert.
    ''' </summary>
    Private _transacao As OleDbTransaction = Nothing
    Private _retvalor As Boolean = False
    ''' <summary>
    ''' The entity to insert; every column value is read from it, so it has to be assigned before
    ''' AdicionarAPagar runs.
    ''' </summary>
    Public _Apagar As Key.Entidades.Apagar
    ''' <summary>
    ''' Used for the whole call, then disposed and set to Nothing in Finally, so an instance can run
    ''' AdicionarAPagar only once; create a new DAO for each insert.
    ''' </summary>
    Private Command As New OleDbCommand
    ''' <summary>
    ''' Returns True after the commit; any failure is rolled back and rethrown, so False is never
    ''' returned.
    ''' </summary>
    Public Function AdicionarAPagar() As Boolean
        Try
            Conectar()
            ' Must follow Conectar, which makes connection usable; the command is enlisted in this
            ' transaction just before it executes.
            _transacao = connection.BeginTransaction(IsolationLevel.ReadCommitted)

            With Command
                .Connection = connection
                .CommandType = CommandType.Text
                Dim str As String = ""
                ' Each row holds a column name in slot 0 and "?" or "" in slot 1. The bound 27
                ' gives rows 0 to 27. Rows 21 and 27 are never filled, so their Nothing markers
                ' compare equal to "" and are skipped.
                Dim AA(,) As Object = New Object(27, 1) {}
                Dim i As Integer = 0
                Dim StrFieldS As Object = ""
                Dim StrFieldPar As Object = ""
                AA(0, 0) = "Origem1"
                ' Text columns are trimmed and passed through ExtencaoSolar.Left with the column's
                ' limit (100 here); blank text leaves the column out of the INSERT.
                If _Apagar.Origem1.Trim <> "" Then
                    AA(0, 1) = "?"
                    ' OleDb text commands bind "?" parameters by position and ignore their names.
                    ' Each AddWithValue must therefore happen in the same ascending row order in
                    ' which the loops below emit "?" markers.
                    .Parameters.AddWithValue("?", ExtencaoSolar.Left(_Apagar.Origem1.Trim, 100))
                Else
                    AA(0, 1) = ""
                End If
                AA(1, 0) = "Origem2"
                If _Apagar.Origem2.Trim <> "" Then
                    AA(1, 1) = "?"
                    .Parameters.AddWithValue("?", ExtencaoSolar.Left(_Apagar.Origem2.Trim, 100))
                Else
                    AA(1, 1) = ""
                End If
                AA(2, 0) = "JuroM"
                ' Numeric fields are included only when greater than zero; zero or a negative
                ' value omits the column, leaving its value to the database.
                If _Apagar.JuroM > 0 Then
                    AA(2, 1) = "?"
                    .Parameters.AddWithValue("?", _Apagar.JuroM)
                Else
                    AA(2, 1) = ""
                End If
                AA(3, 0) = "CCliFor"
                If _Apagar.CCliFor > 0 Then
                    AA(3, 1) = "?"
                    .Parameters.AddWithValue("?", _Apagar.CCliFor)
                Else
                    AA(3, 1) = ""
                End If

                AA(4, 0) = "NCliFor"
                If _Apagar.NCliFor.Trim <> "" Then
                    AA(4, 1) = "?"
                    .Parameters.AddWithValue("?", ExtencaoSolar.Left(_Apagar.NCliFor.Trim, 50))
                Else
                    AA(4, 1) = ""
                End If
                AA(5, 0) = "Forma"
                If Not _Apagar Is Nothing Then
                    ' Val reads the leading number in Forma. When that is zero or less, or the
                    ' text holds no number, the string "160" is bound instead, so Forma always
                    ' gets a parameter here.
                    If Val(_Apagar.Forma) > 0 Then
                        AA(5, 1) = "?"
                        .Parameters.AddWithValue("?", _Apagar.Forma)
                    Else
                        AA(5, 1) = "?"
                        .Parameters.AddWithValue("?", "160")
                    End If
                Else
                    AA(5, 1) = ""
                End If


                AA(6, 0) = "COutro"
                If _Apagar.COutro > 0 Then
                    AA(6, 1) = "?"
                    .Parameters.AddWithValue("?", _Apagar.COutro)
                Else
                    AA(6, 1) = ""
                End If

                AA(7, 0) = "CConta"
                If _Apagar.CConta > 0 Then
                    AA(7, 1) = "?"
                    .Parameters.AddWithValue("?", _Apagar.CConta)
                Else
                    AA(7, 1) = ""
                End If
                AA(8, 0) = "CMoeda"
                If _Apagar.CMoeda > 0 Then
                    AA(8, 1) = "?"
                    .Parameters.AddWithValue("?", _Apagar.CMoeda)
                Else
                    AA(8, 1) = ""
                End If
                AA(9, 0) = "Bco"
                If _Apagar.Bco.Trim <> "" Then
                    AA(9, 1) = "?"
                    .Parameters.AddWithValue("?", ExtencaoSolar.Left(_Apagar.Bco.Trim, 10))
                Else
                    AA(9, 1) = ""
                End If
                AA(10, 0) = "TDoc"
                If _Apagar.TDoc.Trim <> "" Then
                    AA(10, 1) = "?"
                    .Parameters.AddWithValue("?", ExtencaoSolar.Left(_Apagar.TDoc.Trim, 10))
                Else
                    AA(10, 1) = ""
                End If

                AA(11, 0) = "Doc"
                If _Apagar.Doc.Trim <> "" Then
                    AA(11, 1) = "?"
                    .Parameters.AddWithValue("?", ExtencaoSolar.Left(_Apagar.Doc.Trim, 100))
                Else
                    AA(11, 1) = ""
                End If
                AA(12, 0) = "DMov"
                ' A missing DMov becomes today's date without a time: formatting Now as a short
                ' date and converting back with CDate yields midnight. This writes into the
                ' caller's _Apagar; DEmis gets the same default below.
                If _Apagar.DMov Is Nothing Then
                    _Apagar.DMov = CDate(FormatDateTime(DateTime.Now, DateFormat.ShortDate))
                End If
                If IsDate(_Apagar.DMov) Then
                    AA(12, 1) = "?"
                    .Parameters.AddWithValue("?", _Apagar.DMov)
                Else
                    AA(12, 1) = ""
                End If
                If _Apagar.DEmis Is Nothing Then
                    _Apagar.DEmis = CDate(FormatDateTime(DateTime.Now, DateFormat.ShortDate))
                End If
                AA(13, 0) = "DEmis"
                If IsDate(_Apagar.DEmis) Then
                    AA(13, 1) = "?"
                    .Parameters.AddWithValue("?", _Apagar.DEmis)
                Else
                    AA(13, 1) = ""
                End If
                AA(14, 0) = "DVenc"
                ' DVenc and DDesc get no default; if IsDate rejects them, their columns are
                ' omitted.
                If IsDate(_Apagar.DVenc) Then
                    AA(14, 1) = "?"
                    .Parameters.AddWithValue("?", _Apagar.DVenc)
                Else
                    AA(14, 1) = ""
                End If
                AA(15, 0) = "DDesc"
                If IsDate(_Apagar.DDesc) Then
                    AA(15, 1) = "?"
                    .Parameters.AddWithValue("?", _Apagar.DDesc)
                Else
                    AA(15, 1) = ""
                End If
                AA(16, 0) = "Valor"
                If _Apagar.Valor > 0 Then
                    AA(16, 1) = "?"
                    .Parameters.AddWithValue("?", _Apagar.Valor)

                Else
                    AA(16, 1) = ""
                End If
                AA(17, 0) = "Saldo"
                If _Apagar.Saldo > 0 Then
                    AA(17, 1) = "?"
                    .Parameters.AddWithValue("?", _Apagar.Saldo)
                Else
                    AA(17, 1) = ""
                End If

                AA(18, 0) = "Obs1"
                If _Apagar.Obs1.Trim <> "" Then
                    AA(18, 1) = "?"
                    ' Obs1 is trimmed but, unlike the other text fields, not cut to a length.
                    .Parameters.AddWithValue("?", _Apagar.Obs1.Trim)
                Else
                    AA(18, 1) = ""
                End If


                AA(19, 0) = "CVend"
                If _Apagar.CVend > 0 Then
                    AA(19, 1) = "?"
                    .Parameters.AddWithValue("?", _Apagar.CVend)
                Else
                    AA(19, 1) = ""
                End If

                AA(20, 0) = "CCusto"
                If _Apagar.CCusto > 0 Then
                    AA(20, 1) = "?"
                    .Parameters.AddWithValue("?", _Apagar.CCusto)
                Else
                    AA(20, 1) = ""
                End If

                ' The column name is bracketed because DESC is an SQL keyword and would not parse
                ' as a bare column name.
                AA(22, 0) = "[DEsc]"
                If _Apagar.Desc > 0 Then
                    AA(22, 1) = "?"
                    .Parameters.AddWithValue("?", _Apagar.Desc)
                Else
                    AA(22, 1) = ""
                End If
                AA(23, 0) = "iDesc"
                If _Apagar.iDesc > 0 Then
                    AA(23, 1) = "?"
                    .Parameters.AddWithValue("?", _Apagar.iDesc)
                Else
                    AA(23, 1) = ""
                End If

                AA(24, 0) = "Juro"
                If _Apagar.Juro > 0 Then
                    AA(24, 1) = "?"
                    .Parameters.AddWithValue("?", _Apagar.Juro)
                Else
                    AA(24, 1) = ""
                End If
                AA(25, 0) = "Multa"
                If _Apagar.Multa > 0 Then
                    AA(25, 1) = "?"
                    .Parameters.AddWithValue("?", _Apagar.Multa)
                Else
                    AA(25, 1) = ""
                End If
                AA(26, 0) = "Desab"
                ' Desab is bound unconditionally, so the column list is never empty and always
                ' ends in a comma before trimming.
                AA(26, 1) = "?"
                .Parameters.AddWithValue("?", _Apagar.Desab)

                ' The first pass appends each included column name with a trailing comma. Example:
                ' with only Origem1, Valor and Desab set, StrFieldS becomes "Origem1,Valor,Desab,"
                ' (20 characters).
                For i = 0 To 27
                    If AA(i, 1) <> "" Then
                        StrFieldS = StrFieldS & AA(i, 0) & ","
                    End If
                Next
                ' c is the length less one; cutting to c characters drops the final comma, giving
                ' "Origem1,Valor,Desab" in the example (c = 19).
                Dim c As Integer = StrFieldS.ToString.Length
                c = c - 1
                If ExtencaoSolar.Right(StrFieldS, 1) = "," Then
                    StrFieldS = ExtencaoSolar.Left(StrFieldS, c)
                End If


                ' The second pass uses the same inclusion test and order, so it yields exactly one
                ' "?" per included column, e.g. "?,?,?" for the three-column example.
                For i = 0 To 27
                    If AA(i, 1) <> "" Then
                        StrFieldPar = StrFieldPar & AA(i, 1) & ","
                    End If
                Next
                c = StrFieldPar.ToString.Length
                c = c - 1
                If ExtencaoSolar.Right(StrFieldPar, 1) = "," Then
                    StrFieldPar = ExtencaoSolar.Left(StrFieldPar, c)
                End If

                ' Only column names and "?" markers are concatenated into the SQL; every field
                ' value travels as a parameter.
                str = "INSERT  INTO  APAGAR  (" & StrFieldS & ")" & " VALUES (" & StrFieldPar & ")"
                .CommandText = str
                .Transaction = _transacao
                .ExecuteNonQuery()
                .Parameters.Clear()

            End With


            ' Commit is reached only after ExecuteNonQuery succeeds; any earlier exception jumps
            ' to Catch with the transaction still open.
            _transacao.Commit()
            _retvalor = True

            Return True
        Catch ex As Exception
            If Not _transacao Is Nothing Then
                ' Rollback undoes the INSERT. The Nothing check covers failures in Conectar or
                ' BeginTransaction, which happen before a transaction exists.
                _transacao.Rollback()
            End If
            ' Callers receive a plain Exception carrying only the message; the original exception
            ' type and stack trace are not passed on.
            Throw New Exception(ex.Message)
        Finally
            If Not _transacao Is Nothing Then
                _transacao.Dispose()
                _transacao = Nothing
            End If
            If Not Command Is Nothing Then
                Command.Cancel()
                Command.Dispose()
                Command = Nothing
            End If
            ' Runs on both success and failure, after the transaction and command have been
            ' released.
            Desconectar()
        End Try
    End Function
End Class
