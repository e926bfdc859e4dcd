' Updates rows of the CX_RECEBIDAS table through OleDb, building each UPDATE's SET list only from
' the fields that carry a usable value. Both overloads follow the same path: open the shared
' Loguin.DAL.Conexao connection, start a ReadCommitted transaction, collect column/placeholder
' pairs in a Campo array while adding positional parameters in the same order, join the pairs into
' SQL, execute, and commit. Afterwards they dispose the transaction and command and disconnect.
' The parameterless overload reads its values from the public _CX_Recebidas field, which must be
' assigned before the call; the other overload takes its values as arguments.
Imports System.Data.OleDb
Imports Extencoes_Solar.Solar.Extencao
Imports Key.Entidades
Public Class AlterarCX_RECEBIDASDao
    ''' <summary>
    ''' Holds the transaction only for the span of one call; the Finally block of each overload
    ''' disposes it and resets it to Nothing.
    ''' </summary>
    Dim _transacao As OleDbTransaction = Nothing
    ''' <summary>
    ''' Input for the parameterless AlterarCX_Recebidas: its ID picks the row and its other
    ''' properties supply the new column values.
    ''' </summary>
    Public _CX_Recebidas As Key.Entidades.CX_RECEBIDAS
    ''' <summary>
    ''' Command shared by both overloads; its Parameters collection is filled in step with the Campo
    ''' array, so the order of the AddWithValue calls decides which value binds to which ? marker.
    ''' </summary>
    Dim Command As New OleDbCommand

    ''' <summary>
    ''' Sets DMov, DEmis and Bco on every row whose TDoc is BOL, BCO, CCD or OUT and whose Origem2
    ''' equals Doc. Returns True after commit; on any failure it rolls back and throws, so it never
    ''' returns False.
    ''' </summary>
    Public Function AlterarCX_Recebidas(id As Integer, DMov As Date?, optional Doc As string = "", Optional CBco As Integer = 0) As Boolean
        Dim cerror As Boolean = False
        Try
            Loguin.DAL.Conexao.Conectar()
            _transacao = Loguin.DAL.Conexao.connection.BeginTransaction(IsolationLevel.ReadCommitted)
            Command.Connection = Loguin.DAL.Conexao.connection
            With Command
                .Connection = Loguin.DAL.Conexao.connection
                .CommandType = System.Data.CommandType.Text
                Dim SQL As String = ""
                ' Each row pairs a "Column=" text in column 0 with "?" or "" in column 1, and ""
                ' keeps that column out of the SET list. Row 3 is never assigned, so its Nothing
                ' compares equal to "" and the loop skips it.
                Dim Campo(3, 1) As Object
                Dim rr, r As Integer
                Dim SError, SValue As Object
                SError = ""
                SValue = ""
                Campo(0, 0) = "DMov="
                ' When DMov is Nothing, IsDate fails and both DMov and DEmis keep their stored
                ' values.
                If IsDate(DMov) Then
                    Campo(0, 1) = "?"
                    .Parameters.AddWithValue("?", DMov)
                Else
                    Campo(0, 1) = ""
                End If

                Campo(1, 0) = "DEmis="
                ' DEmis receives the same DMov value, but it needs its own parameter here because
                ' it has its own ? marker in the SET list.
                If IsDate(DMov) Then
                    Campo(1, 1) = "?"
                    .Parameters.AddWithValue("?", DMov)
                Else
                    Campo(1, 1) = ""
                End If

                Campo(2, 0) = "Bco="
                ' A bank code of zero or less leaves Bco unchanged.
                If Val(CBco) > 0 Then
                    Campo(2, 1) = "?"
                    .Parameters.AddWithValue("?", CBco)
                Else
                    Campo(2, 1) = ""
                End If

                ' Walking the rows in index order reproduces the order in which the parameters
                ' were added, which matters because OleDb binds ? markers by position, not by
                ' name.
                For r = 0 To 3
                    If Campo(r, 1) <> "" Then
                        SError = SError & Campo(r, 0) & Campo(r, 1) & ","
                    End If
                Next
                rr = SError.ToString.Length - 1
                ' Drops the trailing comma. Example: a DMov value and CBco = 5 build
                ' "DMov=?,DEmis=?,Bco=?," which becomes "DMov=?,DEmis=?,Bco=?", bound to DMov,
                ' DMov, 5.
                If Right(SError, 1) = "," Then SError = Left(SError, rr)
                SQL = "UPDATE CX_RECEBIDAS SET " & SError & " Where (TDoc='BOL' or TDoc='BCO' or TDoc='CCD' or TDoc='OUT') and Origem2=?"
                ' The Origem2 value is added last because its ? comes after all SET placeholders;
                ' a Nothing Doc is sent as an empty string.
                .Parameters.AddWithValue("?", If(Doc, ""))
                .CommandText = SQL
                .Transaction = _transacao

                .ExecuteNonQuery()
                .Parameters.Clear()
            End With

            _transacao.Commit()
            cerror = True
            Return (cerror)
        Catch ex As Exception
            ' Rollback undoes the UPDATE; the new Exception carries only the original message, not
            ' its type or stack trace.
            If _transacao IsNot Nothing Then _transacao.Rollback()
            Throw New Exception(ex.Message)
        Finally
            ' Runs on success and on failure alike, so each call ends with no live transaction and
            ' a closed connection.
            If Not _transacao Is Nothing Then
                _transacao.Dispose()
                _transacao = Nothing
            End If

            ' Cancel and Dispose release the command's resources before the connection is closed
            ' below.
            If Not Command Is Nothing Then
                Command.Cancel()
                Command.Dispose()
                Command = Nothing
            End If
            Loguin.DAL.Conexao.Desconectar()
        End Try
    End Function

    ''' <summary>
    ''' Writes the properties of _CX_Recebidas to the row with the matching ID. It includes string
    ''' fields only if they are non-blank after trimming, numeric fields only if above zero, dates
    ''' only if valid, and Desab unconditionally. A zero, negative or blank property therefore
    ''' leaves the stored column as it is rather than clearing it. Returns True after commit or
    ''' throws after rollback.
    ''' </summary>
    Public Function AlterarCX_Recebidas() As Boolean
        Dim cerror As Boolean = False
        Try
            Loguin.DAL.Conexao.Conectar()
            _transacao = Loguin.DAL.Conexao.connection.BeginTransaction(IsolationLevel.ReadCommitted)
            Command.Connection = Loguin.DAL.Conexao.connection
            With Command
                .Connection = Loguin.DAL.Conexao.connection
                .CommandType = System.Data.CommandType.Text
                Dim SQL As String = ""
                ' Rows 0 to 30 are filled below; row 31 stays Nothing, which the joining loop
                ' treats as a skipped column.
                Dim Campo(31, 1) As Object
                Dim rr, r As Integer
                Dim SError, SValue As Object
                SError = ""
                SValue = ""
                Campo(0, 0) = "Origem1="
                ' Strings are trimmed and cut with Left to the column's length before binding. A
                ' Nothing string property makes Trim throw, which ends in the rollback path.
                If _CX_Recebidas.Origem1.Trim <> "" Then
                    Campo(0, 1) = "?"
                    .Parameters.AddWithValue("?", Left(_CX_Recebidas.Origem1.Trim, 100))
                Else
                    Campo(0, 1) = ""
                End If
                Campo(1, 0) = "Origem2="
                If _CX_Recebidas.Origem2.Trim <> "" Then
                    Campo(1, 1) = "?"
                    .Parameters.AddWithValue("?", Left(_CX_Recebidas.Origem2.Trim, 100))
                Else
                    Campo(1, 1) = ""
                End If
                Campo(2, 0) = "CCliFor="
                If _CX_Recebidas.CCliFor > 0 Then
                    Campo(2, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_Recebidas.CCliFor)
                Else
                    Campo(2, 1) = ""
                End If
                Campo(3, 0) = "NCliFor="
                If _CX_Recebidas.NCliFor.Trim <> "" Then
                    Campo(3, 1) = "?"
                    .Parameters.AddWithValue("?", Left(_CX_Recebidas.NCliFor.Trim, 100))
                Else
                    Campo(3, 1) = ""
                End If
                Campo(4, 0) = "CLocal="
                If _CX_Recebidas.CLocal > 0 Then
                    Campo(4, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_Recebidas.CLocal)
                Else
                    Campo(4, 1) = ""
                End If
                Campo(5, 0) = "CConta="
                If _CX_Recebidas.CConta > 0 Then
                    Campo(5, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_Recebidas.CConta)
                Else
                    Campo(5, 1) = ""
                End If
                Campo(6, 0) = "CMoeda="
                If _CX_Recebidas.CMoeda > 0 Then
                    Campo(6, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_Recebidas.CMoeda)
                Else
                    Campo(6, 1) = ""
                End If
                Campo(7, 0) = "TDoc="
                ' TDoc and Bco are limited to 10 characters each.
                If _CX_Recebidas.TDoc.Trim <> "" Then
                    Campo(7, 1) = "?"
                    .Parameters.AddWithValue("?", Left(_CX_Recebidas.TDoc.Trim, 10))
                Else
                    Campo(7, 1) = ""
                End If
                Campo(8, 0) = "Bco="
                If _CX_Recebidas.Bco.Trim <> "" Then
                    Campo(8, 1) = "?"
                    .Parameters.AddWithValue("?", Left(_CX_Recebidas.Bco.Trim, 10))
                Else
                    Campo(8, 1) = ""
                End If
                Campo(9, 0) = "DMov="
                ' A date column is left out when its property holds no valid date.
                If IsDate(_CX_Recebidas.DMov) Then
                    Campo(9, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_Recebidas.DMov)
                Else
                    Campo(9, 1) = ""
                End If

                Campo(10, 0) = "DEmis="
                If IsDate(_CX_Recebidas.DEmis) Then
                    Campo(10, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_Recebidas.DEmis)
                Else
                    Campo(10, 1) = ""
                End If

                Campo(11, 0) = "DVenc="
                If IsDate(_CX_Recebidas.DVenc) Then
                    Campo(11, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_Recebidas.DVenc)
                Else
                    Campo(11, 1) = ""
                End If

                Campo(12, 0) = "DDesc="
                If IsDate(_CX_Recebidas.DDesc) Then
                    Campo(12, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_Recebidas.DDesc)
                Else
                    Campo(12, 1) = ""
                End If
                Campo(13, 0) = "Doc="
                If _CX_Recebidas.Doc.Trim <> "" Then
                    Campo(13, 1) = "?"
                    .Parameters.AddWithValue("?", Left(_CX_Recebidas.Doc.Trim, 100))
                Else
                    Campo(13, 1) = ""
                End If
                Campo(14, 0) = "Valor="
                ' Valor, Recebido, Juro, iDesc and Desc are written only when greater than zero,
                ' so this method cannot store a zero in them.
                If _CX_Recebidas.Valor > 0 Then
                    Campo(14, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_Recebidas.Valor)
                Else
                    Campo(14, 1) = ""
                End If
                Campo(15, 0) = "Recebido="
                If _CX_Recebidas.Recebido > 0 Then
                    Campo(15, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_Recebidas.Recebido)
                Else
                    Campo(15, 1) = ""
                End If
                Campo(16, 0) = "Juro="
                If _CX_Recebidas.Juro > 0 Then
                    Campo(16, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_Recebidas.Juro)
                Else
                    Campo(16, 1) = ""
                End If
                Campo(17, 0) = "iDesc="
                If _CX_Recebidas.iDesc > 0 Then
                    Campo(17, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_Recebidas.iDesc)
                Else
                    Campo(17, 1) = ""
                End If

                ' Desc is bracketed because DESC is an SQL keyword and would not parse as a bare
                ' column name.
                Campo(18, 0) = "[Desc]="
                If _CX_Recebidas.Desc > 0 Then
                    Campo(18, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_Recebidas.Desc)
                Else
                    Campo(18, 1) = ""
                End If
                Campo(19, 0) = "Obs2="
                If _CX_Recebidas.Obs2.Trim <> "" Then
                    Campo(19, 1) = "?"
                    ' Obs2 and Obs1 are trimmed but, unlike the other strings, not truncated.
                    .Parameters.AddWithValue("?", _CX_Recebidas.Obs2.Trim)
                Else
                    Campo(19, 1) = ""
                End If
                Campo(20, 0) = "Obs1="
                If _CX_Recebidas.Obs1.Trim <> "" Then
                    Campo(20, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_Recebidas.Obs1.Trim)
                Else
                    Campo(20, 1) = ""
                End If
                Campo(21, 0) = "CVend="
                If _CX_Recebidas.CVend > 0 Then
                    Campo(21, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_Recebidas.CVend)
                Else
                    Campo(21, 1) = ""
                End If
                Campo(22, 0) = "CCusto="
                If _CX_Recebidas.CCusto > 0 Then
                    Campo(22, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_Recebidas.CCusto)
                Else
                    Campo(22, 1) = ""
                End If
                Campo(23, 0) = "COutro="
                If _CX_Recebidas.COutro > 0 Then
                    Campo(23, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_Recebidas.COutro)
                Else
                    Campo(23, 1) = ""
                End If
                Campo(24, 0) = "TRcbto="
                If _CX_Recebidas.TRcbto.Trim <> "" Then
                    Campo(24, 1) = "?"
                    ' TRcbto keeps at most 2 characters; for example, " ABC " trims to "ABC" and
                    ' is stored as "AB".
                    .Parameters.AddWithValue("?", Left(_CX_Recebidas.TRcbto.Trim, 2))
                Else
                    Campo(24, 1) = ""
                End If
                Campo(25, 0) = "Forma="
                If _CX_Recebidas.Forma.Trim <> "" Then
                    Campo(25, 1) = "?"
                    .Parameters.AddWithValue("?", Left(_CX_Recebidas.Forma.Trim, 10))
                Else
                    Campo(25, 1) = ""
                End If
                Campo(26, 0) = "NF="
                If _CX_Recebidas.NF.Trim <> "" Then
                    Campo(26, 1) = "?"
                    .Parameters.AddWithValue("?", Left(_CX_Recebidas.NF.Trim, 50))
                Else
                    Campo(26, 1) = ""
                End If
                Campo(27, 0) = "CF="
                If _CX_Recebidas.CF.Trim <> "" Then
                    Campo(27, 1) = "?"
                    .Parameters.AddWithValue("?", Left(_CX_Recebidas.CF.Trim, 50))
                Else
                    Campo(27, 1) = ""
                End If
                Campo(28, 0) = "CPR="
                If _CX_Recebidas.CPR.Trim <> "" Then
                    Campo(28, 1) = "?"
                    .Parameters.AddWithValue("?", Left(_CX_Recebidas.CPR.Trim, 10))
                Else
                    Campo(28, 1) = ""
                End If
                Campo(29, 0) = "CCob="
                If _CX_Recebidas.CCob.Trim <> "" Then
                    Campo(29, 1) = "?"
                    .Parameters.AddWithValue("?", Left(_CX_Recebidas.CCob.Trim, 50))
                Else
                    Campo(29, 1) = ""
                End If
                ' Desab has no condition, so it is the one column the SET list always contains,
                ' whatever its value.
                Campo(30, 0) = "Desab="
                    Campo(30, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_Recebidas.Desab)
                

                ' Same positional rule as the other overload: this loop must visit the rows in the
                ' order their AddWithValue calls ran above.
                For r = 0 To 31
                    If Campo(r, 1) <> "" Then
                        SError = SError & Campo(r, 0) & Campo(r, 1) & ","
                    End If
                Next
                rr = SError.ToString.Length - 1
                If Right(SError, 1) = "," Then SError = Left(SError, rr)
                ' ID is concatenated into the text rather than bound, so the parameter count
                ' equals the number of SET placeholders. Example: with only Origem2 "X", Valor 10
                ' and ID 7 set, the SQL is "UPDATE CX_RECEBIDAS SET Origem2=?,Valor=?,Desab=?
                ' Where ID=7".
                SQL = "UPDATE CX_RECEBIDAS SET " & SError & " Where ID=" & _CX_Recebidas.ID
                .CommandText = SQL
                .Transaction = _transacao

                .ExecuteNonQuery()
                .Parameters.Clear()
            End With

            _transacao.Commit()
            cerror = True
            Return (cerror)
        Catch ex As Exception
            ' Undoes the UPDATE; the new Exception keeps only the original message.
            If _transacao IsNot Nothing Then _transacao.Rollback()
            Throw New Exception(ex.Message)
        Finally
            If Not _transacao Is Nothing Then
                _transacao.Dispose()
                _transacao = Nothing
            End If

            ' Cancel and Dispose release the command's resources before the connection is closed
            ' below.
            If Not Command Is Nothing Then
                Command.Cancel()
                Command.Dispose()
                Command = Nothing
            End If
            Loguin.DAL.Conexao.Desconectar()
        End Try
    End Function
End Class
