Imports System.Data.OleDb
Imports Loguin.Entidades
Imports Extencoes_Solar.Solar.Extencao
Public Class AdicionarKey_UsuarioDao
    ''' <summary>
    ''' _transacao holds the transaction that AdicionarKey_Usuario opens, from BeginTransaction
    ''' until the commit or rollback, and is cleared in that method's Finally.
    ''' </summary>
    Dim _transacao As OleDbTransaction = Nothing, _retvalor As Boolean = False
    Dim Command As OleDbCommand = New OleDbCommand

#Region "Obter Ultimo Codigo"
    ''' <summary>
    ''' Returns one more than the highest CUsuario. Example: a maximum of 41 gives 42. When the
    ''' table is empty, Max yields a null, CInt throws, and the inner Catch returns 1.
    ''' </summary>
    Public Function ObterUltimo() As Integer
        Try
            Dim Ultimo As Integer = 1
            Conexao.Conectar()
            Command.Connection = Conexao.connection
            Dim sql As String = ""
            '!-criamos a instrucao sql
            sql = "SELECT Max(KEY_USUARIO.CUsuario) AS MaxDeID_KEY_USUARIO FROM KEY_USUARIO "
            Command.CommandText = sql
            Dim dr As OleDbDataReader = Command.ExecuteReader
            While dr.Read
                Try
                    ' An aggregate with no GROUP BY returns exactly one row, so this loop runs a
                    ' single time.
                    Ultimo = CInt(dr("MaxDeID_KEY_USUARIO")) + 1
                Catch ex As Exception
                    Ultimo = 1
                End Try
            End While
            dr.Close()
            Return Ultimo
        Catch ex As Exception
            ' Callers receive a plain Exception that carries only the original message.
            Throw New Exception(ex.Message)
        Finally
            If Command IsNot Nothing Then
                Command.Cancel()
                Command.Dispose()
                Command = Nothing
            End If
            Conexao.Desconectar()
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Inserts one KEY_USUARIO row. The column list includes only the fields that have a usable
    ''' value, plus Admin, Logado and Desab, which are always included. The new code comes from
    ''' ObterUltimo. Returns True after the commit; on failure it rolls back and throws.
    ''' </summary>
    Public Function AdicionarKey_Usuario(ByVal NUsuario As String, ByVal Senha As String, ByVal Dias As Integer,
                                          ByVal CCliFor As Integer, ByVal Adm As Boolean, ByVal Depart As String,
                                          ByVal TerminalLog As String, ByVal ModuloLog As String,
                                         ByVal Logado As Boolean, ByVal ObsLog As String, ByVal Obs As String,
                                         ByVal Desab As Boolean, ByVal CCusto As Integer, ByVal BANCO As String, ByVal LOCAL As String,
                                         Optional ByVal DSenha As DateTime? = Nothing) As Boolean
        Dim _retvalor As Boolean = False
        Try
            ' ObterUltimo opens and closes the connection itself and clears the Command field in
            ' its Finally, so the connection is reopened and a new command is built below. The
            ' code is read before the transaction begins.
            Dim ultimo As Integer = ObterUltimo()
            Conexao.Conectar()
            _transacao = Conexao.connection.BeginTransaction(IsolationLevel.ReadCommitted)
            Command = New OleDbCommand()
            With Command
                .Connection = Conexao.connection
                .CommandType = CommandType.Text
                Dim _sql As String = ""
                ' VB upper bounds are inclusive, so this is an 18 by 2 array. Column 0 holds the
                ' column name, and column 1 holds "?" when the field is included or "" when it is
                ' skipped. Row 17 is never set and stays Nothing, which compares equal to "" and
                ' is skipped.
                Dim parametros(17, 1)
                Dim x As Integer = 0
                Dim campos As Object = ""
                Dim valores As Object = ""
                parametros(0, 0) = "NUsuario"
                ' Every "?" placeholder is matched by position. Each value must therefore be added
                ' in the same index order as its row here, or the values would shift into the
                ' wrong columns.
                If NUsuario.Trim <> "" Then
                    parametros(0, 1) = "?"
                    .Parameters.AddWithValue("?", NUsuario)
                Else
                    parametros(0, 1) = ""
                End If

                parametros(1, 0) = "Senha"
                If Senha.Trim <> "" Then
                    parametros(1, 1) = "?"
                    .Parameters.AddWithValue("?", Senha.Trim())
                Else
                    parametros(1, 1) = ""
                End If

                parametros(2, 0) = "Dias"
                ' A Dias value of zero or less leaves the column out of the insert.
                If Val(Dias) > 0 Then
                    parametros(2, 1) = "?"
                    .Parameters.AddWithValue("?", Dias)
                Else
                    parametros(2, 1) = ""
                End If

                parametros(3, 0) = "DSenha"
                If DSenha IsNot Nothing Then
                    parametros(3, 1) = "?"
                    .Parameters.AddWithValue("?", DSenha)
                Else
                    parametros(3, 1) = ""
                End If

                parametros(4, 0) = "CCliFor"
                If CCliFor > 0 Then
                    parametros(4, 1) = "?"
                    .Parameters.AddWithValue("?", CCliFor)
                Else
                    parametros(4, 1) = ""
                End If

                parametros(5, 0) = "CCusto"
                If Val(CCusto) > 0 Then
                    parametros(5, 1) = "?"
                    .Parameters.AddWithValue("?", CCusto)
                Else
                    parametros(5, 1) = ""
                End If

                ' The square brackets quote these column names so they are read as identifiers.
                parametros(6, 0) = "[Admin]"
                parametros(6, 1) = "?"
                .Parameters.AddWithValue("?", Adm)

                parametros(7, 0) = "Depart"
                If Depart.Trim <> "" Then
                    parametros(7, 1) = "?"
                    .Parameters.AddWithValue("?", ExtencaoSolar.Left(Depart.Trim(), 50))
                Else
                    parametros(7, 1) = ""
                End If

                parametros(8, 0) = "TerminalLog"
                If TerminalLog.Trim <> "" Then
                    parametros(8, 1) = "?"
                    .Parameters.AddWithValue("?", ExtencaoSolar.Left(TerminalLog.Trim(), 50))
                Else
                    parametros(8, 1) = ""
                End If

                parametros(9, 0) = "ModuloLog"
                ' Val reads the leading number of the string. "12abc" gives 12 and includes the
                ' column, while "abc" gives 0 and leaves it out. The original string is what gets
                ' bound.
                If Val(ModuloLog) > 0 Then
                    parametros(9, 1) = "?"
                    .Parameters.AddWithValue("?", ModuloLog)
                Else
                    parametros(9, 1) = ""
                End If

                parametros(10, 0) = "Logado"
                parametros(10, 1) = "?"
                .Parameters.AddWithValue("?", Logado)

                parametros(11, 0) = "Obs"
                If Obs.Trim <> "" Then
                    parametros(11, 1) = "?"
                    .Parameters.AddWithValue("?", ExtencaoSolar.Left(Obs.Trim(), 50))
                Else
                    parametros(11, 1) = ""
                End If

                parametros(12, 0) = "[Desab]"
                parametros(12, 1) = "?"
                .Parameters.AddWithValue("?", Desab)

                parametros(13, 0) = "BANCO"
                ' The emptiness test uses the trimmed text, but BANCO and LOCAL are bound as
                ' given, not trimmed.
                If BANCO.Trim <> "" Then
                    parametros(13, 1) = "?"
                    .Parameters.AddWithValue("?", BANCO)
                Else
                    parametros(13, 1) = ""
                End If


                parametros(14, 0) = "[LOCAL]"
                If LOCAL.Trim <> "" Then
                    parametros(14, 1) = "?"
                    .Parameters.AddWithValue("?", LOCAL)
                Else
                    parametros(14, 1) = ""
                End If


                parametros(15, 0) = "ObsLog"
                If ObsLog.Trim <> "" Then
                    parametros(15, 1) = "?"
                    .Parameters.AddWithValue("?", ExtencaoSolar.Left(ObsLog.Trim(), 200))
                Else
                    parametros(15, 1) = ""
                End If

                parametros(16, 0) = "CUsuario"
                ' When the table is empty, ObterUltimo returns 1, so the column is still included
                ' in that case.
                If ultimo > 0 Then
                    parametros(16, 1) = "?"
                    .Parameters.AddWithValue("?", ultimo)
                Else
                    parametros(16, 1) = ""
                End If
                ' Builds the column list in index order. Example: if only Admin, Logado, Desab and
                ' CUsuario are kept, the list is "[Admin],Logado,[Desab],CUsuario," before the
                ' trailing comma is cut.
                For i As Integer = 0 To 17
                    If parametros(i, 1) <> "" Then
                        campos &= parametros(i, 0) & ","
                    End If
                Next
                ' The length minus one drops exactly the last character, which is the trailing
                ' comma.
                Dim tamanho As Integer = campos.ToString.Length - 1
                If ExtencaoSolar.Right(campos, 1) = "," Then
                    campos = ExtencaoSolar.Left(campos, tamanho)
                End If

                ' The placeholders are built in the same index order as the columns, so the nth
                ' "?" lines up with the nth column and the nth parameter added. In the example
                ' above this gives "?,?,?,?".
                For i As Integer = 0 To 17
                    If parametros(i, 1) <> "" Then
                        valores &= parametros(i, 1) & ","
                    End If
                Next
                tamanho = valores.ToString.Length - 1
                If ExtencaoSolar.Right(valores, 1) = "," Then
                    valores = ExtencaoSolar.Left(valores, tamanho)
                End If
                ' Continuing the example, the statement becomes INSERT INTO KEY_USUARIO
                ' ([Admin],Logado,[Desab],CUsuario) VALUES (?,?,?,?).
                _sql = ("INSERT  INTO  KEY_USUARIO  (" & campos & ")" & " VALUES (" & valores & ")")
                .CommandText = _sql
                ' The command must be enlisted in the transaction opened on the same connection
                ' before it executes.
                .Transaction = _transacao
                .ExecuteNonQuery()
                .Parameters.Clear()
            End With
            _transacao.Commit()
            _retvalor = True
            Return _retvalor

        Catch ex As Exception
            ' The transaction is rolled back before the exception is rethrown, and the rethrown
            ' exception carries only the message.
            If _transacao IsNot Nothing Then
                _transacao.Rollback()
            End If
            Throw New Exception(ex.Message)

        Finally
            ' The transaction and the command are disposed, and the shared connection is closed,
            ' on both the success path and the failure path.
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
