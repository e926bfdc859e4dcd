' Builds and runs a filtered search over purchase entries and returns the rows as a DataTable,
' newest Entrada.ID first. The query joins Entrada with Clifor and COI. ObterRelacaoCompras uses a
' two-column array holding a condition and a placeholder for each optional filter, and adds an
' OleDb parameter for each active one. The active rows are joined with And into a WHERE clause.
' The shared Command field is disposed and cleared in the Finally block, together with closing the
' Conexao connection, so each instance serves a single search.
Imports System.Data.OleDb
Imports Key.Entidades
Imports Extencoes_Solar.Solar.Extencao
Imports Loguin.DAL

''' <summary>
''' Dao para manipulação da relação de compras
''' </summary>
Public Class ObterRelacaoComprasDao


    Private Dt As DataTable

    ''' <summary>
    ''' Its parameter collection grows as filters are added; it is disposed and set to Nothing at
    ''' the end of ObterRelacaoCompras.
    ''' </summary>
    Private Command As New OleDbCommand

    Private da As New OleDbDataAdapter

    ''' <summary>
    ''' Obter todos os Filtros no sql do tipo like ou =
    ''' </summary>
    ''' <param name="oQue">Nome,Doc etc</param>
    ''' <param name="sParametro">Pode ser um nome solto um documento etc</param>
    ''' <param name="CClifor">Codigo do Fornecedor</param>
    ''' <param name="likes">indica se é para fazer a comparação normal com um nome de fornecedor fracionado ou não</param>
    Public Function ObterRelacaoCompras(Optional ByVal dInicio As Date? = Nothing,
                                        Optional ByVal dTFim As Date? = Nothing,
                                        Optional oQue As oQueBuscar = oQueBuscar.NCLifor,
                                        Optional sParametro As String = "",
                                        Optional CClifor As Integer = 0,
                                        Optional likes As Boolean = True,
                                        Optional _serie As Integer = 0,
                                        Optional _doc As String = "",
                                        Optional _valor As Double = 0,
                                        Optional _Chave As String = "",
                                        Optional _responsavel As String = "",
                                        Optional _origem As String = "",
                                        Optional _id As Integer = 0,
                                        Optional nomeFornecedor As String = "",
                                        Optional nomeOP As String = "",
                                        Optional porOndeas As String = "DEmis",
                                        Optional TipoNF As String = "") As DataTable


        ' Defaults switch filters off: blank strings, zero numbers and Nothing dates add no
        ' condition. A call with no arguments therefore returns every Entrada row that has
        ' matching Clifor and COI rows.
        Dim sQuery As String = ""
        Dim cmd As OleDbCommand

        Try

            Dim dr As OleDbDataReader

            With Command
                Conexao.Conectar()
                Command.Connection = Conexao.connection
                .CommandType = CommandType.Text
            End With

            cmd = Command
            With cmd
                ' Row i keeps the condition in column 0 and the placeholder or literal in column
                ' 1, and a blank column 1 means off. OleDb binds parameters by position, so
                ' Parameters.Add calls must follow row order.
                Dim qParametros(14, 1)
                Dim iControleParametros As Integer = 0
                Dim SqlParameter As Object = ""
                If dTFim IsNot Nothing AndAlso dInicio IsNot Nothing Then
                    Dim sDInicio As String = ""
                    Dim dInicio2 As Date = FormatDateTime(dInicio, DateFormat.ShortDate)
                    Dim sDTFim As String = ""
                    Dim dTFim2 As Date = FormatDateTime(dTFim, DateFormat.ShortDate)

                    ' porOndeas picks the date column: exactly "DEmis" after Trim filters on
                    ' DEmis, and any other value filters on DMov.
                    If porOndeas.Trim = "DEmis" Then
                        qParametros(0, 0) = "DEmis Between "
                    Else
                        qParametros(0, 0) = "DMov Between "
                    End If

                    If IsDate(dInicio) AndAlso IsDate(dTFim) Then
                        qParametros(0, 1) = ""
                        ' Month-first literals between # marks, so day 5 of month 3 becomes
                        ' #03/05/...#; Between includes both ends.
                        sDInicio = "#" & dInicio2.ToString("MM/dd/yyyy") & "#"
                        sDTFim = "#" & dTFim2.ToString("MM/dd/yyyy") & "#"
                        qParametros(0, 1) = sDInicio & " and " & sDTFim

                    Else
                        qParametros(0, 1) = ""
                        qParametros(1, 1) = ""
                    End If
                Else
                    qParametros(0, 1) = ""
                    qParametros(1, 1) = ""
                End If

                ' sParametro applies only when oQue is NCLifor or Doc. NCLifor matches the
                ' supplier name anywhere. For Doc, likes True wraps PegaNUmerodeumaString's result
                ' in %, and likes False compares the trimmed text with no wildcards.
                If sParametro.Trim <> "" Then
                    If oQue = oQueBuscar.NCLifor Then
                        qParametros(2, 0) = "Clifor.NClifor Like" 'Nome
                        qParametros(2, 1) = "@sParametro" 'Nome
                        Command.Parameters.Add("@sParametro", OleDbType.Char).Value = "%" & sParametro.Trim & "%"
                    ElseIf oQue = oQueBuscar.Doc Then
                        qParametros(2, 0) = "Entrada.Doc Like"
                        qParametros(2, 1) = "@sParametro"

                        If likes = True Then
                            Command.Parameters.Add("@sParametro", OleDbType.Char).Value = "%" & PegaNUmerodeumaString(sParametro.Trim) & "%"
                        Else
                            Command.Parameters.Add("@sParametro", OleDbType.Char).Value = sParametro.Trim
                        End If

                    Else
                        qParametros(2, 1) = ""

                    End If
                Else
                    qParametros(2, 1) = ""

                End If

                qParametros(3, 0) = "Entrada.CClifor ="

                ' Zero or a negative code means no supplier filter.
                If Val(CClifor) > 0 Then
                    qParametros(3, 1) = "@CClifor"
                    Command.Parameters.Add("@CClifor", OleDbType.Integer).Value = CClifor
                Else
                    qParametros(3, 1) = ""
                End If


                qParametros(4, 0) = "Entrada.Serie ="
                If Val(_serie) > 0 Then
                    qParametros(4, 1) = "@serie"
                    ' The series is compared as text, so 1 is bound as "1".
                    Command.Parameters.Add("@serie", OleDbType.Char).Value = _serie.ToString() & ""
                Else
                    qParametros(4, 1) = ""
                End If

                ' Val gates the document filter, so a doc that does not start with digits is
                ' ignored. With likes True, "123" gets only a leading % and matches documents
                ' ending in 123; otherwise it must equal "123".
                If likes = True Then
                    qParametros(5, 0) = "Entrada.Doc like "
                    If Val(_doc) > 0 Then
                        qParametros(5, 1) = "@doc"
                        Command.Parameters.Add("@doc", OleDbType.Char).Value = "%" & _doc.ToString() & ""
                    Else
                        qParametros(5, 1) = ""
                    End If
                Else
                    qParametros(5, 0) = "Entrada.Doc = "
                    If Val(_doc) > 0 Then
                        qParametros(5, 1) = "@doc"
                        Command.Parameters.Add("@doc", OleDbType.Char).Value = _doc.ToString() & ""
                    Else
                        qParametros(5, 1) = ""
                    End If
                End If

                qParametros(6, 0) = "Entrada.Origem like "
                If Trim(_origem) <> "" Then
                    qParametros(6, 1) = "@Origem"
                    Command.Parameters.Add("@Origem", OleDbType.Char).Value = "%" & _origem.ToString() & "%"
                Else
                    qParametros(6, 1) = ""
                End If

                qParametros(7, 0) = "Entrada.NResp like "
                If Trim(_responsavel) <> "" Then
                    qParametros(7, 1) = "@NResp"
                    Command.Parameters.Add("@NResp", OleDbType.Char).Value = "%" & _responsavel.ToString() & "%"
                Else
                    qParametros(7, 1) = ""
                End If

                qParametros(8, 0) = "Entrada.CHVNFE like "
                ' The key fragment is used only when its leading digits give Val above zero, and
                ' it is then matched anywhere in CHVNFE.
                If Val(_Chave) > 0 Then
                    qParametros(8, 1) = "@CHVNFE"
                    Command.Parameters.Add("@CHVNFE", OleDbType.Char).Value = "%" & _Chave.ToString() & "%"
                Else
                    qParametros(8, 1) = ""
                End If

                qParametros(9, 0) = "Entrada.VDoc ="

                ' The document value must match VDoc exactly as a Double; 0 means no filter.
                If Val(_valor) > 0 Then
                    qParametros(9, 1) = "@VDoc"
                    Command.Parameters.Add("@VDoc", OleDbType.Double).Value = _valor
                Else
                    qParametros(9, 1) = ""
                End If


                qParametros(10, 0) = "Entrada.ID ="

                If Val(_id) > 0 Then
                    qParametros(10, 1) = "@ID"
                    Command.Parameters.Add("@ID", OleDbType.Integer).Value = _id
                Else
                    qParametros(10, 1) = ""
                End If

                qParametros(11, 0) = "cLIFOR.NCLIFOR like "
                ' Filters the same NClifor column as the NCLifor search, so both can be active at
                ' once and both must match.
                If nomeFornecedor.Trim <> "" Then
                    qParametros(11, 1) = "@nomeFornecedor"
                    Command.Parameters.Add("@nomeFornecedor", OleDbType.Char).Value = "%" & nomeFornecedor.ToString() & "%"
                Else
                    qParametros(11, 1) = ""
                End If


                ' A numeric nomeOP, such as "42", must equal COI.CCoi as an Integer, while other
                ' non-blank text is matched anywhere in NCOI. A blank nomeOP is not numeric and
                ' adds nothing.
                If Not IsNumeric(nomeOP) Then
                    qParametros(12, 0) = "Coi.NCOI like " ' Nome Nota Fiscal
                    If nomeOP.Trim <> "" Then
                        qParametros(12, 1) = "@nomeOP"
                        Command.Parameters.Add("@nomeOP", OleDbType.Char).Value = "%" & nomeOP.ToString() & "%"
                    Else
                        qParametros(12, 1) = ""
                    End If

                Else
                    qParametros(12, 0) = "Coi.CCoi = " ' Numero Nota Fiscal
                    If nomeOP.Trim <> "" Then
                        qParametros(12, 1) = "@nomeOP"
                        Command.Parameters.Add("@nomeOP", OleDbType.Integer).Value = nomeOP
                    Else
                        qParametros(12, 1) = ""
                    End If
                End If

                qParametros(13, 0) = "Entrada.TipoNF = "
                ' The blank test trims TipoNF, but the bound value is the untrimmed text, compared
                ' with =.
                If TipoNF.Trim <> "" Then
                    qParametros(13, 1) = "@TipoNF"
                    Command.Parameters.Add("@TipoNF", OleDbType.Char).Value = TipoNF.ToString
                Else
                    qParametros(13, 1) = ""
                End If


                For iParametro As Integer = 0 To 14
                    If qParametros(iParametro, 1) <> "" Then
                        iControleParametros = (iControleParametros + 1)
                        SqlParameter = SqlParameter & qParametros(iParametro, 0) & qParametros(iParametro, 1) & " And "

                    End If

                Next


                If SqlParameter.ToString() <> "" Then

                    ' Strips the trailing five-character " And ", so "Entrada.ID =@ID And "
                    ' becomes "WHERE Entrada.ID =@ID".
                    SqlParameter = "WHERE " + Left(SqlParameter, Len(SqlParameter) - 5)

                End If

                ' Both joins are inner, so entries without a Clifor or COI row never appear;
                ' NClifor and NCOI are also returned under extra aliases.
                sQuery = "Select Entrada.*,COI.Tipo,COI.AVISTA,COI.APRAZO, COI.NCOI as Operacao, CLifor.NClifor as Fornecedor,COI.NCOI,COI.Devol, Clifor.IE, Clifor.NClifor as NClifor ,Clifor.CGC  FROM (Entrada INNER JOIN Clifor ON Entrada.CClifor = Clifor.CClifor)    INNER JOIN COI ON Entrada.CCOi = COI.CCOI " & SqlParameter & " order By Entrada.ID desc"
                .CommandText = sQuery
            End With

            dr = Command.ExecuteReader
            Dim tabela As DataTable = New DataTable
            ' Load copies all rows into the new table before the reader is closed.
            tabela.Load(dr)

            dr.Close()

            Return tabela
        Catch ex As Exception
            ' Only the message survives; the original exception type and stack trace are not kept.
            Throw New Exception(ex.Message)
        Finally
            ' Runs on success and on failure: it disposes and clears the adapter and command, then
            ' closes the connection through Conexao.
            If da IsNot Nothing Then
                da.Dispose()
                da = Nothing
            End If

            If Command IsNot Nothing Then
                Command.Cancel()
                Command.Dispose()
                Command = Nothing
            End If

            Conexao.Desconectar()
        End Try
    End Function

    ''' <summary>
    ''' Selects the column that sParametro is matched against: NCLifor for the supplier name, Doc
    ''' for the entry's document number.
    ''' </summary>
    Enum oQueBuscar
        NCLifor
        Doc
    End Enum


End Class
