' Queries the Bco table through the shared Conexao connection, filters it by any combination of
' the optional arguments, and returns the rows in a new DataTable. Each supplied argument sets a
' clause and an OleDb parameter in the sFiltro table, and those clauses are joined with And into a
' WHERE. When a text box is passed, the returned NBco values also become its autocomplete source.
' Finally disposes the command field and closes the connection, whether the query succeeds or
' fails.
Imports Key.Entidades
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports Loguin.DAL

Public Class ObterRelacaobancosDao
    Private Dt As DataTable
    Private Command As OleDbCommand = New OleDbCommand()
    Private da As OleDbDataAdapter = Nothing
    Public Function ObterRelacaobancos(Optional CBco As Integer = 0, Optional NBco As String = "", Optional NCorrentista As String = "", Optional Agencia As String = "", _
Optional NConta As String = "", Optional Homologado As Boolean? = Nothing, Optional ByVal CCOnta As Integer = 0, Optional ByVal txt As Solar.Core.SolarTextBox_ = Nothing) As DataTable
        Try
            Dim CommandTxt As String = ""
            Dim dr As OleDbDataReader
            Dim Dt As DataTable
            ' Inside Try, the local Command and Dt shadow the fields. Finally lies outside that
            ' scope, so it acts on the field Command, which is the same object as this local.
            Dim Command As OleDbCommand = Me.Command
            Conexao.Conectar()
            Me.Command.Connection = Conexao.Connection
            Command.CommandType = CommandType.Text
            ' Rows 0 to 6 hold clause and parameter pairs. Row 7 is never filled, and unset
            ' entries compare equal to "", so they add nothing.
            Dim sFiltro(7, 1) As Object
            Dim iCont As Integer = 0
            Dim sWhere = ""
            sFiltro(0, 0) = "NBco Like "
            If NBco.Trim = "" Then
                sFiltro(0, 1) = ""
            Else
                sFiltro(0, 1) = "@NBco"
                ' Text filters are wrapped in %, so Like matches the value anywhere in the column;
                ' for example, "ita" becomes "%ita%". Parameters must be added in clause order,
                ' because OleDb binds them by position.
                Command.Parameters.Add("@NBco", OleDbType.Char).Value = "%" & NBco.Trim & "%"
            End If
            sFiltro(1, 0) = "NCorrentista Like "
            If NCorrentista.Trim = "" Then
                sFiltro(1, 1) = ""
            Else
                sFiltro(1, 1) = "@NCorrentista"
                Command.Parameters.Add("@NCorrentista", OleDbType.Char).Value = "%" & NCorrentista.Trim & "%"
            End If
            sFiltro(2, 0) = "CBco= "
            If Val(CBco) <= 0 Then
                sFiltro(2, 1) = ""
            Else
                sFiltro(2, 1) = "@CBco"
                ' The code is sent as a Char parameter and compared with CBco by =.
                Command.Parameters.Add("@CBco", OleDbType.Char).Value = CBco
            End If
            sFiltro(3, 0) = "Agencia Like "
            If Agencia.Trim = "" Then
                sFiltro(3, 1) = ""
            Else
                sFiltro(3, 1) = "@Agencia"
                Command.Parameters.Add("@Agencia", OleDbType.Char).Value = "%" & Agencia.Trim & "%"
            End If
            sFiltro(4, 0) = "NConta Like "
            If NConta.Trim = "" Then
                sFiltro(4, 1) = ""
            Else
                sFiltro(4, 1) = "@NConta"
                Command.Parameters.Add("@NConta", OleDbType.Char).Value = "%" & NConta.Trim & "%"
            End If
            ' Nothing means no Homol filter. The clause prefix is set only when a value is given,
            ' so both True and False filter.
            If Homologado.HasValue = False Then
                sFiltro(5, 1) = ""
            Else
                sFiltro(5, 0) = "Homol = "
                sFiltro(5, 1) = "@Homologado"
                Command.Parameters.Add("@Homologado", OleDbType.Boolean).Value = Homologado
            End If
            sFiltro(6, 0) = "CCor= "
            ' Zero or a negative CCOnta adds no CCor clause.
            If Val(CCOnta) <= 0 Then
                sFiltro(6, 1) = ""
            Else
                sFiltro(6, 1) = "@CCor"
                Command.Parameters.Add("@CCor", OleDbType.Integer).Value = CCOnta
            End If
            For k As Integer = 0 To 7
                If sFiltro(k, 1) <> "" Then
                    iCont += 1
                    sWhere &= sFiltro(k, 0) & sFiltro(k, 1) & " And "
                End If
            Next
            If sWhere.ToString <> "" Then
                ' Removes the last " And ". For example, NBco plus CCOnta gives "WHERE NBco Like
                ' @NBco And CCor= @CCor".
                sWhere = "WHERE " & Left(sWhere, Len(sWhere) - 5)
            End If
            ' The id column is selected twice, the second time under the alias idBCo.
            CommandTxt = "Select Bco.CBco, Bco.NBco, Bco.Agencia, Bco.Cid, Bco.UF, Bco.Fone, Bco.CCor, Bco.Correntista, Bco.Printer, Bco.Desab, Bco.id, Bco.CCorrentista, Bco.Carteira, Bco.seqBanco, Bco.PostoCop, Bco.seqLocal, Bco.TipoCobranca, Bco.TipoCarteira, Bco.Filler1, Bco.Filler2, Bco.digAg, Bco.digCC, Bco.Homol, id as idBCo FROM Bco  " & sWhere
            Command.CommandText = CommandTxt
            dr = Command.ExecuteReader()
            Dt = New DataTable
            Dt.Load(dr)
            dr.Close()
            ' Adds every returned NBco to the box's autocomplete list in row order, duplicates
            ' included.
            If txt IsNot Nothing Then
                Dim autoComplete As New System.Windows.Forms.AutoCompleteStringCollection
                For i As Integer = 0 To Dt.Rows.Count - 1
                    autoComplete.Add(Dt.Rows(i)("NBco").ToString)
                Next
                Dim Col As AutoCompleteStringCollection = New AutoCompleteStringCollection
                txt.AutoCompleteCustomSource = autoComplete
            End If
            Return Dt
        Catch ex As exception
            ' Rethrows only the message, so the original exception type and stack trace are lost
            ' to callers.
            Throw (New Exception(ex.Message))
        Finally
            If da IsNot Nothing Then
                da.Dispose()
                da = Nothing
            End If
            ' Leaves the Command field Nothing after cancelling and disposing it.
            If Command IsNot Nothing Then
                Command.Cancel()
                Command.Dispose()
                Command = Nothing
            End If
            Conexao.Desconectar()
        End Try
    End Function
End Class
