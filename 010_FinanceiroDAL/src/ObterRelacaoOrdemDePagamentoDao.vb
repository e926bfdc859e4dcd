' Returns the rows of OrdemDePagamento with their ClienteBancoOP description, highest ID first. It
' first probes OrdemDePagamento with a one-row select. If that probe throws for any reason, both
' tables are created, each in its own committed transaction. The filter is then built as in the
' other queries here: each supplied argument adds a clause and a positional parameter, and the
' date range is inlined.
Imports System.Data.OleDb
Imports Extencoes_Solar.Solar.Extencao
Imports Loguin.DAL.Conexao

Public Class ObterRelacaoOrdemDePagamentoDao
    ''' <summary>
    ''' Only the table-creation path assigns this field; Catch and Finally test it for Nothing
    ''' before rolling back and disposing.
    ''' </summary>
    Dim _transacao As OleDbTransaction = Nothing
    Dim Dt As DataTable
    Dim Command As New OleDbCommand
    Dim da As New OleDbDataAdapter

    Public Function ObterRelacaoOrdemDePagamento(Optional dInicio As Date? = Nothing,
    Optional dTFim As Date? = Nothing, Optional clientebanco As String = "", Optional ID As Integer = 0, Optional valor As Double = 0.0,
    Optional autorizou As String = "") As DataTable
        Dim Criarobjeto As Boolean = False

        Try
            Conectar()

            Dim sql As String

            With Command

                Try

                    .Connection = connection
                    .CommandType = CommandType.Text
                    ' Any failure of this read, not only a missing table, sends control into the
                    ' Catch that creates both tables.
                    sql = "Select TOP 1 ID from OrdemDePagamento"
                    .CommandText = sql

                    da = New OleDbDataAdapter(Command)
                    Dt = New DataTable
                    da.Fill(Dt)

                    If Dt Is Nothing Then
                        Throw New Exception
                    End If

                Catch
                    _transacao = connection.BeginTransaction(IsolationLevel.ReadCommitted)
                    ' The later select relies on these columns: clientebancoID links the two
                    ' tables. ClienteBancoOP has no column named ID, so the unqualified ID filter
                    ' below can only refer to OrdemDePagamento.
                    sql = "CREATE TABLE OrdemDePagamento (ID AUTOINCREMENT, DEmis Datetime, 
                    clientebancoID integer ,Descricao Text(255),Valor DOUBLE,AutorizadoPor Text(255))"
                    .CommandText = sql
                    .Transaction = _transacao
                    .ExecuteNonQuery()
                    .Parameters.Clear()
                    _transacao.Commit()

                    ' A new transaction is opened because the first one was already committed. If
                    ' this CREATE fails, OrdemDePagamento stays created and the error reaches the
                    ' outer Catch.
                    _transacao = connection.BeginTransaction(IsolationLevel.ReadCommitted)
                    sql = "CREATE TABLE ClienteBancoOP (clientebancoID AUTOINCREMENT , 
                    clientebancoDescricao Text(255)  )"
                    .CommandText = sql
                    .Transaction = _transacao
                    .ExecuteNonQuery()
                    .Parameters.Clear()
                    _transacao.Commit()

                End Try
            End With

            With Command
                Conectar()
                Command.Connection = connection
                .CommandType = CommandType.Text

                Dim mCamposQuery(5, 1)
                Dim II As Integer = 0
                Dim Test As Object = ""

                mCamposQuery(0, 0) = "ID="
                ' Parameters for rows 0 to 3 are added in index order, matching the order in which
                ' the loop writes placeholders, since OleDb binds by position. For example, ID 12
                ' and autorizou "abc" give "WHERE ID=@ID AND AutorizadoPor Like @autorizou", bound
                ' to 12 and "%abc%".
                If ID > 0 Then
                    mCamposQuery(0, 1) = "@ID" : .Parameters.Add("@ID", OleDbType.Integer).Value = ID
                Else
                    mCamposQuery(0, 1) = ""
                End If
                mCamposQuery(1, 0) = "ClienteBancoOP.clientebancoDescricao Like"
                If clientebanco.Trim <> "" Then
                    mCamposQuery(1, 1) = "@clientebanco" : .Parameters.Add("@clientebanco", OleDbType.Char).Value = "%" & clientebanco.Trim & "%"
                Else
                    mCamposQuery(1, 1) = ""
                End If
                mCamposQuery(2, 0) = "AutorizadoPor Like "
                If autorizou.Trim <> "" Then
                    mCamposQuery(2, 1) = "@autorizou" : .Parameters.Add("@autorizou", OleDbType.Char).Value = "%" & autorizou.Trim & "%"
                Else
                    mCamposQuery(2, 1) = ""
                End If
                mCamposQuery(3, 0) = "valor ="
                If valor > 0 Then
                    mCamposQuery(3, 1) = "@valor" : .Parameters.Add("@valor", OleDbType.Double).Value = valor
                Else
                    mCamposQuery(3, 1) = ""
                End If
                Dim StrdtInicio As String
                Dim dataoui As Date

                Dim StrdtFim As String
                Dim dataoui2 As Date

                ' Without both dates, row 4 stays Nothing and the loop skips it. With both, each
                ' date is cut to midnight through its short-date text and written month first as a
                ' #MM/dd/yyyy# literal, so no parameter is added.
                If dInicio.HasValue AndAlso dTFim.HasValue Then

                    StrdtInicio = ""
                    dataoui = FormatDateTime(dInicio.Value, DateFormat.ShortDate)

                    StrdtFim = ""
                    dataoui2 = FormatDateTime(dTFim.Value, DateFormat.ShortDate)

                    mCamposQuery(4, 0) = "DEmis Between "
                    If IsDate(dInicio) AndAlso IsDate(dTFim) Then
                        StrdtInicio = "#" & dataoui.ToString("MM/dd/yyyy") & "#"
                        StrdtFim = "#" & dataoui2.ToString("MM/dd/yyyy") & "#"
                        mCamposQuery(4, 1) = StrdtInicio & " and " & StrdtFim
                    Else
                        mCamposQuery(4, 1) = ""
                    End If
                End If


                ' Row 5 is never filled, so the loop always skips it. The trailing " AND " is five
                ' characters, which Left removes below.
                For Filtros = 0 To 5 Step 1
                    If mCamposQuery(Filtros, 1) <> "" Then
                        II = II + 1
                        Test = Test & mCamposQuery(Filtros, 0) & mCamposQuery(Filtros, 1) & " AND "
                    End If
                Next Filtros


                If Test.ToString <> "" Then Test = "WHERE " & Left(Test, Len(Test) - 5)

                sql = "Select  OrdemDePagamento.*, ClienteBancoOP.clientebancoDescricao  From OrdemDePagamento LEFT JOIN ClienteBancoOP ON OrdemDePagamento.clientebancoID = ClienteBancoOP.clientebancoID " & Test & " order By OrdemDePagamento.ID Desc"

                .CommandText = sql

            End With
            da = New OleDbDataAdapter(Command)
            Dt = New DataTable
            ' Fill copies every row into Dt, so the returned table stays usable after Desconectar
            ' runs in Finally.
            da.Fill(Dt)

            Return Dt

        Catch ex As Exception
            If _transacao IsNot Nothing Then _transacao.Rollback()
            Throw New Exception(ex.Message)
        Finally
            If _transacao IsNot Nothing Then _transacao.Dispose() : _transacao = Nothing
            If Command IsNot Nothing Then
                Command.Cancel()
                Command.Dispose()
                Command = Nothing
            End If

            Desconectar()
        End Try
    End Function

End Class
