' Looks up rows in a table named by the caller that match any combination of document, party code,
' amount, due date and origin, so the caller can see whether an entry already exists. Conditions
' collect in a two-column array and are joined with And into a WHERE clause. The query runs on the
' shared connection with positional OLE DB parameters. Command is disposed and set to Nothing in
' Finally, so each instance serves one call.
Imports System.Data.OleDb
Imports Solar.Core
Imports Key.Entidades
Imports Extencoes_Solar.Solar.Extencao
Imports Loguin.DAL.Conexao

Public Class ChecarSejaFoiGeradoFinanceiroDao

    Dim Dt As DataTable
    Dim Command As OleDbCommand = New OleDbCommand
    Dim da As OleDbDataAdapter = Nothing
    ''' <summary>
    ''' Tabela names the table. Every other argument adds a condition only when non-blank, positive
    ''' or, for DVenc, not the default date; with none given, the whole table is returned.
    ''' </summary>
    Function ChecarSejaFoiGeradoFinanceiro(Tabela As String,
                                  Optional Doc As String = "",
                                  Optional CCLifor As Integer = 0,
                                  Optional Valor As Double = 0,
                                  Optional DVenc As Date = Nothing,
                                  Optional Origem As String = "",
                                  Optional mDC As String = "") As DataTable

        Try
            Dim Sql As String = ""
            Dim Where1, Where2 As String
            Conectar()
            Command.Connection = connection
            Command.CommandType = CommandType.Text
            Dim arr(5, 1) As Object
            Dim num As Integer = 0

            Dim Where As Object = ""


            arr(0, 0) = "Doc Like "
            ' Like with no wildcards added matches the trimmed text exactly, unless the caller
            ' supplies % itself.
            If Doc.Trim <> "" Then

                arr(0, 1) = "@Doc"

                Command.Parameters.Add("@Doc", OleDbType.Char).Value = Doc.Trim
            Else
                arr(0, 1) = ""
            End If

            ' The party code goes to a different column by table: in CX_BANCO it is CDestino when
            ' mDC is exactly "D" and COrigem otherwise, and other tables use CClifor.
            If Val(CCLifor) > 0 Then
                If Tabela.Trim.ToUpper = "CX_BANCO" Then
                    If mDC.Trim = "D" Then
                        Where1 = " CDestino= " & CCLifor
                        arr(1, 0) = "CDestino= "
                        arr(1, 1) = "@CDestino"
                        Command.Parameters.Add("@CDestino", OleDbType.Integer).Value = CCLifor

                    Else
                        Where1 = " COrigem= " & CCLifor
                        arr(1, 0) = "COrigem= "
                        arr(1, 1) = "@COrigem"
                        Command.Parameters.Add("@COrigem", OleDbType.Integer).Value = CCLifor

                    End If
                Else
                    Where1 = " CClifor= " & CCLifor

                    arr(1, 0) = "CClifor= "
                    arr(1, 1) = "@CCLifor"
                    Command.Parameters.Add("@CCLifor", OleDbType.Integer).Value = CCLifor

                End If

            Else
                arr(1, 1) = ""
            End If

            arr(2, 0) = "Valor = "
            If Valor > 0 Then
                Where2 = " Valor = " & Valor

                arr(2, 1) = "@Valor"
                Command.Parameters.Add("@Valor", OleDbType.Double).Value = Valor

            Else
                arr(2, 1) = ""
            End If
            Dim DConverter As Date

            Dim dataConvertida As String
            ' A Date compared with Nothing tests for its default value, so an omitted DVenc adds
            ' no condition. A given date becomes a #MM/dd/yyyy# literal with the time dropped and
            ' takes no parameter slot.
            If DVenc <> Nothing Then
                arr(3, 0) = "DVenc = "
                dataConvertida = ""
                DConverter = FormatDateTime(DVenc, DateFormat.ShortDate)
                dataConvertida = "#" & DConverter.ToString("MM/dd/yyyy") & "#"
                arr(3, 1) = dataConvertida

            Else
                arr(3, 1) = ""
            End If
            ' APAGAR, ARECEBER, CX_PAGAS, CX_CHEQUE and CX_RECEBIDAS keep the origin in Origem1.
            ' CX_BANCO and CX_CAIXA keep it in Origem.
            If Not (Tabela.Trim.ToUpper <> "APAGAR" AndAlso
                Tabela.Trim.ToUpper <> "CX_PAGAS" AndAlso
                Tabela.Trim.ToUpper <> "CX_CHEQUE" AndAlso
                Tabela.Trim.ToUpper <> "ARECEBER") OrElse Tabela.Trim.ToUpper = "CX_RECEBIDAS" Then
                arr(4, 0) = "Origem1 Like "

            ElseIf Tabela.Trim.ToUpper = "CX_BANCO" OrElse Tabela.Trim.ToUpper = "CX_CAIXA" Then
                arr(4, 0) = "Origem Like "
            End If

            If Origem.Trim <> "" Then

                arr(4, 1) = "@Origem"

                ' Trimmed text with no wildcards added.
                Command.Parameters.Add("@Origem", OleDbType.Char).Value = Origem.Trim
            Else
                arr(4, 1) = ""

            End If
            ' Parameters were added as Doc, party code, Valor, Origem, the same order as rows 0,
            ' 1, 2 and 4 place their placeholders, which positional binding requires.
            Dim j As Integer = 0
            Do While j <= 5
                If arr(j, 1) <> "" Then
                    num = num + 1
                    Where = Where & arr(j, 0) & arr(j, 1) & " And "
                End If
                j = j + 1
            Loop
            If Where.ToString <> "" Then
                ' Drops the trailing five-character ' And ' before prefixing WHERE.
                Where = "WHERE " & ExtencaoSolar.Left(Where, Len(Where) - 5)
            End If

            ' Brackets are stripped from the name before it is wrapped in one pair of brackets.
            Sql = "Select *  FROM [" & Tabela.Trim.Replace("[", "").Replace("]", "") & "] " & Where
            Command.CommandText = Sql
            Dim dr As OleDbDataReader = Command.ExecuteReader
            Dim dataTable As DataTable = New DataTable()
            dataTable.Load(dr)
            dr.Close()
            Return dataTable

        Catch ex As Exception
            Throw New Exception(ex.Message)
        Finally

            If da IsNot Nothing Then

                da.Dispose()
                da = Nothing
            End If

            If Command IsNot Nothing Then

                Command.Cancel()
                Command.Dispose()
                Command = Nothing
            End If
            Desconectar()

        End Try
    End Function

End Class
