Imports System.Data.OleDb
Imports Loguin.Entidades

Public Class VencimentoSenhaDao
    Dim Command As OleDbCommand = New OleDbCommand

    ''' <summary>
    ''' Returns the user's DSenha as text. Returns Nothing when no row has this trimmed code.
    ''' Returns today's short date when the column is empty or null.
    ''' </summary>
    Public Function ObterVencimentoSenha(ByVal CUSUARIO As String) As ValidadeSenha
        Try
            Command = New OleDbCommand
            Conexao.Conectar()
            Command.Connection = Conexao.connection
            Command.CommandText = "SELECT DSenha FROM KEY_USUARIO WHERE CUSUARIO=@CUSUARIO"
            Command.Parameters.AddWithValue("@CUSUARIO", CUSUARIO.Trim)

            Dim dr As OleDbDataReader = Command.ExecuteReader
            Dim ValidadeSenha As ValidadeSenha = Nothing
            ' If the code matches more than one row, the last row read determines the result.
            While dr.Read
                ValidadeSenha = New ValidadeSenha
                If IsDBNull(dr("DSenha").ToString) = False AndAlso
                    String.IsNullOrEmpty(dr("DSenha").ToString) = False Then
                    ValidadeSenha.ValidadeSenha = dr("DSenha").ToString
                Else
                    ValidadeSenha.ValidadeSenha = FormatDateTime(Date.Now, DateFormat.ShortDate)
                End If
            End While
            dr.Close()
            Return ValidadeSenha
        Catch ex As Exception
            Throw
        Finally
            ' The command is released and the shared connection is closed whether the query
            ' succeeds or throws.
            If Command IsNot Nothing Then
                Command.Cancel()
                Command.Dispose()
                Command = Nothing
            End If
            Conexao.Desconectar()
        End Try
    End Function

End Class
