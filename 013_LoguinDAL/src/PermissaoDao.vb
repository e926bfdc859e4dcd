Imports System.Data.OleDb
Imports Loguin.Entidades

Public Class PermissaoDao
    Dim Command = New OleDbCommand
    Dim da As New OleDbDataAdapter
    ''' <summary>
    ''' Returns all KEY_PERMIS rows for one user code as a DataTable; when no row matches, Fill
    ''' leaves the table empty rather than returning Nothing.
    ''' </summary>
    Public Function ObterPermissaoUsuario(ByVal CUsuario As Integer) As DataTable
        Try
            Conexao.Conectar()
            Command.Connection = Conexao.connection
            Command.CommandText = "SELECT * FROM KEY_PERMIS WHERE CUSUARIO=@CUsuario"

            ' OleDb binds parameters by the order they are added, not by name, so this single
            ' value fills the one placeholder even though its name is spelled differently.
            Command.Parameters.AddWithValue("@CUSUARIO", CUsuario)
            da = New OleDbDataAdapter(Command)
            Dim DT As New DataTable
            da.Fill(DT)
            Return DT

        Catch ex As Exception
            Throw
        Finally
            ' This block runs after the Return as well as after the rethrow, so the adapter, the
            ' command and the shared connection are released on both paths.
            If da IsNot Nothing Then
                da.Dispose()
                da = Nothing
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
