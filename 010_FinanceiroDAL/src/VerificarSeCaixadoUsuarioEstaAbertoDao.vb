' Tells whether a cash register was opened on a given day by looking for an ABERTURA row in
' CX_CAIXA for that date. The match is by register, by user or by both. A row counts only when its
' SaldoAbertura reads as a number. The opening amount and origin of the last such row stay in the
' public fields for the caller to read after the call.
Imports System.Data.OleDb
Imports Loguin.DAL

Public Class VerificarSeCaixadoUsuarioEstaAbertoDao
    Private Command As OleDbCommand = New OleDbCommand()

    ''' <summary>
    ''' This is not reset at the start of a call, so after a call that finds nothing it still holds
    ''' the value from an earlier call.
    ''' </summary>
    Public valorAberturaCaixaUsuario As Double = 0
    Public Origem1 As String = ""

    Public Function VerificarSeCaixadoUsuarioEstaAberto(ByVal CCx As Integer, Optional ByVal dtCaixa As String = "", Optional ByVal cUsuario As Integer = 0) As Boolean

        VerificarSeCaixadoUsuarioEstaAberto = False
        Try

            Command = New OleDbCommand()
            Conexao.Conectar()
            Command.Connection = Conexao.connection

            Dim Sql As String = ""
            Dim Str_Dt_ As String = ""
            Dim data As DateTime = Nothing

            ' An empty dtCaixa means today; otherwise it is parsed with the current culture and
            ' cut to a whole day. dtCaixa must not be Nothing, since Trim is called on it.
            If dtCaixa.Trim = "" Then
                data = CDate(FormatDateTime(Date.Now, DateFormat.ShortDate))
            Else
                data = CDate(FormatDateTime(CDate(dtCaixa), DateFormat.ShortDate))
            End If
            Str_Dt_ = "#" + data.ToString("MM/dd/yyyy") & "#"


            ' The branches cover every combination. With no user it filters by register alone,
            ' with no register by user alone, and with both by both. With neither, the register
            ' filter uses CCx 0.
            If Val(cUsuario) <= 0 Then
                Sql = "SELECT * FROM CX_CAIXA where Origem1 ='ABERTURA' and CCx = " & CCx & " and DMov = " & Str_Dt_
            ElseIf Val(CCx) <= 0 Then
                Sql = "SELECT * FROM CX_CAIXA where Origem1 ='ABERTURA' and CUsuario = " & cUsuario & " and DMov = " & Str_Dt_
            ElseIf Val(CCx) > 0 AndAlso Val(cUsuario) > 0 Then
                Sql = "SELECT * FROM CX_CAIXA where Origem1 ='ABERTURA' and CCx = " & CCx & " and CUsuario = " & cUsuario & " and DMov = " & Str_Dt_
            End If

            Command.CommandText = Sql

            Dim dr As OleDbDataReader

            dr = Command.ExecuteReader()
            Do While dr.Read

                Dim Xsaldo As Double? = Nothing

                Try
                    ' A Null SaldoAbertura throws on conversion, and the empty catch swallows it.
                    ' Xsaldo stays Nothing, so that row neither sets True nor updates Origem1.
                    Xsaldo = dr("SaldoAbertura")
                    Origem1 = dr("Origem1").ToString.Trim

                Catch ex As Exception

                End Try

                If Xsaldo IsNot Nothing Then

                    VerificarSeCaixadoUsuarioEstaAberto = True

                    valorAberturaCaixaUsuario = Xsaldo

                End If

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
