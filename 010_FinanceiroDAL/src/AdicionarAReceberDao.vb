' Inserts one receivable record from the _Areceber entity into the ARECEBER table within a
' ReadCommitted transaction. Each usable field adds its column name and a "?" marker to the AA
' grid and binds its value as the next positional OleDb parameter; empty, zero or invalid fields
' are left out. Two passes over the grid build the matching column and placeholder lists before
' the INSERT runs and is committed. No field here is given a default value, and the nullable AIGPM
' and IGPM fields are written whenever they hold a value.
Imports System.Data.OleDb
Imports Key.Entidades
Imports Loguin.DAL
Imports Extencoes_Solar.Solar.Extencao
Public Class AdicionarAReceberDao
    ''' <summary>
    ''' Begun at the start of the call, then disposed and cleared in Finally, so it is Nothing
    ''' outside a running insert.
    ''' </summary>
    Private _transacao As OleDbTransaction = Nothing
    Private _retvalor As Boolean = False
    ''' <summary>
    ''' The entity to insert; it has to be assigned before AdicionarAReceber runs, because every
    ''' column value is read from it.
    ''' </summary>
    Public _Areceber As Key.Entidades.AReceber
    ''' <summary>
    ''' Disposed and set to Nothing in Finally, so an instance can run AdicionarAReceber only once;
    ''' use a new DAO for each insert.
    ''' </summary>
    Private Command As New OleDbCommand
    ''' <summary>
    ''' Returns True after the commit; failures are rolled back and rethrown, so False is never
    ''' returned.
    ''' </summary>
    Public Function AdicionarAReceber() As Boolean
        Try
            Conectar()
            ' Must follow Conectar, which makes connection usable; the command joins this
            ' transaction just before executing.
            _transacao = connection.BeginTransaction(IsolationLevel.ReadCommitted)

            With Command
                .Connection = connection
                .CommandType = CommandType.Text
                Dim str As String = ""
                ' Quant is the upper bound of AA, giving rows 0 to 32. Rows 0 to 31 are filled,
                ' while row 32 stays Nothing, which compares equal to "" in the loops and is
                ' skipped. Adding a field means filling the next row and raising Quant to keep one
                ' spare row.
                Dim Quant As Integer = 32
                Dim AA(,) As Object = New Object(Quant, 1) {}
                Dim i As Integer = 0
                Dim StrFieldS As Object = ""
                Dim StrFieldPar As Object = ""
                AA(0, 0) = "Origem1"
                ' Text columns are trimmed and passed through ExtencaoSolar.Left with the column's
                ' limit; blank text omits the column.
                If _Areceber.Origem1.Trim <> "" Then
                    AA(0, 1) = "?"
                    ' OleDb binds "?" parameters by position, not by name. Values must therefore
                    ' be added in the same ascending row order in which the loops emit their
                    ' markers.
                    .Parameters.AddWithValue("?", ExtencaoSolar.Left(_Areceber.Origem1.Trim, 100))
                Else
                    AA(0, 1) = ""
                End If
                AA(1, 0) = "Origem2"
                If _Areceber.Origem2.Trim <> "" Then
                    AA(1, 1) = "?"
                    .Parameters.AddWithValue("?", ExtencaoSolar.Left(_Areceber.Origem2.Trim, 100))
                Else
                    AA(1, 1) = ""
                End If
                AA(2, 0) = "NNumero"
                If _Areceber.NNumero.Trim <> "" Then
                    AA(2, 1) = "?"
                    .Parameters.AddWithValue("?", ExtencaoSolar.Left(_Areceber.NNumero.Trim, 50))
                Else
                    AA(2, 1) = ""
                End If
                AA(3, 0) = "CCliFor"
                ' Numeric fields count only when greater than zero; zero or a negative value
                ' leaves the column out of the INSERT.
                If _Areceber.CCliFor > 0 Then
                    AA(3, 1) = "?"
                    .Parameters.AddWithValue("?", _Areceber.CCliFor)
                Else
                    AA(3, 1) = ""
                End If
                AA(4, 0) = "NCliFor"
                If _Areceber.NCliFor.Trim <> "" Then
                    AA(4, 1) = "?"
                    .Parameters.AddWithValue("?", ExtencaoSolar.Left(_Areceber.NCliFor.Trim, 100))
                Else
                    AA(4, 1) = ""
                End If
                AA(5, 0) = "Forma"
                ' Forma is a plain numeric test here, with no substitute value; zero or less omits
                ' the column.
                If _Areceber.Forma > 0 Then
                    AA(5, 1) = "?"
                    .Parameters.AddWithValue("?", _Areceber.Forma)
                Else
                    AA(5, 1) = ""
                End If
                AA(6, 0) = "CLocal"
                If _Areceber.CLocal > 0 Then
                    AA(6, 1) = "?"
                    .Parameters.AddWithValue("?", _Areceber.CLocal)
                Else
                    AA(6, 1) = ""
                End If
                AA(7, 0) = "CConta"
                If _Areceber.CConta > 0 Then
                    AA(7, 1) = "?"
                    .Parameters.AddWithValue("?", _Areceber.CConta)
                Else
                    AA(7, 1) = ""
                End If
                AA(8, 0) = "CMoeda"
                If _Areceber.CMoeda > 0 Then
                    AA(8, 1) = "?"
                    .Parameters.AddWithValue("?", _Areceber.CMoeda)
                Else
                    AA(8, 1) = ""
                End If
                AA(9, 0) = "Bco"
                If _Areceber.Bco.Trim <> "" Then
                    AA(9, 1) = "?"
                    .Parameters.AddWithValue("?", ExtencaoSolar.Left(_Areceber.Bco.Trim, 10))
                Else
                    AA(9, 1) = ""
                End If
                AA(10, 0) = "TDoc"
                If _Areceber.TDoc.Trim <> "" Then
                    AA(10, 1) = "?"
                    .Parameters.AddWithValue("?", ExtencaoSolar.Left(_Areceber.TDoc.Trim, 10))
                Else
                    AA(10, 1) = ""
                End If
                AA(11, 0) = "Doc"
                If _Areceber.Doc.Trim <> "" Then
                    AA(11, 1) = "?"
                    .Parameters.AddWithValue("?", ExtencaoSolar.Left(_Areceber.Doc.Trim, 100))
                Else
                    AA(11, 1) = ""
                End If
                AA(12, 0) = "DMov"
                ' Dates get no default: a DMov or DEmis that fails IsDate simply drops its column,
                ' and the row is inserted without it.
                If IsDate(_Areceber.DMov) Then
                    AA(12, 1) = "?"
                    .Parameters.AddWithValue("?", _Areceber.DMov)
                Else
                    AA(12, 1) = ""
                End If
                AA(13, 0) = "DEmis"
                If IsDate(_Areceber.DEmis) Then
                    AA(13, 1) = "?"
                    .Parameters.AddWithValue("?", _Areceber.DEmis)
                Else
                    AA(13, 1) = ""
                End If
                AA(14, 0) = "DVenc"
                If IsDate(_Areceber.DVenc) Then
                    AA(14, 1) = "?"
                    .Parameters.AddWithValue("?", _Areceber.DVenc)
                Else
                    AA(14, 1) = ""
                End If
                AA(15, 0) = "DDesc"
                If IsDate(_Areceber.DDesc) Then
                    AA(15, 1) = "?"
                    .Parameters.AddWithValue("?", _Areceber.DDesc)
                Else
                    AA(15, 1) = ""
                End If
                AA(16, 0) = "Valor"
                If _Areceber.Valor > 0 Then
                    AA(16, 1) = "?"
                    .Parameters.AddWithValue("?", _Areceber.Valor)

                Else
                    AA(16, 1) = ""
                End If
                AA(17, 0) = "Saldo"
                If _Areceber.Saldo > 0 Then
                    AA(17, 1) = "?"
                    .Parameters.AddWithValue("?", _Areceber.Saldo)
                Else
                    AA(17, 1) = ""
                End If
                AA(18, 0) = "Obs1"
                If _Areceber.Obs1.Trim <> "" Then
                    AA(18, 1) = "?"
                    ' Obs1 is trimmed but, unlike the other text fields, not cut to a length.
                    .Parameters.AddWithValue("?", _Areceber.Obs1.Trim)
                Else
                    AA(18, 1) = ""
                End If

                AA(19, 0) = "CVend"
                If _Areceber.CVend > 0 Then
                    AA(19, 1) = "?"
                    .Parameters.AddWithValue("?", _Areceber.CVend)
                Else
                    AA(19, 1) = ""
                End If
                AA(20, 0) = "CCusto"
                If _Areceber.CCusto > 0 Then
                    AA(20, 1) = "?"
                    .Parameters.AddWithValue("?", _Areceber.CCusto)
                Else
                    AA(20, 1) = ""
                End If
                AA(21, 0) = "COutro"
                If _Areceber.COutro > 0 Then
                    AA(21, 1) = "?"
                    .Parameters.AddWithValue("?", _Areceber.COutro)
                Else
                    AA(21, 1) = ""
                End If
                AA(22, 0) = "CF"
                If _Areceber.CF.Trim <> "" Then
                    AA(22, 1) = "?"
                    .Parameters.AddWithValue("?", ExtencaoSolar.Left(_Areceber.CF.Trim, 50))
                Else
                    AA(22, 1) = ""
                End If
                AA(23, 0) = "NF"
                If _Areceber.NF.Trim <> "" Then
                    AA(23, 1) = "?"
                    .Parameters.AddWithValue("?", ExtencaoSolar.Left(_Areceber.NF.Trim, 50))
                Else
                    AA(23, 1) = ""
                End If
                AA(24, 0) = "CPR"
                If _Areceber.CPR.Trim <> "" Then
                    AA(24, 1) = "?"
                    .Parameters.AddWithValue("?", ExtencaoSolar.Left(_Areceber.CPR.Trim, 10))
                Else
                    AA(24, 1) = ""
                End If
                AA(25, 0) = "CCob"
                If _Areceber.CCob.Trim <> "" Then
                    AA(25, 1) = "?"
                    .Parameters.AddWithValue("?", ExtencaoSolar.Left(_Areceber.CCob.Trim, 50))
                Else
                    AA(25, 1) = ""
                End If
                AA(26, 0) = "Desab"
                ' Desab is always bound, so the column list is never empty and always ends in a
                ' comma before trimming.
                AA(26, 1) = "?"
                .Parameters.AddWithValue("?", _Areceber.Desab)
                AA(27, 0) = "Juro"
                If _Areceber.Juro > 0 Then
                    AA(27, 1) = "?"
                    .Parameters.AddWithValue("?", _Areceber.Juro)
                Else
                    AA(27, 1) = ""
                End If
                AA(28, 0) = "multa"
                If _Areceber.multa > 0 Then
                    AA(28, 1) = "?"
                    .Parameters.AddWithValue("?", _Areceber.multa)
                Else
                    AA(28, 1) = ""
                End If
                AA(29, 0) = "iDesc"
                If _Areceber.iDesc > 0 Then
                    AA(29, 1) = "?"
                    .Parameters.AddWithValue("?", _Areceber.iDesc)
                Else
                    AA(29, 1) = ""
                End If
                AA(30, 0) = "AIGPM"
                ' Because the test is HasValue rather than > 0, a zero or negative AIGPM is still
                ' written; only an unset value omits it. IGPM below follows the same rule.
                If _Areceber.AIGPM.HasValue Then
                    AA(30, 1) = "?"
                    ' The nullable is passed as is; when HasValue is True, the parameter carries
                    ' the underlying number.
                    .Parameters.AddWithValue("?", _Areceber.AIGPM)
                Else
                    AA(30, 1) = ""
                End If
                AA(31, 0) = "IGPM"
                If _Areceber.IGPM.HasValue Then
                    AA(31, 1) = "?"
                    .Parameters.AddWithValue("?", _Areceber.IGPM)
                Else
                    AA(31, 1) = ""
                End If

                ' The first pass appends each included column name with a comma. Example: with
                ' only NNumero, Valor and Desab set, StrFieldS becomes "NNumero,Valor,Desab," (20
                ' characters).
                For i = 0 To Quant
                    If AA(i, 1) <> "" Then
                        StrFieldS = StrFieldS & AA(i, 0) & ","
                    End If
                Next
                ' c is the length less one; cutting to c characters (19 in the example) removes
                ' the trailing comma.
                Dim c As Integer = StrFieldS.ToString.Length
                c = c - 1
                If ExtencaoSolar.Right(StrFieldS, 1) = "," Then
                    StrFieldS = ExtencaoSolar.Left(StrFieldS, c)
                End If


                ' The same test and order as the first pass give exactly one "?" per included
                ' column, e.g. "?,?,?" for the example, matching the parameter count.
                For i = 0 To Quant
                    If AA(i, 1) <> "" Then
                        StrFieldPar = StrFieldPar & AA(i, 1) & ","
                    End If
                Next
                c = StrFieldPar.ToString.Length
                c = c - 1
                If ExtencaoSolar.Right(StrFieldPar, 1) = "," Then
                    StrFieldPar = ExtencaoSolar.Left(StrFieldPar, c)
                End If

                ' Only column names and "?" markers are concatenated; all values are bound as
                ' parameters.
                str = "INSERT  INTO  ARECEBER  (" & StrFieldS & ")" & " VALUES (" & StrFieldPar & ")"
                .CommandText = str
                .Transaction = _transacao
                .ExecuteNonQuery()
                .Parameters.Clear()

            End With


            ' Reached only after ExecuteNonQuery succeeds; any earlier exception goes to Catch
            ' with the transaction still open.
            _transacao.Commit()
            _retvalor = True

            Return True
        Catch ex As Exception
            If Not _transacao Is Nothing Then
                ' Rollback undoes the INSERT. The Nothing check covers failures before
                ' BeginTransaction returned.
                _transacao.Rollback()
            End If
            ' Callers get a plain Exception with only the message; the original type and stack
            ' trace are dropped.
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
            ' Runs whether the insert succeeded or failed, after the transaction and command are
            ' released.
            Desconectar()
        End Try
    End Function
End Class
