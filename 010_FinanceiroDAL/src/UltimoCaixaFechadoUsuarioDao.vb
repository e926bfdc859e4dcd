' Returns the closing balance (SaldoTotalEncerramento) of the latest closed row for a cashier, or
' 0 when no such row exists.
Imports System.Data.OleDb
Imports Loguin.DAL

Public Class UltimoCaixaFechadoUsuarioDao
    Private Command As OleDbCommand = New OleDbCommand()

    Public Function UltimoCaixaFechadoUsuario(ByVal CCx As Integer) As Double

        UltimoCaixaFechadoUsuario = 0
        Try

            Command = New OleDbCommand()
            Conexao.Conectar()
            Command.Connection = Conexao.connection
            Dim sql As String = ""
            ' Rows with Desab=True are the ones read here. Ordering by Id descending with TOP 1
            ' picks the one with the highest Id.
            sql = "SELECT TOP 1 CX_CAIXA.CCx, CX_CAIXA.Desab, CX_CAIXA.Id, CX_CAIXA.SaldoTotalEncerramento  as SomaDeSaldoTotalEncerramento FROM CX_CAIXA WHERE (((CX_CAIXA.CCx)=" & CCx & ") AND ((CX_CAIXA.Desab)=True))  ORDER BY CX_CAIXA.Id DESC"
            Command.CommandText = sql

            Dim dr As OleDbDataReader

            dr = Command.ExecuteReader()
            Do While dr.Read
                ' A Null closing balance cannot convert to Double, so it throws and reaches the
                ' caller as the rethrown Exception.
                UltimoCaixaFechadoUsuario = dr("SomaDeSaldoTotalEncerramento")
            Loop
            dr.Close()

            Command.Dispose()

        Catch exp As Exception
            Throw New Exception(exp.Message)

        Finally
            If Not Command Is Nothing Then
                Command.Cancel()
                Command.Dispose()
                Command = Nothing
            End If
            Conexao.Desconectar()
        End Try
    End Function

End Class
