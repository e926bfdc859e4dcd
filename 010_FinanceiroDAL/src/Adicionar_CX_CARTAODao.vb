' Inserts one CX_CARTAO row from the object placed in the public _CX_CArtao field, writing only
' the columns that hold a usable value. AdicionarCX_CARTAO first takes an ID from
' ObterUltimoCX_CArtao. It then opens the shared Conexao connection, starts a read-committed
' transaction and builds the column list, the placeholder list and the parameter collection in one
' fixed order. The statement runs inside the transaction, which is committed on success and rolled
' back on any error. The command is disposed at the end of each call, so an instance serves a
' single insert.
Imports System.Data.OleDb
Imports Loguin.DAL
Imports Extencoes_Solar.Solar.Extencao
Imports Key.Entidades

Public Class Adicionar_CX_CARTAODao
    Dim _transacao As OleDbTransaction = Nothing
    Dim _retvalor As Boolean = False
    ''' <summary>
    ''' Must be set before AdicionarCX_CARTAO runs. Its string members DOC, NCLIFOR, NBand, OBS,
    ''' Origem and NBCO must not be Nothing, because calling Trim on Nothing throws; the insert is
    ''' then rolled back and an exception reaches the caller.
    ''' </summary>
    Public _CX_CArtao As CX_CARTAO
    ''' <summary>
    ''' Created once with the instance, then disposed and set to Nothing in the Finally block, so a
    ''' second call on the same instance fails when it reaches the With block.
    ''' </summary>
    Dim Command As OleDbCommand = New OleDbCommand
    Public Function AdicionarCX_CARTAO() As Boolean
        Try
            Dim UltimoCX_CARTAo As New ObterUltimoCX_CARTAoDao
            ' The ID is read before the connection is opened and outside the transaction. A result
            ' of zero or less leaves ID out of the insert.
            Dim Codigo As Integer = UltimoCX_CARTAo.ObterUltimoCX_CArtao()
            Conexao.Conectar()
            _transacao = Conexao.connection.BeginTransaction(IsolationLevel.ReadCommitted)
            With Command
                .Connection = Conexao.connection
                .CommandType = CommandType.Text
                ' Each row of Arr pairs a column name at index 0 with "?" when a value is
                ' supplied, or "" when the column is skipped. 18 rows are allocated, and rows 0 to
                ' 15 are filled.
                Dim consulta As String = "" : Dim Arr(,) As Object
                ReDim Arr(17, 1) : Dim Ci As Integer = 0 : Dim strC As Object = "" : Dim strv As Object = ""
                Arr(0, 0) = "ID"
                If Codigo > 0 Then
                    Arr(0, 1) = "?"
                    ' OleDb binds "?" placeholders by position, so each AddWithValue must happen
                    ' in the same order as its row in Arr. Reordering one without the other puts
                    ' values into the wrong columns.
                    .Parameters.AddWithValue("?", Codigo)
                Else
                    Arr(0, 1) = ""
                End If
                Arr(1, 0) = "CCLifor"
                If _CX_CArtao.CCLifor > 0 Then
                    Arr(1, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CArtao.CCLifor)
                Else
                    Arr(1, 1) = ""
                End If
                Arr(2, 0) = "Doc"
                If _CX_CArtao.DOC.Trim <> "" Then
                    Arr(2, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CArtao.DOC.Trim.Left(20))
                Else
                    Arr(2, 1) = ""
                End If
                Arr(3, 0) = "DMOv"
                If _CX_CArtao.DMOv IsNot Nothing Then
                    Arr(3, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CArtao.DMOv)
                Else
                    Arr(3, 1) = ""
                End If
                Arr(4, 0) = "NCLIFOR"
                If _CX_CArtao.NCLIFOR.Trim <> "" Then
                    Arr(4, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CArtao.NCLIFOR.Trim.Left(150))
                Else
                    Arr(4, 1) = ""
                End If
                Arr(5, 0) = "CBand"
                If _CX_CArtao.CBand > 0 Then
                    Arr(5, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CArtao.CBand)
                Else
                    Arr(5, 1) = ""
                End If
                Arr(6, 0) = "Valor"
                If _CX_CArtao.VALOR > 0 Then
                    Arr(6, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CArtao.VALOR)
                Else
                    Arr(6, 1) = ""
                End If
                Arr(7, 0) = "NBand"
                If _CX_CArtao.NBand.Trim <> "" Then
                    Arr(7, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CArtao.NBand.Trim.Left(30))
                Else
                    Arr(7, 1) = ""
                End If
                Arr(8, 0) = "OBS"
                If _CX_CArtao.OBS.Trim <> "" Then
                    Arr(8, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CArtao.OBS.Trim)
                Else
                    Arr(8, 1) = ""
                End If
                Arr(9, 0) = "Origem"
                If _CX_CArtao.Origem.Trim <> "" Then
                    Arr(9, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CArtao.Origem.Trim.Left(20))
                Else
                    Arr(9, 1) = ""
                End If
                Arr(10, 0) = "CBco"
                If _CX_CArtao.CBco > 0 Then
                    Arr(10, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CArtao.CBco)
                Else
                    Arr(10, 1) = ""
                End If
                Arr(11, 0) = "NBCO"
                If _CX_CArtao.NBCO.Trim <> "" Then
                    Arr(11, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CArtao.NBCO.Trim.Left(30))
                Else
                    Arr(11, 1) = ""
                End If
                Arr(12, 0) = "DCompBco"
                If _CX_CArtao.DCompBco IsNot Nothing Then
                    Arr(12, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CArtao.DCompBco)
                Else
                    Arr(12, 1) = ""
                End If
                Arr(13, 0) = "COmp"
                ' Booleans are written only when True. False leaves the column out, just as zero
                ' or less does for numbers and Nothing does for dates.
                If _CX_CArtao.COmp Then
                    Arr(13, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CArtao.COmp)
                Else
                    Arr(13, 1) = ""
                End If
                Arr(14, 0) = "COmpAuto"
                If _CX_CArtao.COmpAuto Then
                    Arr(14, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CArtao.COmpAuto)
                Else
                    Arr(14, 1) = ""
                End If
                Arr(15, 0) = "DVenc"
                If _CX_CArtao.DVenc IsNot Nothing Then
                    Arr(15, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CArtao.DVenc)
                Else
                    Arr(15, 1) = ""
                End If
                Dim StrC1 As Integer
                For Ci = 0 To 16
                    ' Rows 16 and 17 are never set, and VB compares Nothing as an empty string, so
                    ' they are skipped along with the "" rows.
                    If Arr(Ci, 1) <> "" Then
                        strC = strC & Arr(Ci, 0) & ","
                    End If
                Next
                ' Drops the trailing comma. For example, with only ID and Valor set, strC goes
                ' from "ID,Valor," to "ID,Valor" and strv becomes "?,?", giving INSERT INTO
                ' CX_CARTAO (ID,Valor) VALUES (?,?).
                StrC1 = strC.ToString.Length - 1
                If Right(strC, 1) = "," Then
                    strC = Left(strC, StrC1)
                End If
                For Ci = 0 To 16
                    If Arr(Ci, 1) <> "" Then
                        strv = strv & Arr(Ci, 1) & ","
                    End If
                Next
                StrC1 = strv.ToString.Length - 1
                If Right(strv, 1) = "," Then
                    strv = Left(strv, StrC1)
                End If

                consulta = "INSERT  INTO  CX_CARTAO (" & strC & ")" & " VALUES (" & strv & ")"
                .CommandText = consulta
                .Transaction = _transacao
                .ExecuteNonQuery()
                .Parameters.Clear()
            End With
            _transacao.Commit()
            _retvalor = True
            AdicionarCX_CARTAO = True

        Catch ex As Exception
            ' Callers receive a new Exception holding only the original message, not the original
            ' exception type.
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
            ' Runs whether or not the insert succeeded, after the transaction and the command have
            ' been released.
            Conexao.Desconectar()

        End Try

    End Function
End Class
