' Adds receipts to CX_RECIBO. ObterUltimoRecibo proposes the next document number as the highest
' stored Doc plus one, and Adicionar_Recibo uses it when no Doc is given. Adicionar_Recibo then
' inserts a row holding only the arguments that pass their checks, inside a read-committed
' transaction on the shared Conexao connection. Both methods dispose the instance's command in
' Finally, so each instance is good for one call of either method.
Imports System.Data.OleDb
Imports Loguin.DAL
Imports Extencoes_Solar.Solar.Extencao

Public Class Adicionar_ReciboDao
    Dim _transacao As OleDbTransaction = Nothing
    Dim _retvalor As Boolean = False
    ''' <summary>
    ''' Shared by both methods. After either one finishes it is Nothing, and a later call on the
    ''' same instance fails.
    ''' </summary>
    Dim Command As OleDbCommand = New OleDbCommand
    Public Function ObterUltimoRecibo() As Integer
        Try
            ' The result stays 1 when the query returns no row or returns a value that CInt cannot
            ' convert.
            ObterUltimoRecibo = 1
            Conexao.Conectar()
            Command.Connection = Conexao.connection
            Dim consulta As String = ""

            consulta = "SELECT Max(CX_RECIBO.Doc) AS MaxDeID_CX_Recibo FROM CX_Recibo "
            Command.CommandText = consulta
            Dim reader As OleDbDataReader = Command.ExecuteReader()
            While reader.Read
                Try
                    ' MAX over an empty table gives DBNull, CInt then throws, and the inner Catch
                    ' keeps the result at 1. With a highest Doc of 41, the result is 42.
                    ObterUltimoRecibo = CInt(reader.Item("MaxDeID_CX_Recibo")) + 1
                Catch ex As Exception
                    ObterUltimoRecibo = 1
                End Try
            End While
            reader.Close()
        Catch ex As Exception
            Throw New Exception(ex.Message)
        Finally ' fechar a conexao sempre que aplicação terminar
            If Not Command Is Nothing Then
                Command.Cancel()
                Command.Dispose()
                Command = Nothing
            End If
            Conexao.Desconectar()

        End Try
    End Function
    Public Function Adicionar_Recibo(Doc As String,
                                     Tipo As String,
                                     Data As String,
                                     CEmit As String,
                                     NClifor As String,
                                     CPF As String,
                                     Ende As String,
                                     Valor As String,
                                     Cheque As String,
                                     Banco As String,
                                     Agencia As String,
                                     Extenso As String,
                                     Ref As String,
                                     Optional juros As Double = 0,
                                     Optional descontos As Double = 0,
                                     Optional despesas As Double = 0,
                                     Optional valor1 As Double = 0) As Boolean

        Try
            ' Doc and the other string arguments must not be Nothing, because Trim on Nothing
            ' throws. For the arguments checked after the transaction has begun, that throw rolls
            ' the transaction back.
            If Doc.Trim = "" Then
                ' A separate instance is used because ObterUltimoRecibo disposes the command of
                ' the instance it runs on, and this method still needs that command for the
                ' insert.
                Dim UltimoRecibo As New Adicionar_ReciboDao
                ' The Integer result is converted to a string. It is read through its own connect
                ' and disconnect cycle before this method opens its connection and transaction.
                Doc = UltimoRecibo.ObterUltimoRecibo()
            End If
            Conexao.Conectar()
            _transacao = Conexao.connection.BeginTransaction(IsolationLevel.ReadCommitted)
            With Command
                .Connection = Conexao.connection
                .CommandType = CommandType.Text
                Dim consulta As String = "" : Dim Arr(,) As Object
                ' Arr holds one row per column, with the name at index 0 and "?" or "" at index 1.
                ' Rows 0 to 16 are filled, and row 17 stays Nothing.
                ReDim Arr(17, 1) : Dim Ci As Integer = 0 : Dim strC As Object = "" : Dim strv As Object = ""


                Arr(0, 0) = "Doc"
                If Doc.Trim() <> "" Then
                    Arr(0, 1) = "?"
                    ' Parameters are bound by position to the "?" marks, so the order of
                    ' AddWithValue calls must follow the row order of Arr.
                    .Parameters.AddWithValue("?", Doc)
                Else
                    Arr(0, 1) = ""
                End If
                Arr(1, 0) = "Tipo"
                If Tipo.Trim() <> "" Then
                    Arr(1, 1) = "?"
                    .Parameters.AddWithValue("?", Tipo.Trim.Left(1))
                Else
                    Arr(1, 1) = ""
                End If
                Arr(2, 0) = "Demis"
                ' Data is written as the original string only when IsDate accepts it. Any other
                ' text leaves Demis out.
                If IsDate(Data) Then
                    Arr(2, 1) = "?"
                    .Parameters.AddWithValue("?", Data)
                Else
                    Arr(2, 1) = ""
                End If
                Arr(3, 0) = "CEmit"
                ' Val reads the leading number, so "", "0" or text starting with a letter gives 0
                ' and leaves CEmit out. When the check passes, the unchanged string is what gets
                ' sent.
                If Val(CEmit) > 0 Then
                    Arr(3, 1) = "?"
                    .Parameters.AddWithValue("?", CEmit)
                Else
                    Arr(3, 1) = ""
                End If
                Arr(4, 0) = "NClifor"
                If NClifor.ToString.Trim() <> "" Then
                    Arr(4, 1) = "?"
                    .Parameters.AddWithValue("?", NClifor.ToString.Left(50))
                Else
                    Arr(4, 1) = ""
                End If
                Arr(5, 0) = "CPF"
                If CPF.Trim() <> "" Then
                    Arr(5, 1) = "?"
                    .Parameters.AddWithValue("?", CPF.Trim.Left(18))
                Else
                    Arr(5, 1) = ""
                End If
                ' The brackets quote End so the database reads it as a column name rather than as
                ' an SQL keyword.
                Arr(6, 0) = "[End]"
                If Ende.Trim() <> "" Then
                    Arr(6, 1) = "?"
                    .Parameters.AddWithValue("?", Ende.Trim.Left(200))
                Else
                    Arr(6, 1) = ""
                End If
                Arr(7, 0) = "Cheque"
                If Cheque.Trim() <> "" Then
                    Arr(7, 1) = "?"
                    .Parameters.AddWithValue("?", Cheque.Trim.Left(7))
                Else
                    Arr(7, 1) = ""
                End If
                Arr(8, 0) = "Banco"
                If Banco.Trim() <> "" Then
                    Arr(8, 1) = "?"
                    .Parameters.AddWithValue("?", Banco.Trim.Left(30))
                Else
                    Arr(8, 1) = ""
                End If
                Arr(9, 0) = "Agencia"
                If Agencia.Trim() <> "" Then
                    Arr(9, 1) = "?"
                    .Parameters.AddWithValue("?", Agencia.Trim.Left(6))
                Else
                    Arr(9, 1) = ""
                End If
                Arr(10, 0) = "Extenso"
                If Extenso.Trim() <> "" Then
                    Arr(10, 1) = "?"
                    .Parameters.AddWithValue("?", Extenso.Trim)
                Else
                    Arr(10, 1) = ""
                End If
                Arr(11, 0) = "Ref"
                If Ref.Trim() <> "" Then
                    Arr(11, 1) = "?"
                    .Parameters.AddWithValue("?", Ref.Trim)
                Else
                    Arr(11, 1) = ""
                End If
                Arr(12, 0) = "Valor"
                ' Valor is text compared as a number, so only numeric values above zero are
                ' written; blank or other text leaves the column out. The string itself is sent.
                If IsNumeric(Valor) AndAlso Valor > 0 Then
                    Arr(12, 1) = "?"
                    .Parameters.AddWithValue("?", Valor)
                Else
                    Arr(12, 1) = ""
                End If
                Arr(13, 0) = "juros"
                ' The optional amounts default to 0, so any amount that is not passed, or is zero
                ' or negative, is left out of the insert.
                If juros > 0 Then
                    Arr(13, 1) = "?"
                    .Parameters.AddWithValue("?", juros)
                Else
                    Arr(13, 1) = ""
                End If
                Arr(14, 0) = "despesas"
                If despesas > 0 Then
                    Arr(14, 1) = "?"
                    .Parameters.AddWithValue("?", despesas)
                Else
                    Arr(14, 1) = ""
                End If
                Arr(15, 0) = "descontos"
                If descontos > 0 Then
                    Arr(15, 1) = "?"
                    .Parameters.AddWithValue("?", descontos)
                Else
                    Arr(15, 1) = ""
                End If
                Arr(16, 0) = "valor1"
                If valor1 > 0 Then
                    Arr(16, 1) = "?"
                    .Parameters.AddWithValue("?", valor1)
                Else
                    Arr(16, 1) = ""
                End If

                Dim StrC1 As Integer
                ' Row 17 is never set, and VB compares Nothing as equal to "", so it is skipped
                ' like the unused columns.
                For Ci = 0 To 17
                    If Arr(Ci, 1) <> "" Then
                        strC = strC & Arr(Ci, 0) & ","
                    End If
                Next
                ' Removes the trailing comma. For example, "Doc,Tipo,Valor," becomes
                ' "Doc,Tipo,Valor", and the placeholders become "?,?,?".
                StrC1 = strC.ToString.Length - 1
                If Right(strC, 1) = "," Then
                    strC = Left(strC, StrC1)
                End If
                For Ci = 0 To 17
                    If Arr(Ci, 1) <> "" Then
                        strv = strv & Arr(Ci, 1) & ","
                    End If
                Next
                StrC1 = strv.ToString.Length - 1
                If Right(strv, 1) = "," Then
                    strv = Left(strv, StrC1)
                End If

                consulta = "INSERT  INTO  CX_RECIBO  (" & strC & ")" & " VALUES (" & strv & ")"
                .CommandText = consulta
                .Transaction = _transacao
                .ExecuteNonQuery()
                .Parameters.Clear()
            End With
            _transacao.Commit()
            ' Returns True only after the commit. Any failure rolls back and rethrows, so False is
            ' never returned.
            Adicionar_Recibo = True

        Catch ex As Exception
            If _transacao IsNot Nothing Then _transacao.Rollback()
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
            ' The connection is closed on every path, including after a rollback.
            Conexao.Desconectar()

        End Try

    End Function
End Class
