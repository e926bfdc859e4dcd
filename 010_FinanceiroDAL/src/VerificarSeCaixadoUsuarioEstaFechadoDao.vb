' Answers one of two questions about CX_CAIXA rows for a day, comparing DMov through the caller's
' operador. With opcao 0 it checks a user's movement rows for a given DOC, or, without a user,
' whether a register has a FECHAMENTO row. With any other opcao it tells whether any CAIXA rows
' with Desab false exist for a user, a register or both. The date defaults to today, and the last
' Status read is kept in the public Origem1 field.
Imports System.Data.OleDb
Imports Loguin.DAL

Public Class VerificarSeCaixadoUsuarioEstaFechadoDao
    Private Command As OleDbCommand = New OleDbCommand()

    Public valorAberturaCaixaUsuario As Double = 0
    Public Origem1 As String = ""

    Public Function VerificarSeCaixadoUsuarioEstaFechado(ByVal CCx As Integer, Optional ByVal dtCaixa As String = "", Optional ByVal cUsuario As Integer = 0, Optional ByVal DOC As String = "", Optional ByVal operador As String = "=", Optional ByVal opcao As Byte = 0) As Boolean

        VerificarSeCaixadoUsuarioEstaFechado = False
        Try

            Command = New OleDbCommand()
            Conexao.Conectar()
            Command.Connection = Conexao.connection

            Dim Sql As String = ""
            Dim Str_Dt_ As String = ""
            Dim data As DateTime = Nothing

            If dtCaixa.Trim = "" Then
                data = CDate(FormatDateTime(Date.Now, DateFormat.ShortDate))
            Else
                data = CDate(FormatDateTime(CDate(dtCaixa), DateFormat.ShortDate))
            End If
            ' operador sits between DMov and the literal, so "<" with today's date asks for rows
            ' before today, while the default "=" asks for today only.
            Str_Dt_ = "#" + data.ToString("MM/dd/yyyy") & "#"

            If opcao = 0 Then

                If cUsuario > 0 Then
                    ' The ? is bound by position, because OLE DB ignores the parameter name. A
                    ' Nothing DOC is sent as an empty string.
                    Sql = "SELECT * FROM CX_CAIXA where (Origem1 <>'FECHAMENTO' and Origem1 <>'ABERTURA') and Desab=false and cUsuario = " & cUsuario & " and DMov " & operador & Str_Dt_ & " and DOC = ?"
                    Command.Parameters.AddWithValue("@DOC", If(DOC, ""))
                Else
                    Sql = "SELECT * FROM CX_CAIXA where Origem1 ='FECHAMENTO' and CCx = " & CCx & " and DMov  " & operador & Str_Dt_
                End If

            Else

                ' When cUsuario and CCx are both zero or less, no branch sets Sql, so executing
                ' the empty command text fails and reaches the caller as an Exception.
                If cUsuario > 0 AndAlso CCx <= 0 Then
                    Sql = "SELECT * FROM CX_CAIXA where TIPO ='CAIXA' and Desab=false and cUsuario = " & cUsuario & " and DMov  " & operador & Str_Dt_
                ElseIf cUsuario > 0 AndAlso CCx > 0 Then
                    Sql = "SELECT * FROM CX_CAIXA where TIPO ='CAIXA' and Desab=false and cUsuario = " & cUsuario & " and CCx =" & CCx & " and DMov  " & operador & Str_Dt_
                ElseIf CCx > 0 AndAlso cUsuario <= 0 Then
                    Sql = "SELECT * FROM CX_CAIXA where TIPO ='CAIXA' and Desab=false and CCx = " & CCx & " and DMov  " & operador & Str_Dt_
                End If

            End If

            Command.CommandText = Sql

            Dim dr As OleDbDataReader

            dr = Command.ExecuteReader()
            If opcao = 0 Then
                Do While dr.Read

                    Try
                        If cUsuario > 0 Then
                            If Not String.IsNullOrEmpty(dr("Status").ToString.Trim) AndAlso CBool(dr("Desab")) Then

                                VerificarSeCaixadoUsuarioEstaFechado = True

                            End If
                        End If

                        ' If reading Status or Desab fails, the empty catch swallows it, so that
                        ' row leaves both the result and Origem1 unchanged.
                        Origem1 = dr("Status").ToString.Trim
                    Catch ex As Exception

                    End Try

                    ' Without a user, reading any FECHAMENTO row is enough to return True.
                    If cUsuario = 0 Then

                        VerificarSeCaixadoUsuarioEstaFechado = True

                    End If

                Loop
            Else
                ' Rows are counted only to test whether there is at least one.
                Dim cont As Integer = 0
                Do While dr.Read
                    cont += 1
                Loop

                If cont > 0 Then
                    VerificarSeCaixadoUsuarioEstaFechado = True
                Else
                    VerificarSeCaixadoUsuarioEstaFechado = False
                End If


            End If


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
