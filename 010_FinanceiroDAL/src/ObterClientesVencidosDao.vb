' Finds, for one client code, how many days lie between the oldest ARECEBER due date and now,
' returning at most one row with column DiasVencido. A two-row condition array becomes the WHERE
' clause: each filled entry is appended with a trailing AND, and the last one is then trimmed. The
' client code is bound as an OleDb parameter.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Key.Entidades

Public Class ObterClientesVencidosDao

    Dim Dt As DataTable
    Dim _oledap As OleDbDataAdapter = Nothing
    Dim Command As New OleDbCommand

    Public Function ObterClientesVencidos(ByVal CClifor As Integer) As DataTable
        Try
            Command = New OleDbCommand
            Loguin.DAL.Conexao.Conectar()
            Command.Connection = Loguin.DAL.Conexao.connection

            ' Row 1 is never filled, so its Nothing compares equal to an empty string and the loop
            ' emits only the client filter.
            Dim where(1, 1)
            Dim and_ As Integer = 0
            Dim WHERE_ = ""

            Dim mysqlx As String = ""

            where(0, 0) = "ARECEBER.CCliFor ="
            where(0, 1) = "@CClifor"

            Command.Parameters.Add("@CClifor", OleDbType.Integer).Value = CClifor

            Dim i As Integer = 0

            For i = 0 To 1
                If where(i, 1) <> "" Then
                    and_ = and_ + 1
                    WHERE_ &= where(i, 0) & where(i, 1) & " AND "
                End If
            Next i

            ' Cutting five characters removes the final ' AND ', leaving 'WHERE ARECEBER.CCliFor
            ' =@CClifor'.
            If WHERE_.ToString() <> "" Then WHERE_ = "WHERE " & Left(WHERE_, Len(WHERE_) - 5)

            ' DateDiff is positive for past dates, and DESC with TOP 1 keeps the largest: dues ten
            ' and three days ago give 10. Future-only dues give a negative number, and no rows
            ' give an empty table.
            mysqlx = "Select Distinct TOP 1  DateDiff('d',[ARECEBER.DVenc], Now()) AS DiasVencido " _
                                            & "From ARECEBER " & WHERE_ _
                                            & " ORDER BY DateDiff('d',[ARECEBER.DVenc], Now()) DESC"

            Command.CommandText = mysqlx
            Dim dr = Command.ExecuteReader()

            Dim Dt = New DataTable
            Dt.Load(dr)
            dr.Close()

            Return Dt
        Catch ex As Exception
            Throw New Exception(ex.Message)
        Finally

            If _oledap IsNot Nothing Then
                _oledap.Dispose()
                _oledap = Nothing
            End If

            If Command IsNot Nothing Then
                Command.Cancel()
                Command.Dispose()
                Command = Nothing
            End If

            Loguin.DAL.Conexao.Desconectar()

        End Try
    End Function

End Class
