' Deletes DFe rows that have no access key, then builds a filtered SELECT over DFe and returns the
' matching rows as a DataTable. ObterMDFe fills a two-column array that holds a condition and a
' placeholder for each optional filter. For each filter that is supplied, it also adds a matching
' OleDb parameter. The active rows are then joined with And into a WHERE clause. The cleanup
' delete and the search share the Command field and the connection opened through Conexao, and the
' Finally block disposes the command, so each instance serves one search.
Imports System.Data.OleDb
Imports Key.Entidades
Imports Extencoes_Solar.Solar.Extencao
Imports Loguin.DAL

''' <summary>
''' Dao para manipulação do documento fiscal eletônico (NFe)
''' </summary>
Public Class ObterMDFeDao


    ''' <summary>
    ''' Transaction used only for the cleanup delete; the search that follows runs outside it.
    ''' </summary>
    Private _transacao As OleDbTransaction = Nothing

    Private Dt As DataTable

    ''' <summary>
    ''' Shared by the cleanup delete and the search; it is disposed and set to Nothing at the end of
    ''' ObterMDFe, so a new instance is needed for each search.
    ''' </summary>
    Private Command As New OleDbCommand

    Private da As New OleDbDataAdapter

    ''' <summary>
    ''' Must be assigned before ObterMDFe is called with minhasNotas set, because its CGC is read
    ''' for the access-key comparison.
    ''' </summary>
    Public DadosEmpresaLogada As Key_Empresa


    ''' <summary>
    ''' An argument left at its default adds no condition: a Nothing Boolean means no filter, while
    ''' True or False filters for that value. The result comes back newest DMov first.
    ''' </summary>
    Public Function ObterMDFe(Optional ByVal dInicio As Date? = Nothing, Optional ByVal dTFim As Date? = Nothing, Optional ciencia As Boolean? = Nothing, Optional desconhecimento As Boolean? = Nothing, Optional confirmacao As Boolean? = Nothing, Optional naorealisada As Boolean? = Nothing, Optional download As Boolean? = Nothing, Optional upLoad As Boolean? = Nothing, Optional partedachave As String = "", Optional Modelo As String = "", Optional Tipo As String = "", Optional Canceladas As Integer? = 0, Optional Emitente As String = "", Optional buscaPorNumero As String = "", Optional minhasNotas As Boolean? = Nothing, Optional nSerie As String = "", Optional cnpj As String = "") As DataTable
        Dim sQuery As String = ""
        Dim cmd As OleDbCommand

        Try

            Dim dr As OleDbDataReader

            With Command
                Try

                    Conexao.Conectar()
                    _transacao = Conexao.connection.BeginTransaction(IsolationLevel.ReadCommitted)

                    .Connection = Conexao.connection
                    .CommandType = CommandType.Text

                    ' Removes DFe rows whose access key is null or empty before searching; the
                    ' delete is committed on its own, and any failure in this block is caught and
                    ' ignored so the search still runs.
                    Dim Qr = "DELETE  From DFe where chave_acesso Is Null or chave_acesso=''"
                    .CommandText = Qr
                    Command.Transaction = _transacao
                    Command.ExecuteNonQuery()

                    _transacao.Commit()
                Catch ex As Exception

                End Try


            End With

            cmd = Command

            With cmd

                Conexao.Conectar()
                Command.Connection = Conexao.connection
                .CommandType = CommandType.Text

                ' Row i holds the condition text in column 0 and the placeholder or literal in
                ' column 1, and an empty column 1 means the filter is off. Conditions reach the
                ' WHERE in row order, and OleDb binds parameters by position, not by name, so each
                ' Parameters.Add below must keep the same order as its row.
                Dim qParametros(16, 1)
                Dim iControleParametros As Integer = 0
                Dim SqlParameter As Object = ""

                If dTFim IsNot Nothing AndAlso dInicio IsNot Nothing Then
                    Dim sDInicio As String = ""
                    Dim dInicio2 As Date = FormatDateTime(dInicio, DateFormat.ShortDate)
                    Dim sDTFim As String = ""
                    Dim dTFim2 As Date = FormatDateTime(dTFim, DateFormat.ShortDate)

                    qParametros(0, 0) = "DFe.DMov Between "
                    If IsDate(dInicio) AndAlso IsDate(dTFim) Then

                        ' Dates are written as month-first literals between # marks, so day 5 of
                        ' month 3 becomes #03/05/...# whatever the culture. The range is inclusive
                        ' and goes into the SQL as text rather than as a parameter.
                        sDInicio = "#" & dInicio2.ToString("MM/dd/yyyy") & "#"
                        sDTFim = "#" & dTFim2.ToString("MM/dd/yyyy") & "#"
                        qParametros(0, 1) = sDInicio & " and " & sDTFim
                    Else
                        qParametros(0, 1) = ""
                    End If

                Else
                    qParametros(0, 1) = ""
                End If

                qParametros(1, 0) = "ciencia ="
                If ciencia IsNot Nothing Then
                    qParametros(1, 1) = "@ciencia"
                    .Parameters.Add("@ciencia", OleDbType.Boolean).Value = ciencia
                Else
                    qParametros(1, 1) = ""
                End If

                qParametros(2, 0) = "operacao_nao_realisada ="
                If naorealisada IsNot Nothing Then
                    qParametros(2, 1) = "@naorealisada"
                    .Parameters.Add("@naorealisada", OleDbType.Boolean).Value = naorealisada
                Else
                    qParametros(2, 1) = ""
                End If


                qParametros(3, 0) = "desconhecimento ="
                If desconhecimento IsNot Nothing Then
                    qParametros(3, 1) = "@desconhecimento"
                    .Parameters.Add("@desconhecimento", OleDbType.Boolean).Value = desconhecimento
                Else
                    qParametros(3, 1) = ""
                End If


                qParametros(4, 0) = "confirma_operacao ="
                If confirmacao IsNot Nothing Then
                    qParametros(4, 1) = "@confirmacao"
                    .Parameters.Add("@confirmacao", OleDbType.Boolean).Value = confirmacao
                Else
                    qParametros(4, 1) = ""
                End If


                download = Nothing
                qParametros(5, 0) = "download ="
                If download IsNot Nothing Then
                    qParametros(5, 1) = "@download"
                    .Parameters.Add("@download", OleDbType.Boolean).Value = download
                Else
                    qParametros(5, 1) = ""
                End If


                qParametros(6, 0) = "nuvem ="
                If upLoad IsNot Nothing Then
                    qParametros(6, 1) = "@upLoad"
                    .Parameters.Add("@upLoad", OleDbType.Boolean).Value = upLoad
                Else
                    qParametros(6, 1) = ""
                End If

                qParametros(7, 0) = "chave_acesso Like "
                If partedachave.Trim <> "" Then
                    qParametros(7, 1) = "@partedachave"
                    ' A full 44-character key is bound without wildcards, so LIKE matches it
                    ' exactly; any shorter fragment is wrapped in % to match anywhere in the key.
                    If partedachave.Length = 44 Then
                        .Parameters.Add("@partedachave", OleDbType.Char).Value = partedachave.Trim
                    Else
                        .Parameters.Add("@partedachave", OleDbType.Char).Value = "%" & partedachave.Trim & "%"
                    End If

                Else
                    qParametros(7, 1) = ""
                End If


                qParametros(8, 0) = "ModeloDocumento Like "
                If Modelo.Trim <> "" Then
                    qParametros(8, 1) = "@Modelo"
                    .Parameters.Add("@Modelo", OleDbType.Char).Value = "%" & Modelo.Trim & "%"
                Else
                    qParametros(8, 1) = ""
                End If


                qParametros(9, 0) = "TipoDocumento Like "
                If Tipo.Trim <> "" Then
                    qParametros(9, 1) = "@Tipo"
                    .Parameters.Add("@Tipo", OleDbType.Char).Value = "%" & Tipo.Trim & "%"
                Else
                    qParametros(9, 1) = ""
                End If

                ' This condition has no parameter and is always on, so the WHERE clause always
                ' exists; the nonzero Canceladas query relies on that when it appends its own
                ' "and".
                qParametros(10, 0) = "chave_acesso  "
                qParametros(10, 1) = ""
                qParametros(10, 1) = " Is Not Null "

                qParametros(11, 0) = "EMITENTE Like "
                If Emitente.Trim <> "" Then
                    qParametros(11, 1) = "@Emitente"
                    .Parameters.Add("@Emitente", OleDbType.Char).Value = "%" & Emitente.Trim & "%"
                Else
                    qParametros(11, 1) = ""
                End If


                qParametros(12, 0) = "nNF Like "
                If buscaPorNumero.Trim <> "" Then
                    qParametros(12, 1) = "@buscaPorNumero"
                    .Parameters.Add("@buscaPorNumero", OleDbType.Char).Value = "%" & buscaPorNumero.Trim & "%"
                Else
                    qParametros(12, 1) = ""
                End If


                ' In the 44-character access key, characters 7 to 20 hold the issuer's CNPJ. True
                ' keeps documents issued by the logged company, False keeps those issued by
                ' others, and Nothing skips the test. The & "" turns a Nothing CGC into an empty
                ' string.
                qParametros(13, 0) = "mid(chave_acesso,7,14) =  "
                qParametros(13, 1) = ""
                If minhasNotas IsNot Nothing Then
                    If minhasNotas = True Then
                        qParametros(13, 1) = "@cgc"
                    Else
                        qParametros(13, 0) = "mid(chave_acesso,7,14) <>  "
                        qParametros(13, 1) = "@cgc"
                    End If
                    .Parameters.Add("@cgc", OleDbType.Char).Value = DadosEmpresaLogada.CGC & ""
                End If

                qParametros(14, 0) = "DFe.Serie Like "
                If nSerie.Trim <> "" Then
                    qParametros(14, 1) = "@nSerie"
                    .Parameters.Add("@nSerie", OleDbType.Char).Value = "%" & nSerie.Trim & "%"
                Else
                    qParametros(14, 1) = ""
                End If

                qParametros(15, 0) = "cnpj Like "
                If cnpj.Trim <> "" Then
                    qParametros(15, 1) = "@cnpj"
                    .Parameters.Add("@cnpj", OleDbType.Char).Value = "%" & cnpj.Trim & "%"
                Else
                    qParametros(15, 1) = ""
                End If


                Dim qtdfiltro As String
                ' Appends each active row as condition, placeholder and " And "; with only ciencia
                ' set, the text becomes "ciencia =@ciencia And chave_acesso   Is Not Null  And ".
                For iParametro As Integer = 0 To 16
                    qtdfiltro = qParametros(iParametro, 1)
                    If qParametros(iParametro, 1) <> "" Then
                        iControleParametros = (iControleParametros + 1)
                        SqlParameter = SqlParameter & qParametros(iParametro, 0) & qParametros(iParametro, 1) & " And "

                    End If

                Next


                If SqlParameter.ToString() <> "" Then

                    ' Left with length minus 5 drops the trailing " And ", which is five
                    ' characters, before WHERE is prefixed.
                    SqlParameter = "WHERE " + Left(SqlParameter, Len(SqlParameter) - 5)
                End If
                If Canceladas Is Nothing Then Canceladas = 0

                ' A Nothing Canceladas has already been turned into 0, so only an explicit nonzero
                ' value takes the join branch.
                If Canceladas = 0 Then
                    sQuery = "Select * from DFe  " & SqlParameter & " order By DFe.DMov Desc"
                Else
                    ' Left-joins Entrada on the access key and keeps only DFe rows with no
                    ' matching Entrada row (Entrada.DOC Is Null); DISTINCT applies to the whole
                    ' row, with the aliased Entrada columns listed first.
                    sQuery = "Select DISTINCT Entrada.Serie as SeEn, ENTRADA.Dmov as dme, ENTRADA.Doc,* from DFe LEFT JOIN ENTRADA ON DFe.chave_acesso = ENTRADA.CHVNFE " & SqlParameter & "  and Entrada.DOC Is Null order By DFe.DMov Desc"
                End If

                .CommandText = sQuery

            End With

            dr = Command.ExecuteReader
            Dim tabela As DataTable = New DataTable
            ' Load copies every row from the reader into the new table, so the reader can be
            ' closed before returning.
            tabela.Load(dr)

            dr.Close()

            Return tabela
        Catch ex As Exception
            ' Callers get a plain Exception that carries only the original message; the original
            ' type and stack trace are not kept.
            Throw New Exception(ex.Message)
        Finally
            ' Runs on success and on failure: it disposes the adapter and command, clears both
            ' fields, and closes the connection through Conexao.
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


End Class
