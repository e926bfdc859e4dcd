' Reports whether a remittance with the given sequence number exists for a bank code in Bco_Rm. It
' does this by reading Max(SeqRemessa) over the rows that match both values.
Imports Loguin.DAL
Imports System.Data.OleDb

Public Class VerificaseSequenciaExisteRemessaDao
    Dim Dt As DataTable
    Dim Command As New OleDbCommand
    Dim da As OleDbDataAdapter = Nothing

    Public Function VerificaseSequenciaExisteRemessa(Optional ByVal SeqRemessa As Integer = 0, Optional ByVal CBco As Integer = 0) As Boolean
        Try

            Dim Retorno As Boolean = False

            ' A new command is created on each call, so the instance can be reused even though the
            ' Finally clears the field.
            Command = New OleDbCommand
            Conexao.Conectar()
            Command.Connection = Conexao.connection
            Dim sqlSelect As String = ""

            ' Both values are concatenated into the SQL as numbers. Because the rows are already
            ' filtered to one SeqRemessa, the Max is either that number or NULL when no row
            ' matches.
            sqlSelect = "SELECT Max(Bco_Rm.SeqRemessa) AS MaxRemessa" & _
                        " FROM Bco_Rm where cbco=" & Val(CBco) & " and SeqRemessa=" & Val(SeqRemessa)


            Command.CommandText = sqlSelect
            Dim dr As OleDbDataReader = Command.ExecuteReader
            While dr.Read()
                Try
                    ' A NULL makes CInt throw, and that is caught as False. A stored sequence of
                    ' 0, including the default argument, also gives False.
                    If CInt(dr("MaxRemessa")) > 0 Then
                        Retorno = True
                    End If
                Catch ex As Exception
                    Retorno = False
                End Try
            End While
            dr.Close()
            Command.Dispose()
            Return Retorno
        Catch ex As Exception
            Throw New Exception(ex.Message)
        Finally
            If Not da Is Nothing Then
                da.Dispose()
                da = Nothing
            End If
            If Not Command Is Nothing Then
                Command.Cancel()
                Command.Dispose()
                Command = Nothing
            End If
            Conexao.Desconectar()
        End Try

    End Function

End Class
