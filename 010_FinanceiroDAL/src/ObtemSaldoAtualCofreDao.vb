' Reads the balance stored in the CX_Cofre row with the highest ID, either the current balance
' (Saldo_Atu) or the previous one (Saldo_ant), and returns it as a Double.
Imports System.Data.OleDb
Imports Loguin.DAL.Conexao
Imports Solar.Core
Public Class ObtemSaldoAtualCofreDao

    ''' <summary>
    ''' Holds the last value read across calls: if CX_Cofre has no rows, the method returns what
    ''' this field already holds, 0 on a new instance.
    ''' </summary>
    Public VALORRESOULDADO As Double = 0

    Dim Command As OleDbCommand = New OleDbCommand()

    Public Function ObtemSaldoAtualCofre(Optional ATUAL As Boolean = True) As Double

        Try

            ' A fresh command per call, so the instance still works after Finally disposes and
            ' clears the previous one.
            Command = New OleDbCommand
            Conectar()
            Command.Connection = connection
            Dim Sql As String = ""
            If ATUAL Then
                Sql = " SELECT TOP 1  CX_Cofre.Saldo_Atu  AS SomaDeSaldo" & " FROM CX_Cofre ORDER BY CX_Cofre.ID DESC"
            Else
                Sql = " SELECT TOP 1  CX_Cofre.Saldo_ant AS SomaDeSaldo" & " FROM CX_Cofre ORDER BY CX_Cofre.ID DESC"
            End If
            Command.CommandText = Sql
            Dim dr As OleDbDataReader = Command.ExecuteReader

            While dr.Read

                VALORRESOULDADO = dr("SomaDeSaldo")

            End While
            dr.Close()
            Command.Dispose()
            Return VALORRESOULDADO

        Catch ex As Exception

            Throw New Exception(ex.Message)

        Finally
            If Command IsNot Nothing Then

                Command.Cancel()
                Command.Dispose()
                Command = Nothing
            End If
            Desconectar()

        End Try
    End Function
End Class
