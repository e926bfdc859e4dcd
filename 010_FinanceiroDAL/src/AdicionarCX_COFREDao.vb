' Inserts one row into the CX_COFRE table from a CX_COFRE entity, inside a transaction on the
' shared Conexao connection. Each column is added only when its value counts as present. Each
' included column gets a positional "?" placeholder and a parameter added in the same order. The
' column and placeholder lists are then joined into an INSERT statement. One method runs it
' synchronously and the other runs it on a pool thread; both commit on success, roll back on
' failure and always close the connection.
Imports Loguin.DAL
Imports Key.Entidades
Imports Extencoes_Solar.Solar.Extencao
''' <summary>
''' Both methods read the entity from _CX_COFRE, so a caller must assign it before calling either
''' one.
''' </summary>
Public Class AdicionarCX_COFREDao

    ''' <summary>
    ''' Holds the transaction opened by a call; the Finally block disposes it and resets it to
    ''' Nothing.
    ''' </summary>
    Private _transacao As OleDbTransaction = Nothing
    Private _retvalor As Boolean = False
    Public _CX_COFRE As CX_COFRE
    ''' <summary>
    ''' One command shared by both methods; the Finally block of each method disposes it and sets it
    ''' to Nothing.
    ''' </summary>
    Private Command As New OleDbCommand
    ''' <summary>
    ''' Returns True once the insert commits; any failure is rethrown after rollback rather than
    ''' returned as False.
    ''' </summary>
    Public Function AdicionarCX_COFRE() As Boolean
        Try
            Conexao.Conectar()
            ' Opened after Conectar, because it needs the open Conexao.connection; the command is
            ' enlisted in it further down.
            _transacao = Conexao.connection.BeginTransaction(IsolationLevel.ReadCommitted)
            With Command

                .Connection = Conexao.connection
                .CommandType = CommandType.Text

                Dim sSQL As String = ""
                ' Each row pairs a column name with its placeholder; an empty placeholder leaves
                ' the column out of the INSERT. OleDb binds "?" by position, so parameters must be
                ' added in the same row order as the columns.
                Dim mArr(11, 1) As Object, nArr As Integer = 0, InsCampo As Object = "", InsValores As Object = ""

                mArr(0, 0) = "Origem1"
                ' Whitespace-only text counts as empty; text is trimmed and cut to 100 characters
                ' before binding.
                If Not _CX_COFRE.Origem1.Trim = "" Then
                    mArr(0, 1) = "?"
                    .Parameters.AddWithValue("?", ExtencaoSolar.Left((_CX_COFRE.Origem1.Trim), 100))
                Else
                    mArr(0, 1) = ""
                End If

                mArr(1, 0) = "CCliFor"
                ' Zero or negative values leave CCliFor out of the statement.
                If _CX_COFRE.CCLifor > 0 Then
                    mArr(1, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_COFRE.CCLifor)
                Else
                    mArr(1, 1) = ""
                End If

                mArr(2, 0) = "Obs"
                ' Obs is trimmed but not truncated, unlike the other text columns.
                If Not _CX_COFRE.OBS.Trim = "" Then
                    mArr(2, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_COFRE.OBS.Trim)
                Else
                    mArr(2, 1) = ""
                End If

                mArr(3, 0) = "DMov"
                ' IsDate accepts a date value or text that parses as one; otherwise DMov is
                ' omitted.
                If IsDate(_CX_COFRE.DMov) Then
                    mArr(3, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_COFRE.DMov)
                Else
                    mArr(3, 1) = ""
                End If

                mArr(4, 0) = "DC"
                ' Only the first character of the trimmed DC text is bound.
                If Not _CX_COFRE.DC.Trim = "" Then
                    mArr(4, 1) = "?"
                    .Parameters.AddWithValue("?", ExtencaoSolar.Left((_CX_COFRE.DC.Trim), 1))
                Else
                    mArr(4, 1) = ""
                End If

                mArr(5, 0) = "Saldo_Atu"
                ' Saldo_Atu, Valor and Saldo_ant are included only when greater than zero, so a
                ' zero or negative amount never reaches the INSERT.
                If _CX_COFRE.Saldo_Atu > 0 Then
                    mArr(5, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_COFRE.Saldo_Atu)
                Else
                    mArr(5, 1) = ""
                End If

                mArr(6, 0) = "Valor"
                If _CX_COFRE.Valor > 0 Then
                    mArr(6, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_COFRE.Valor)
                Else
                    mArr(6, 1) = ""
                End If

                mArr(7, 0) = "Saldo_ant"
                If _CX_COFRE.Saldo_ant > 0 Then
                    mArr(7, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_COFRE.Saldo_ant)
                Else
                    mArr(7, 1) = ""
                End If

                mArr(8, 0) = "fechado"
                ' fechado is bound unconditionally, so the column list always has at least one
                ' entry.
                mArr(8, 1) = "?"
                .Parameters.AddWithValue("?", _CX_COFRE.fechado)
                mArr(9, 0) = "NCLifor"
                If Not _CX_COFRE.NClifor.Trim = "" Then
                    mArr(9, 1) = "?"
                    ' NCLifor text is cut to 200 characters.
                    .Parameters.AddWithValue("?", ExtencaoSolar.Left((_CX_COFRE.NClifor.Trim), 200))
                Else
                    mArr(9, 1) = ""
                End If

                mArr(10, 0) = "Origem2"
                If Not _CX_COFRE.Origem2.Trim = "" Then
                    mArr(10, 1) = "?"
                    .Parameters.AddWithValue("?", ExtencaoSolar.Left((_CX_COFRE.Origem2.Trim), 100))
                Else
                    mArr(10, 1) = ""
                End If

                ' Rows with a placeholder are joined in index order; e.g. Origem1, Obs and fechado
                ' give "Origem1,Obs,fechado,".
                For i = 0 To 11
                    If mArr(i, 1) <> "" Then
                        InsCampo &= mArr(i, 0) & ","
                    End If
                Next
                ' Length minus one drops the trailing comma: "Obs,fechado," has 12 characters, and
                ' Left(…, 11) gives "Obs,fechado".
                Dim InsCampoLenght As Integer = InsCampo.ToString.Length - 1
                If Extencoes_Solar.Solar.Extencao.ExtencaoSolar.Right(InsCampo, 1) = "," Then
                    InsCampo = ExtencaoSolar.Left(InsCampo, InsCampoLenght)
                End If
                ' Walks the same rows in the same order as the column loop, so the Nth placeholder
                ' matches the Nth column and the Nth parameter.
                For i = 0 To 11
                    If mArr(i, 1) <> "" Then
                        InsValores &= mArr(i, 1) & ","
                    End If
                Next
                InsCampoLenght = InsValores.ToString.Length - 1
                If Extencoes_Solar.Solar.Extencao.ExtencaoSolar.Right(InsValores, 1) = "," Then
                    InsValores = ExtencaoSolar.Left(InsValores, InsCampoLenght)
                End If
                ' Only column names come from code; every value travels as a parameter.
                sSQL = "INSERT  INTO  CX_COFRE  (" & InsCampo & ")" & " VALUES (" & InsValores & ")"


                .CommandText = sSQL
                ' The command must join the open transaction before it runs.
                .Transaction = _transacao
                .ExecuteNonQuery()
                ' Clears the bound values after execution so the command holds no parameters
                ' afterwards.
                .Parameters.Clear()
            End With
            _transacao.Commit()
            _retvalor = True
            Return True
        Catch ex As Exception
            ' Undoes the uncommitted insert; the new exception carries only the original message.
            If _transacao IsNot Nothing Then _transacao.Rollback()
            Throw New Exception(ex.Message)
        Finally

            ' Runs after commit or rollback, so the transaction is disposed in both cases.
            If _transacao IsNot Nothing Then
                _transacao.Dispose()
                _transacao = Nothing
            End If

            If Command IsNot Nothing Then
                Command.Cancel()
                Command.Dispose()
                Command = Nothing
            End If
            ' Closes the shared connection whether the insert succeeded or failed.
            Conexao.Desconectar()
        End Try
    End Function


    ''' <summary>
    ''' Builds the statement exactly as AdicionarCX_COFRE does; only the execution step differs.
    ''' </summary>
    Public Async Function AdicionarCX_COFREAssinc() As Task(Of Boolean)
        Try
            Conexao.Conectar()
            _transacao = Conexao.connection.BeginTransaction(IsolationLevel.ReadCommitted)
            With Command
                .Connection = Conexao.connection
                .CommandType = CommandType.Text
                Dim sSQL As String = ""
                Dim mArr(11, 1) As Object, nArr As Integer = 0, InsCampo As Object = "", InsValores As Object = ""


                mArr(0, 0) = "Origem1"
                If Not _CX_COFRE.Origem1.Trim = "" Then
                    mArr(0, 1) = "?"
                    .Parameters.AddWithValue("?", ExtencaoSolar.Left((_CX_COFRE.Origem1.Trim), 100))
                Else
                    mArr(0, 1) = ""
                End If

                mArr(1, 0) = "CCliFor"
                If _CX_COFRE.CCLifor > 0 Then
                    mArr(1, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_COFRE.CCLifor)
                Else
                    mArr(1, 1) = ""
                End If

                mArr(2, 0) = "Obs"
                If Not _CX_COFRE.OBS.Trim = "" Then
                    mArr(2, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_COFRE.OBS.Trim)
                Else
                    mArr(2, 1) = ""
                End If

                mArr(3, 0) = "DMov"
                If IsDate(_CX_COFRE.DMov) Then
                    mArr(3, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_COFRE.DMov)
                Else
                    mArr(3, 1) = ""
                End If

                mArr(4, 0) = "DC"
                If Not _CX_COFRE.DC.Trim = "" Then
                    mArr(4, 1) = "?"
                    .Parameters.AddWithValue("?", ExtencaoSolar.Left((_CX_COFRE.DC.Trim), 1))
                Else
                    mArr(4, 1) = ""
                End If

                mArr(5, 0) = "Saldo_Atu"
                If _CX_COFRE.Saldo_Atu > 0 Then
                    mArr(5, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_COFRE.Saldo_Atu)
                Else
                    mArr(5, 1) = ""
                End If

                mArr(6, 0) = "Valor"
                If _CX_COFRE.Valor > 0 Then
                    mArr(6, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_COFRE.Valor)
                Else
                    mArr(6, 1) = ""
                End If

                mArr(7, 0) = "Saldo_ant"
                If _CX_COFRE.Saldo_ant > 0 Then
                    mArr(7, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_COFRE.Saldo_ant)
                Else
                    mArr(7, 1) = ""
                End If

                mArr(8, 0) = "fechado"
                mArr(8, 1) = "?"
                .Parameters.AddWithValue("?", _CX_COFRE.fechado)
                mArr(9, 0) = "NCLifor"
                If Not _CX_COFRE.NClifor.Trim = "" Then
                    mArr(9, 1) = "?"
                    .Parameters.AddWithValue("?", ExtencaoSolar.Left((_CX_COFRE.NClifor.Trim), 200))
                Else
                    mArr(9, 1) = ""
                End If

                mArr(10, 0) = "Origem2"
                If Not _CX_COFRE.Origem2.Trim = "" Then
                    mArr(10, 1) = "?"
                    .Parameters.AddWithValue("?", ExtencaoSolar.Left((_CX_COFRE.Origem2.Trim), 100))
                Else
                    mArr(10, 1) = ""
                End If

                For i = 0 To 11
                    If mArr(i, 1) <> "" Then
                        InsCampo &= mArr(i, 0) & ","
                    End If
                Next
                Dim InsCampoLenght As Integer = InsCampo.ToString.Length - 1
                If Extencoes_Solar.Solar.Extencao.ExtencaoSolar.Right(InsCampo, 1) = "," Then
                    InsCampo = ExtencaoSolar.Left(InsCampo, InsCampoLenght)
                End If
                For i = 0 To 11
                    If mArr(i, 1) <> "" Then
                        InsValores &= mArr(i, 1) & ","
                    End If
                Next
                InsCampoLenght = InsValores.ToString.Length - 1
                If ExtencaoSolar.Right(InsValores, 1) = "," Then
                    InsValores = ExtencaoSolar.Left(InsValores, InsCampoLenght)
                End If
                sSQL = "INSERT  INTO  CX_COFRE  (" & InsCampo & ")" & " VALUES (" & InsValores & ")"
                .CommandText = sSQL

                .Transaction = _transacao
                ' ExecuteNonQuery runs on a thread-pool thread while the caller awaits it. Commit,
                ' rollback and the Finally cleanup happen only after it completes.
                Await Task.Run(Sub()
                                   .ExecuteNonQuery()
                               End Sub)
                .Parameters.Clear()
            End With
            ' Reached only if the awaited execution finished without throwing.
            _transacao.Commit()
            _retvalor = True
            Return True
        Catch ex As Exception
            ' A failure inside the awaited task surfaces here and triggers the rollback.
            If _transacao IsNot Nothing Then _transacao.Rollback()
            Throw New Exception(ex.Message)
        Finally
            ' This cleanup releases the transaction, command and connection as in the synchronous
            ' method, but only after the await.
            If _transacao IsNot Nothing Then
                _transacao.Dispose()
                _transacao = Nothing
            End If

            If Command IsNot Nothing Then
                Command.Cancel()
                Command.Dispose()
                Command = Nothing
            End If
            Conexao.Desconectar()
        End Try
    End Function


End Class
