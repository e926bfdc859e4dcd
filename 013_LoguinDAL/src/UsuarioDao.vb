Imports System.Data.OleDb
Imports Loguin.Entidades

Public Class UsuarioDao
    Dim Command As OleDbCommand = New OleDbCommand
    ''' <summary>
    ''' Picks one of three lookups, tested in order: name plus password when the trimmed password is
    ''' non-empty, otherwise the code when cUsuario is greater than 0, otherwise the name alone. For
    ''' example, ("ana", "", 7) searches only by CUSUARIO 7 and ignores the name. Returns Nothing
    ''' when no row matches.
    ''' </summary>
    Public Function ObterUsuarioPeloUsuarioESenha(ByVal nomeusuario As String, Optional senha As String = "", Optional cUsuario As Integer = 0) As Key_Usuario
        Try
            ' A new command is created on each call, so parameters added by an earlier call do not
            ' pile up on this one.
            Command = New OleDbCommand
            Conexao.Conectar()
            Command.Connection = Conexao.connection
            If senha.Trim <> "" Then
                Command.CommandText = "SELECT * FROM KEY_USUARIO WHERE NUSUARIO=@nomeusuario AND SENHA=@senha"
                ' The placeholders are filled by position, so the name must be added before the
                ' password to match their order in the SQL.
                Command.Parameters.AddWithValue("@NUSUARIO", nomeusuario.Trim)
                Command.Parameters.AddWithValue("@SENHA", senha.Trim)
            ElseIf (cUsuario > 0) Then
                Command.CommandText = "SELECT * FROM KEY_USUARIO WHERE CUSUARIO=@cUsuario"
                Command.Parameters.AddWithValue("@cUsuario", cUsuario)
            Else
                Command.CommandText = "SELECT * FROM KEY_USUARIO WHERE NUSUARIO=@nomeusuario"
                Command.Parameters.AddWithValue("@NUSUARIO", nomeusuario.Trim)
            End If

            Dim dr As OleDbDataReader = Command.ExecuteReader
            Dim NewUsuario As Key_Usuario = Nothing
            ' If several rows match, each one overwrites NewUsuario, so the last row read is the
            ' one returned.
            While dr.Read
                NewUsuario = New Key_Usuario With {
                    .CUsuario = Convert.ToInt32(dr("CUsuario")),
                                .NUsuario = dr("Nusuario").ToString,
                                .Senha = dr("senha").ToString,
                                .CCLifor = dr("CClifor").ToString,
                                .Dias = dr("Dias").ToString}

                ' Converting a database null with ToString gives an empty string, so a null DSenha
                ' also falls into the Else branch and is replaced by today's date in short-date
                ' form.
                If IsDBNull(dr("DSenha").ToString) = False AndAlso
                    String.IsNullOrEmpty(dr("DSenha").ToString) = False Then
                    NewUsuario.DSenha = dr("DSenha").ToString
                Else
                    NewUsuario.DSenha = FormatDateTime(Date.Now, DateFormat.ShortDate)
                End If

                NewUsuario.Admin = dr("Admin").ToString
                NewUsuario.Depart = dr("Depart").ToString
                NewUsuario.TerminalLog = dr("TerminalLog").ToString
                NewUsuario.Logado = dr("Logado").ToString
                NewUsuario.ObsLog = dr("ObsLog").ToString
                NewUsuario.Obs = dr("Obs").ToString
                NewUsuario.Desab = dr("Desab").ToString
                ' If reading CCusto throws, for instance because the column is not in the result,
                ' the cost center defaults to 1.
                Try
                    NewUsuario.CCusto = dr("CCusto").ToString
                Catch ex As Exception
                    NewUsuario.CCusto = 1
                End Try

                NewUsuario.BANCO = dr("BANCO").ToString
                NewUsuario.LOCAL = dr("LOCAL").ToString
            End While
            dr.Close()
            Return NewUsuario
        Catch ex As Exception
            Throw
        Finally
            ' Any error from cancelling the command is swallowed here, so Desconectar below still
            ' runs.
            Try
                If Command IsNot Nothing Then
                    Command.Cancel()
                    Command = Nothing
                End If
            Catch ex As Exception

            End Try
            Conexao.Desconectar()
        End Try
    End Function

End Class
