' Updates rows in three tables, CX_CAIXA, OrdemDePagamento and CUSTOS_DE_PRODUCAO, with an UPDATE
' whose SET list holds only the columns that were given a usable value. Each class follows the
' same path. It opens the shared connection from Loguin.DAL.Conexao and begins a ReadCommitted
' transaction. It then fills the two-column array claus with column names and either a ? marker or
' an empty marker, adding OleDb parameters in the same order. Finally it joins the marked entries,
' appends a WHERE clause, executes and commits, and always releases the transaction, command and
' connection. OleDb binds ? markers by position, so parameters must be added in exactly the order
' their markers appear in the final text, WHERE markers included.
Imports Key.Entidades
Imports System.Data.OleDb
Imports Extencoes_Solar.Solar.Extencao
Imports Solar.Core
''' <summary>
''' Writes the entity held in _CX_CAIXA to CX_CAIXA; the caller assigns _CX_CAIXA before calling
''' AlterarCX_CAIXA.
''' </summary>
Public Class AlterarCX_VENDADao
    ''' <summary>
    ''' Holds the transaction for the running call only; it is begun in AlterarCX_CAIXA and disposed
    ''' and reset to Nothing in its Finally block.
    ''' </summary>
    Private _transacao As OleDbTransaction = Nothing
    ''' <summary>
    ''' Supplies both the values to write and, through Id, CCliFor, Origem1 and DMOv, the choice of
    ''' WHERE clause.
    ''' </summary>
    Public _CX_CAIXA As CX_CAIXA

    ''' <summary>
    ''' Created with the instance, then cancelled, disposed and set to Nothing in the Finally block
    ''' of AlterarCX_CAIXA.
    ''' </summary>
    Private Command As OleDbCommand = New OleDbCommand
    ''' <summary>
    ''' Returns True only after the commit; any failure is rolled back and rethrown, so False is
    ''' never returned. TIPO is consulted only when _CX_CAIXA.Id is not positive, where a non-blank
    ''' value adds a TIPO filter.
    ''' </summary>
    Public Function AlterarCX_CAIXA(Optional ByVal TIPO As String = "") As Boolean
        Dim arguments As Boolean = False
        Try
            Loguin.DAL.Conexao.Conectar()                      'abre conexão
            ' The transaction is begun right after the connection opens, and it is attached to the
            ' command just before execution.
            _transacao = Loguin.DAL.Conexao.connection.BeginTransaction(IsolationLevel.ReadCommitted)
            Command.Connection = Loguin.DAL.Conexao.connection 'cria o comando
            With Command
                .Connection = Loguin.DAL.Conexao.connection
                .CommandType = CommandType.Text
                Dim cod As String = ""
                ' claus(i,0) holds a column name with its equals sign, and claus(i,1) holds ? when
                ' that column goes into SET or an empty string when it is skipped. Rows 0 to 23
                ' are filled. Row 24 stays Nothing, which VB string comparison treats as empty, so
                ' the join loop skips it.
                Dim claus(24, 1)                 'Cria um Array com {numero exato de campos na tabela, 2}
                Dim cont As Integer = 0
                Dim SQL As Object = ""
                Dim CamposP As Object = ""


                claus(0, 0) = "Origem1="                                 'o 1 Campo do Banco de dados
                ' Blank strings are skipped rather than written, so this method cannot clear a
                ' text column. Non-blank strings are trimmed and cut to the column length, here
                ' 100 characters.
                If _CX_CAIXA.Origem1.Trim <> "" Then              'caso seja String deve ser verificado
                    claus(0, 1) = "?"
                    ' Each AddWithValue must run in claus row order, because a parameter added out
                    ' of sequence would be bound to another column's marker.
                    .Parameters.AddWithValue("?", Left(_CX_CAIXA.Origem1.Trim, 100))
                Else
                    claus(0, 1) = ""
                End If


                claus(1, 0) = "CCliFor="
                ' Numeric keys and amounts are written only when greater than zero, so a zero or
                ' negative value leaves the stored column unchanged.
                If _CX_CAIXA.CCliFor > 0 Then
                    claus(1, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CAIXA.CCliFor)
                Else
                    claus(1, 1) = ""
                End If
                claus(2, 0) = "Doc=" '2campo
                If _CX_CAIXA.Doc.Trim <> "" Then
                    claus(2, 1) = "?"
                    .Parameters.AddWithValue("?", Left(_CX_CAIXA.Doc.Trim, 100))
                Else
                    claus(2, 1) = ""
                End If
                claus(3, 0) = "DEmis="
                ' A date column is written only when IsDate accepts the value; otherwise the
                ' stored date is kept.
                If IsDate(_CX_CAIXA.DEmis) Then
                    claus(3, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CAIXA.DEmis)
                Else
                    claus(3, 1) = ""
                End If
                claus(4, 0) = "Natu="  '4 campo
                If _CX_CAIXA.Natu.Trim <> "" Then
                    claus(4, 1) = "?"
                    ' Natu keeps only its first character after trimming, e.g. " abc" is stored as
                    ' "a".
                    .Parameters.AddWithValue("?", Left(_CX_CAIXA.Natu.Trim, 1))
                Else
                    claus(4, 1) = ""
                End If
                claus(5, 0) = "Debito="  '5 campo
                ' Debito is included whenever it is not Nothing, so unlike Valor a zero here is
                ' still written.
                If _CX_CAIXA.Debito IsNot Nothing Then
                    claus(5, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CAIXA.Debito)
                Else
                    claus(5, 1) = ""
                End If
                claus(6, 0) = "Valor="
                If _CX_CAIXA.Valor > 0.0 Then
                    claus(6, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CAIXA.Valor)
                Else
                    claus(6, 1) = ""
                End If
                claus(7, 0) = "Credito="  '7 campo
                If _CX_CAIXA.Credito IsNot Nothing Then
                    claus(7, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CAIXA.Credito)
                Else
                    claus(7, 1) = ""
                End If
                claus(8, 0) = "OBS=" '8 campo
                If _CX_CAIXA.OBS.Trim <> "" Then
                    claus(8, 1) = "?"
                    ' OBS is trimmed but not truncated, unlike the length-capped text columns.
                    .Parameters.AddWithValue("?", _CX_CAIXA.OBS.Trim)
                Else
                    claus(8, 1) = ""
                End If
                claus(9, 0) = "Desab=" '9 campo
                ' Desab is added with no check, so the SET list always has at least one entry.
                claus(9, 1) = "?"
                .Parameters.AddWithValue("?", _CX_CAIXA.Desab)
                claus(10, 0) = "SaldoDisponivelEncerramento=" '10 campo
                If _CX_CAIXA.SaldoDisponivelEncerramento IsNot Nothing Then
                    claus(10, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CAIXA.SaldoDisponivelEncerramento)
                Else
                    claus(10, 1) = ""
                End If
                claus(11, 0) = "SaldoTotalEncerramento="
                If _CX_CAIXA.SaldoTotalEncerramento IsNot Nothing Then
                    claus(11, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CAIXA.SaldoTotalEncerramento)
                Else
                    claus(11, 1) = ""
                End If
                claus(12, 0) = "SaldoAbertura="
                If _CX_CAIXA.SaldoAbertura IsNot Nothing Then
                    claus(12, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CAIXA.SaldoAbertura)
                Else
                    claus(12, 1) = ""
                End If
                claus(13, 0) = "Status="
                If _CX_CAIXA.Status.Trim <> "" Then
                    claus(13, 1) = "?"
                    .Parameters.AddWithValue("?", Left(_CX_CAIXA.Status.Trim, 50))
                Else
                    claus(13, 1) = ""
                End If
                claus(14, 0) = "CUsuario="
                If _CX_CAIXA.CUsuario > 0 Then
                    claus(14, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CAIXA.CUsuario)
                Else
                    claus(14, 1) = ""
                End If
                claus(15, 0) = "Forma="
                If _CX_CAIXA.Forma.Trim <> "" Then
                    claus(15, 1) = "?"
                    .Parameters.AddWithValue("?", Left(_CX_CAIXA.Forma.Trim, 20))
                Else
                    claus(15, 1) = ""
                End If
                claus(16, 0) = "Tipo="
                If _CX_CAIXA.Tipo.Trim <> "" Then
                    claus(16, 1) = "?"
                    .Parameters.AddWithValue("?", Left(_CX_CAIXA.Tipo.Trim, 20))
                Else
                    claus(16, 1) = ""
                End If
                claus(17, 0) = "CDestino="
                If _CX_CAIXA.CDestino > 0 Then
                    claus(17, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CAIXA.CDestino)
                Else
                    claus(17, 1) = ""
                End If
                claus(18, 0) = "CCx="
                If _CX_CAIXA.CCx > 0 Then
                    claus(18, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CAIXA.CCx)
                Else
                    claus(18, 1) = ""
                End If
                claus(19, 0) = "HMOv="
                If _CX_CAIXA.HMOv.Trim <> "" Then
                    claus(19, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CAIXA.HMOv.Trim)
                Else
                    claus(19, 1) = ""
                End If
                claus(20, 0) = "DMOv="
                If IsDate(_CX_CAIXA.DMOv) Then
                    claus(20, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CAIXA.DMOv)
                Else
                    claus(20, 1) = ""
                End If
                claus(21, 0) = "DComp="
                If IsDate(_CX_CAIXA.DComp) Then
                    claus(21, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CAIXA.DComp)
                Else
                    claus(21, 1) = ""
                End If
                claus(22, 0) = "DVenc="
                If IsDate(_CX_CAIXA.DVenc) Then
                    claus(22, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CAIXA.DVenc)
                Else
                    claus(22, 1) = ""
                End If
                claus(23, 0) = "CCOnta="
                ' Val reads the leading number of CCOnta, e.g. "12A" gives 12 and passes, while
                ' "A12" gives 0 and is skipped. The original value is what gets bound.
                If Val(_CX_CAIXA.CCOnta) > 0 Then
                    claus(23, 1) = "?"
                    .Parameters.AddWithValue("?", _CX_CAIXA.CCOnta)
                Else
                    claus(23, 1) = ""
                End If

                ' Joins the marked rows in index order. For example, with only Origem1, Valor and
                ' Desab marked, this gives "Origem1=?,Valor=?,Desab=?,".
                For i = 0 To 24
                    If (claus(i, 1)) <> "" Then
                        CamposP &= claus(i, 0) & claus(i, 1) & ","
                    End If
                Next
                ' Removes the final comma, turning the example above into
                ' "Origem1=?,Valor=?,Desab=?".
                Dim allLimit = CamposP.ToString.Length - 1
                If Right(CamposP, 1) = "," Then
                    CamposP = Left(CamposP, allLimit)
                End If
                ' Chooses the WHERE clause. A positive Id other than 999999 updates that row by
                ' ID. The value 999999 matches on Origem1 plus either CCliFor or DMov. A
                ' non-positive Id matches all rows with the DMOv date, narrowed by TIPO when one
                ' is given.
                If _CX_CAIXA.Id > 0 Then
                    If _CX_CAIXA.Id = 999999 Then  'Caso 9999 CLIENTE
                        If _CX_CAIXA.CCliFor > 0 Then
                            ' CCliFor is written into the text directly, while Origem1 gets one
                            ' more ? whose parameter is added after all SET parameters, matching
                            ' its place at the end of the statement.
                            cod = "UPDATE CX_CAIXA SET " & CamposP & " Where Origem1=? and CClifor=" & _CX_CAIXA.CCliFor
                            ' This Origem1 value is bound untrimmed, unlike the trimmed and
                            ' truncated one in the SET list.
                            .Parameters.AddWithValue("?", _CX_CAIXA.Origem1)
                        Else
                            Dim datastr As String = ""
                            Dim vardat As Date
                            ' FormatDateTime with vbShortDate yields a date-only string that
                            ' converts back to a Date, so any time of day is dropped.
                            vardat = FormatDateTime(_CX_CAIXA.DMOv, vbShortDate)
                            ' Builds a #-delimited literal in month/day/year order, so day 5 of
                            ' month 3 becomes #03/05/ followed by the four-digit year and a
                            ' closing #.
                            datastr = "#" & vardat.ToString("MM/dd/yyyy") & "#"
                            cod = "UPDATE CX_CAIXA SET " & CamposP & " Where Origem1=? and DMov=" & datastr
                            .Parameters.AddWithValue("?", _CX_CAIXA.Origem1)
                        End If
                    Else
                        cod = "UPDATE CX_CAIXA SET " & CamposP & " Where ID=" & _CX_CAIXA.Id
                    End If
                Else
                    If TIPO.Trim = "" Then
                        ' When DMOv is Nothing no statement is built and cod stays empty.
                        ' ExecuteNonQuery then throws on the empty CommandText, and control goes
                        ' through the rollback path.
                        If _CX_CAIXA.DMOv IsNot Nothing Then
                            Dim datastr As String = ""
                            Dim vardat As Date
                            vardat = FormatDateTime(_CX_CAIXA.DMOv, vbShortDate)
                            datastr = "#" & vardat.ToString("MM/dd/yyyy") & "#"
                            ' With no positive Id and no TIPO, every CX_CAIXA row carrying this
                            ' DMov date receives the same SET values.
                            cod = "UPDATE CX_CAIXA SET " & CamposP & " Where DMov=" & datastr
                        End If
                    Else
                        If _CX_CAIXA.DMOv IsNot Nothing Then
                            Dim datastr As String = ""
                            Dim vardat As Date
                            vardat = FormatDateTime(_CX_CAIXA.DMOv, vbShortDate)
                            datastr = "#" & vardat.ToString("MM/dd/yyyy") & "#"
                            cod = "UPDATE CX_CAIXA SET " & CamposP & " Where TIPO=? and DMov=" & datastr
                            ' TIPO's marker is the last ? in the text, so its parameter is added
                            ' after the SET parameters.
                            .Parameters.AddWithValue("?", TIPO.Trim)
                        End If
                    End If

                End If
                .CommandText = cod
                .Transaction = _transacao
                .ExecuteNonQuery()
                .Parameters.Clear()
            End With
            ' Commits once ExecuteNonQuery succeeds. The affected row count is not checked, so an
            ' update that matches no rows still returns True.
            _transacao.Commit()
            arguments = True
            Return arguments
        Catch ex As Exception
            ' The guard is needed because an exception from Conectar or BeginTransaction leaves
            ' _transacao as Nothing.
            If _transacao IsNot Nothing Then _transacao.Rollback()
            ' Callers receive a plain Exception carrying only the original message; the original
            ' exception type and stack trace are not kept.
            Throw New Exception(ex.Message)
        Finally
            ' Runs on success and failure alike: the transaction is released, the command is
            ' cancelled and disposed, and Desconectar closes the shared connection.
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
    End Function


End Class
''' <summary>
''' Updates one OrdemDePagamento row by ID from plain arguments, using the same claus pattern as
''' AlterarCX_VENDADao.
''' </summary>
Public Class AlterarOrdemDePagamentoDao
    Private _transacao As OleDbTransaction = Nothing

    Private Command As OleDbCommand = New OleDbCommand
    ''' <summary>
    ''' Returns True after the commit or throws. ID is written into the WHERE text directly and
    ''' selects the single row to change.
    ''' </summary>
    Public Function AlterarOrdemDePagamento(ByVal DEmis As Date, ByVal clientebancoID As Integer, ByVal Descricao As String, ByVal Valor As Double, ByVal AutorizadoPor As String, ByVal ID As Integer) As Boolean

        Dim arguments As Boolean = False
        Try
            Loguin.DAL.Conexao.Conectar()                      'abre conexão
            _transacao = Loguin.DAL.Conexao.connection.BeginTransaction(IsolationLevel.ReadCommitted)
            Command.Connection = Loguin.DAL.Conexao.connection 'cria o comando
            With Command
                .Connection = Loguin.DAL.Conexao.connection
                .CommandType = CommandType.Text
                Dim cod As String = ""
                ' Rows 0 to 4 are filled; row 5 stays Nothing, which the join loop skips.
                Dim claus(5, 1)                 'Cria um Array com {numero exato de campos na tabela, 2}
                Dim cont As Integer = 0
                Dim SQL As Object = ""
                Dim CamposP As Object = ""


                claus(0, 0) = "clientebancoID="                                 'o 1 Campo do Banco de dados
                ' Val converts the integer to its numeric value, so only a positive clientebancoID
                ' is written.
                If Val(clientebancoID) > 0 Then
                    claus(0, 1) = "?" 'deixar assim caso o valor nao seja String
                    .Parameters.AddWithValue("?", clientebancoID)
                Else
                    claus(0, 1) = ""
                End If
                claus(1, 0) = "Descricao="
                If Descricao.Trim <> "" Then
                    claus(1, 1) = "?"
                    ' Descricao is cut to 255 characters but not trimmed, so leading or trailing
                    ' spaces are stored with it.
                    .Parameters.AddWithValue("?", Left(Descricao, 255))
                Else
                    claus(1, 1) = ""
                End If
                claus(2, 0) = "AutorizadoPor="
                If AutorizadoPor.Trim <> "" Then
                    claus(2, 1) = "?"
                    ' AutorizadoPor is bound exactly as passed, neither trimmed nor truncated.
                    .Parameters.AddWithValue("?", AutorizadoPor)
                Else
                    claus(2, 1) = ""
                End If

                claus(3, 0) = "Valor="
                If Valor > 0 Then
                    claus(3, 1) = "?"
                    .Parameters.AddWithValue("?", Valor)
                Else
                    claus(3, 1) = ""
                End If
                claus(4, 0) = "dEMIS="
                ' DEmis is a Date, which IsDate always accepts, so dEMIS is always in SET and the
                ' SET list is never empty here.
                If IsDate(DEmis) Then
                    claus(4, 1) = "?"
                    .Parameters.AddWithValue("?", DEmis)
                Else
                    claus(4, 1) = ""
                End If
                ' Rows are joined in the same order their parameters were added. For example, with
                ' every value set except a zero Valor, this gives
                ' "clientebancoID=?,Descricao=?,AutorizadoPor=?,dEMIS=?".
                For i = 0 To 5
                    If (claus(i, 1)) <> "" Then
                        CamposP &= claus(i, 0) & claus(i, 1) & ","
                    End If
                Next
                Dim allLimit = CamposP.ToString.Length - 1
                If Right(CamposP, 1) = "," Then
                    CamposP = Left(CamposP, allLimit)
                End If
                ' No WHERE parameter is added, so the bound parameters are exactly the SET ones.
                cod = "UPDATE OrdemDePagamento SET " & CamposP & " Where ID=" & ID
                .CommandText = cod
                .Transaction = _transacao
                .ExecuteNonQuery()
                .Parameters.Clear()
            End With
            ' Commits after the single UPDATE; the number of rows affected is not examined.
            _transacao.Commit()
            arguments = True
            Return arguments
        Catch ex As Exception
            If _transacao IsNot Nothing Then _transacao.Rollback()
            ' Only the message of the original exception reaches the caller.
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
    End Function

End Class


''' <summary>
''' Updates one CUSTOS_DE_PRODUCAO row by ID. Each column is an optional argument, and only
''' arguments given a non-blank or positive value are written.
''' </summary>
Public Class Alterar_Custo_de_ProducaoDao
    Private _transacao As OleDbTransaction = Nothing
    Public _Bco As Bco
    Private Command As OleDbCommand = New OleDbCommand
    ''' <summary>
    ''' Returns True after the commit or throws. If every optional argument keeps its default,
    ''' nothing is marked and the text becomes "UPDATE CUSTOS_DE_PRODUCAO SET  Where ID=" plus the
    ''' ID. The database rejects that text, which sends control to the rollback.
    ''' </summary>
    Public Function Alterar_Custo_de_Producao(ByVal ID As Integer, Optional ByVal CContaBase As String = "", Optional ByVal NCOntaBase As String = "", Optional ByVal CConta As String = "", Optional ByVal NCOnta As String = "", Optional ByVal Data As Date? = Nothing, Optional ByVal DESCRICAO As String = "", Optional ByVal Preco As Double = 0, Optional ByVal Total As Double = 0, Optional ByVal UNID_SC As Double = 0, Optional ByVal HA As Double = 0, Optional ByVal LITROS As Double = 0, Optional ByVal QTD_HA As Double = 0, Optional ByVal AREA_TOTAL As Double = 0, Optional ByVal VALOR_HA As Double = 0, Optional ByVal VALOR_SACA As Double = 0, Optional ByVal VALOR_CONTRATADO As Double = 0) As Boolean

        Dim arguments As Boolean = False
        Try
            Loguin.DAL.Conexao.Conectar()                      'abre conexão
            _transacao = Loguin.DAL.Conexao.connection.BeginTransaction(IsolationLevel.ReadCommitted)
            Command.Connection = Loguin.DAL.Conexao.connection 'cria o comando
            With Command
                .Connection = Loguin.DAL.Conexao.connection
                .CommandType = CommandType.Text

                Dim cod As String = ""
                Dim claus(17, 1)                 'Cria um Array com {numero exato de campos na tabela, 2}
                Dim cont As Integer = 0
                Dim SQL As Object = ""
                Dim CamposP As Object = ""


                ' The ID row is always marked empty, so ID is never part of SET and is used only
                ' in the WHERE clause.
                claus(0, 0) = "ID="                                 'o 1 Campo do Banco de dados
                claus(0, 1) = ""
                claus(1, 0) = "CContaBase="
                If CContaBase.Trim <> "" Then
                    claus(1, 1) = "?"
                    ' Text arguments are trimmed before binding but not length-capped.
                    .Parameters.AddWithValue("?", CContaBase.ToString.Trim)
                Else
                    claus(1, 1) = ""
                End If
                claus(2, 0) = "NCOntaBase="
                If NCOntaBase.Trim <> "" Then
                    claus(2, 1) = "?"
                    .Parameters.AddWithValue("?", NCOntaBase.ToString.Trim)
                Else
                    claus(2, 1) = ""
                End If

                claus(3, 0) = "CConta="
                If CConta.Trim <> "" Then
                    claus(3, 1) = "?"
                    .Parameters.AddWithValue("?", CConta.ToString.Trim)
                Else
                    claus(3, 1) = ""
                End If
                claus(4, 0) = "NCOnta="
                If NCOnta.Trim <> "" Then
                    claus(4, 1) = "?"
                    .Parameters.AddWithValue("?", NCOnta.ToString.Trim)
                Else
                    claus(4, 1) = ""
                End If

                claus(5, 0) = "Data="
                ' Data is a nullable Date: Nothing fails IsDate and skips the column, while any
                ' actual date is written.
                If IsDate(Data) Then
                    claus(5, 1) = "?"
                    .Parameters.AddWithValue("?", Data)
                Else
                    claus(5, 1) = ""
                End If

                claus(6, 0) = "DESCRICAO="
                If DESCRICAO.Trim <> "" Then
                    claus(6, 1) = "?"
                    .Parameters.AddWithValue("?", DESCRICAO.ToString.Trim)
                Else
                    claus(6, 1) = ""
                End If



                claus(7, 0) = "Preco="
                ' Val on a Double yields the same number, so zero and negative amounts are
                ' skipped, and a true zero cannot be stored through this method.
                If Val(Preco) > 0 Then
                    claus(7, 1) = "?"
                    .Parameters.AddWithValue("?", Preco)
                Else
                    claus(7, 1) = ""
                End If

                claus(8, 0) = "Total="
                If Val(Total) > 0 Then
                    claus(8, 1) = "?"
                    .Parameters.AddWithValue("?", Total)
                Else
                    claus(8, 1) = ""
                End If


                claus(9, 0) = "UNID_SC="
                If Val(UNID_SC) > 0 Then
                    claus(9, 1) = "?"
                    .Parameters.AddWithValue("?", UNID_SC)
                Else
                    claus(9, 1) = ""
                End If

                claus(10, 0) = "HA="
                If Val(HA) > 0 Then
                    claus(10, 1) = "?"
                    .Parameters.AddWithValue("?", HA)
                Else
                    claus(10, 1) = ""
                End If

                claus(11, 0) = "LITROS="
                If Val(LITROS) > 0 Then
                    claus(11, 1) = "?"
                    .Parameters.AddWithValue("?", LITROS)
                Else
                    claus(11, 1) = ""
                End If

                claus(12, 0) = "QTD_HA="
                If Val(QTD_HA) > 0 Then
                    claus(12, 1) = "?"
                    .Parameters.AddWithValue("?", QTD_HA)
                Else
                    claus(12, 1) = ""
                End If

                claus(13, 0) = "AREA_TOTAL="
                If Val(AREA_TOTAL) > 0 Then
                    claus(13, 1) = "?"
                    .Parameters.AddWithValue("?", AREA_TOTAL)
                Else
                    claus(13, 1) = ""
                End If


                claus(14, 0) = "VALOR_HA="
                If Val(VALOR_HA) > 0 Then
                    claus(14, 1) = "?"
                    .Parameters.AddWithValue("?", VALOR_HA)
                Else
                    claus(14, 1) = ""
                End If



                claus(15, 0) = "VALOR_SACA="
                If Val(VALOR_SACA) > 0 Then
                    claus(15, 1) = "?"
                    .Parameters.AddWithValue("?", VALOR_SACA)
                Else
                    claus(15, 1) = ""
                End If

                claus(16, 0) = "VALOR_CONTRATADO="
                If Val(VALOR_CONTRATADO) > 0 Then
                    claus(16, 1) = "?"
                    .Parameters.AddWithValue("?", VALOR_CONTRATADO)
                Else
                    claus(16, 1) = ""
                End If


                ' Rows 0 to 16 are filled, and row 17 stays Nothing; it and the always-empty ID
                ' row are skipped. For example, only Preco 10 and Total 50 give "Preco=?,Total=?".
                For i = 0 To 17
                    If (claus(i, 1)) <> "" Then
                        CamposP &= claus(i, 0) & claus(i, 1) & ","
                    End If
                Next
                Dim allLimit = CamposP.ToString.Length - 1
                If Right(CamposP, 1) = "," Then
                    CamposP = Left(CamposP, allLimit)
                End If
                ' ID goes into the text directly; the bound parameters are only the SET ones, in
                ' claus order.
                cod = "UPDATE CUSTOS_DE_PRODUCAO SET " & CamposP & " Where ID=" & ID
                .CommandText = cod
                .Transaction = _transacao
                .ExecuteNonQuery()
                .Parameters.Clear()
            End With
            ' Commits after the statement runs; zero matched rows still lead to True.
            _transacao.Commit()
            arguments = True
            Return arguments
        Catch ex As Exception
            If _transacao IsNot Nothing Then _transacao.Rollback()
            Throw New Exception(ex.Message)
        Finally
            If _transacao IsNot Nothing Then
                _transacao.Dispose()
                _transacao = Nothing
            End If
            ' Cleanup mirrors the other classes: the command is cancelled and disposed, and the
            ' connection is closed by Desconectar.
            If Command IsNot Nothing Then
                Command.Cancel()
                Command.Dispose()
                Command = Nothing
            End If
            Loguin.DAL.Conexao.Desconectar()
        End Try
    End Function

End Class
