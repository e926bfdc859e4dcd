' Sets the movement date, issue date and bank on CX_PAGAS rows whose Origem2 equals a given
' document and whose TDoc is BOL, BCO, CCD or OUT. AlterarCX_PAGAS builds the SET clause from the
' arguments that are present. It binds those values positionally, followed by the document, and
' runs the statement in a read-committed transaction on the shared connection, committing on
' success and rolling back and rethrowing on failure.
Option Explicit On

Imports System.Data.OleDb
Imports Key.Entidades
Imports Extencoes_Solar.Solar.Extencao

Public Class AlterarCX_PAGASDao
    Private _transacao As OleDbTransaction = Nothing
    Private Command As OleDbCommand = New OleDbCommand()

    ''' <summary>
    ''' Returns True when the transaction commits, including when no statement was sent; failures
    ''' are rethrown instead.
    ''' </summary>
    Public Function AlterarCX_PAGAS(id As Integer, DMov As Date?, Optional Doc As String = "", Optional CBco As Integer = 0) As Boolean
        Dim Retorno As Boolean = False
        Try
            Loguin.DAL.Conexao.Conectar()
            _transacao = Loguin.DAL.Conexao.connection.BeginTransaction(IsolationLevel.ReadCommitted)
            Command.Connection = Loguin.DAL.Conexao.connection
            With Command
                .Connection = Loguin.DAL.Conexao.connection
                .CommandType = CommandType.Text
                Dim strSql As String = ""
                Dim ListaSQL(3, 1)
                Dim i1 As Integer = 0
                Dim SqlTOT As Object = ""

                Dim Id1 As Object = ""


                ListaSQL(0, 0) = "DMov="
                ' A Nothing DMov fails IsDate, which leaves both date columns out.
                If IsDate(DMov) Then
                    ListaSQL(0, 1) = "?"
                    .Parameters.AddWithValue("?", DMov)
                Else
                    ListaSQL(0, 1) = ""
                End If

                ListaSQL(1, 0) = "DEmis="
                ' The same DMov value also fills DEmis, so both columns receive the same date
                ' whenever one is given.
                If IsDate(DMov) Then
                    ListaSQL(1, 1) = "?"
                    .Parameters.AddWithValue("?", DMov)
                Else
                    ListaSQL(1, 1) = ""
                End If

                ListaSQL(2, 0) = "CBco="

                ' CBco is written only when above zero; the default of 0 leaves the bank
                ' unchanged.
                If Val(CBco) > 0 Then
                    ListaSQL(2, 1) = "?"
                    .Parameters.AddWithValue("?", CBco)

                Else
                    ListaSQL(2, 1) = ""

                End If

                For i1 = 0 To 3
                    If ListaSQL(i1, 1) <> "" Then
                        SqlTOT = SqlTOT & ListaSQL(i1, 0) & ListaSQL(i1, 1) & ","
                    End If

                Next
                Dim MaxGravado As Integer = SqlTOT.ToString.Length - 1
                If ExtencaoSolar.Right(SqlTOT, 1) = "," Then SqlTOT = ExtencaoSolar.Left(SqlTOT, MaxGravado)
                ' Doc is bound after the SET values because the Origem2 marker is the last "?" in
                ' the text. For example, with a date and no bank, the clause is "DMov=?,DEmis=?",
                ' bound as DMov, DMov, Doc.
                strSql = "UPDATE CX_PAGAS SET " & SqlTOT & " Where (TDoc='BOL' or TDoc='BCO' or TDoc='CCD' or TDoc='OUT') and Origem2=?"
                ' A Nothing Doc is bound as an empty string.
                .Parameters.AddWithValue("?", If(Doc, ""))
                .CommandText = strSql
                .Transaction = _transacao
                ' With no date and no bank there is nothing to set, so no statement is sent.
                If SqlTOT <> "" Then .ExecuteNonQuery()
                .Parameters.Clear()

            End With
            ' Commits even when no statement ran, so the call still returns True.
            _transacao.Commit()
            Retorno = True
        Catch ex As Exception
            If _transacao IsNot Nothing Then _transacao.Rollback()
            Throw New Exception(ex.Message)
        Finally
            If _transacao IsNot Nothing Then
                _transacao.Dispose()
                _transacao = Nothing
            End If

            If Command IsNot Nothing Then
                Command.Cancel()
                Command.Dispose()
                Command = Nothing
            End If

            Loguin.DAL.Conexao.Desconectar()
        End Try
        Return Retorno
    End Function


End Class
