' Settles an accounts-payable entry from app data: BaixarContasAP looks up the payable by id,
' keeps only the app rows for id_Bubble, and queues one cash, safe or bank movement chosen by the
' payment type. It then posts every queued movement and hands off to AddBaixaGridAP.
' AddBaixaGridAP writes a CX_PAGAS record through AdicionoCX_PAGAS and then runs a full or partial
' settlement depending on how the paid value compares with the balance. The three methods share
' the tonomeiodeumaconversacombubble flag and the retorno and baixoucontaapagar results.
' CriarDataTabledeQualquerColecao is a standalone reflection helper that turns any typed
' collection into a DataTable.
Option Explicit On
Imports System.Drawing.Imaging
Imports System.Data.OleDb

Imports Loguin.Entidades
Imports Key.LOG
Imports Unimake.Business.DFe.Xml.NFe
Imports Unimake.Business.DFe.Security
Imports MySql.Data.MySqlClient
Imports Extencoes_Solar.Solar.Extencao
Imports Extencoes_Solar
Imports Unimake.Exceptions
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports Unimake.Business.DFe.Servicos
Imports Unimake.Business.DFe
Imports Newtonsoft.Json
Imports Wait.BLL
Imports System.Net.Http.Headers
Imports System.Net.Http
Imports Financeiro.BLL
Imports Key.Entidades
Imports System.Drawing.Drawing2D

Partial Public Class Sinc

    ''' <summary>
    ''' Hold the business object and the entity only while AdicionoCX_PAGAS runs; they are set at
    ''' its start and set to Nothing in its Finally block.
    ''' </summary>
    Private _AdicionarCX_PAGAS As AdicionarCX_PAGASBo
    Private _CX_PAGAS As CX_PAGAS
    ''' <summary>
    ''' Set to False when BaixarContasAP starts and set to True only when AddBaixaGridAP finishes
    ''' the settlement, so callers can check it after the call.
    ''' </summary>
    Public baixoucontaapagar As Boolean

    '-------------------- SINCRONIZAÇÃO CONTAS A PAGAR-------------------
    Public Sub BaixarContasAP(idAreceber As Integer,
                               TipoBaixa As String,
                               data As String,
                               agrup As String,
                               forma_rec As String,
                               id_Bubble As String,
                               datos_app As DataTable,
                               valor As Double,
                               Optional desc As Double = 0,
                               Optional juro As Double = 0)

        ' Resets the class-level result before any work, so a failed run cannot report the outcome
        ' of a previous call.
        retorno = False
        baixoucontaapagar = False
        '========================== BAIXAS DE ÁREceber ============================
        tonomeiodeumaconversacombubble = True
        Try

            Dim obj As New Financeiro.BLL.ObterRelacaoContasAPagarBo
            Dim dt As New DataTable
            ' Only row 0 of this result is used below, for ID, Doc, supplier, account, due date
            ' and, later, the balance.
            dt = obj.ObterRelacaoContasAPagar(0,
                                                "",
                                                 "",
                                                 Nothing,
                                                 Nothing,
                                                 0,
                                                 "",
                                                 "",
                                                 Nothing,
                                                 Nothing,
                                                 Nothing,
                                                 0,
                                                 "",
                                                 "",
                                                 "",
                                                 "",
                                                 "",
                                                 0,
                                                 "DVenc",
                                                 idAreceber,
                                                 Nothing,
                                                 0,
                                                 "",
                                                 False,
                                                 "",
                                                 "",
                                                 True,
                                                 0,
                                                 False)
            Dim ap As String = ""

            ' Doubling single quotes keeps an id that contains a quote from breaking the
            ' DataTable.Select filter expression.
            Dim pesquisa As String = " id_areceber = '" & id_Bubble.Replace("'", "''") & "'"

            Dim dr As DataRow() = datos_app.Select(pesquisa)
            Dim col2 As New DataTable
            ' Clone copies only the schema; the loop copies the matching rows by ItemArray. After
            ' this, datos_app holds only the rows for id_Bubble, and the later code reads its row
            ' 0 as the paid value.
            col2 = datos_app.Clone
            Dim dt_n As String
            For Each rd As DataRow In dr
                col2.Rows.Add(rd.ItemArray)
            Next
            datos_app = col2

            If Not dt Is Nothing Then
                If dt.Rows.Count > 0 Then
                    ' TipoBaixa is trimmed and compared with upper-case labels, so the caller must
                    ' pass it already upper-cased. A value that matches no case queues nothing but
                    ' still reaches the settlement step.
                    Select Case TipoBaixa.Trim
                        Case "Caixa".ToUpper

                            ' The amount goes through FormatNumber(valor, 2), so AddCaixa gets a
                            ' two-decimal text value, e.g. 150.456 becomes "150.46".
                            dtCaixa.Add(AddCaixa(Val(dt.Rows(0).Item("ID").ToString), dt.Rows(0).Item("Doc").ToString, Val(dt.Rows(0).Item("apagar.CCLifor").ToString), CDate(data), FormatNumber(valor, 2), Val(dt.Rows(0).Item("CConta").ToString), CDate(dt.Rows(0).Item("DVenc").ToString), CDate(data), dt, agrup, forma_rec, True))

                        ' Safe cash, "COFRE" and barter payments all go to the safe queue with the
                        ' same arguments as the cash case.
                        Case "Dinheiro Cofre".ToUpper, "COFRE", "Permuta".ToUpper

                            dtCofre.Add(addCofre(Val(dt.Rows(0).Item("ID").ToString), dt.Rows(0).Item("Doc").ToString, Val(dt.Rows(0).Item("apagar.CCLifor").ToString), CDate(data), FormatNumber(valor, 2), Val(dt.Rows(0).Item("CConta").ToString), CDate(dt.Rows(0).Item("DVenc").ToString), CDate(data), dt, agrup, forma_rec, True))

                        Case "Boleto".ToUpper, "PIX/Transferência".ToUpper, "Cartão".ToUpper

                            ' ap carries the bank sub-type. For "PIX/TRANSFERÊNCIA" and "BOLETO"
                            ' it is the label itself, and for "CARTÃO" it is empty, so the ap = ""
                            ' argument passed to AddBoleto is True only for card payments.
                            If (TipoBaixa.Trim = "PIX/Transferência".ToUpper) Then
                                ap = "PIX/Transferência".ToUpper
                            End If
                            If (TipoBaixa.Trim = "Boleto".ToUpper) Then
                                ap = "Boleto".ToUpper
                            End If
                            If (TipoBaixa.Trim = "Cartão".ToUpper) Then
                                ap = ""
                            End If

                            dtBanco.Add(AddBoleto(Val(dt.Rows(0).Item("ID").ToString), dt.Rows(0).Item("Doc").ToString, Val(dt.Rows(0).Item("apagar.CCLifor").ToString), CDate(data), FormatNumber(valor, 2), Val(dt.Rows(0).Item("CConta").ToString), CDate(data), ap, ap = "", dt, agrup, forma_rec, True, datos_app))


                    End Select

                Else
                    ' When no payable matches idAreceber, the app record for id_Bubble is deleted
                    ' and Exit Try skips posting and settlement. The flag is then cleared at the
                    ' end of the Sub.
                    If id_Bubble.Trim <> "" Then
                        DeletaDadosMysqlAreceber_Async(id_Bubble, True)
                        Exit Try
                    End If
                End If
            End If
            '*************** ADICIONA AOS MOVIMENTOS DE CAIXA****************
            Dim retorno As Boolean
            ' Each item leaves its pending list as soon as it posts. If a posting throws, the
            ' remaining items stay queued for the next call.
            If dtCaixa.Count > 0 Then
                ' ToArray iterates a snapshot, which lets Remove change the list inside the loop;
                ' a For Each over the live list would fail on the first Remove.
                For Each _it In dtCaixa.ToArray()
                    Dim it As New CX_CAIXA
                    it = _it
                    retorno = AdicionarMovimentoCaixa(it, _it.Doc)
                    If retorno = False Then
                        Throw New Exception("Não foi possível efetuar lançamento em Caixa Do Documento : " & _it.Doc & ", do fornecedor : " & _it.CCliFor & vbNewLine & "Contacte o Suporte e informe o erro.")
                    End If
                    dtCaixa.Remove(_it)
                Next
            End If
            '*************** ADICIONA AOS MOVIMENTOS DE COFRE****************
            If dtCofre.Count > 0 Then
                For Each _it In dtCofre.ToArray()
                    Dim it As New CX_COFRE
                    it = _it
                    ' For the safe queue, Origem2 is passed and reported as the document number.
                    retorno = AdicionarMovimentoCofre(it, _it.Origem2)
                    If retorno = False Then
                        Throw New Exception("Não foi possível efetuar lançamento em Cofre do Documento : " & _it.Origem2 & ", do fornecedor : " & _it.CCLifor & vbNewLine & "Contacte o Suporte e informe o erro.")
                    End If
                    dtCofre.Remove(_it)
                Next
            End If
            '*************** ADICIONA AOS MOVIMENTOS DE BOLETO****************
            If dtBanco.Count > 0 Then
                For Each _it In dtBanco.ToArray()
                    Dim it As New CX_BANCO
                    it = _it
                    retorno = AdicionarMovimentoBoleto(it, _it.Doc)
                    If retorno = False Then
                        Throw New Exception("Não foi possível efetuar lançamento em Boleto do Documento : " & _it.Doc & ", do fornecedor : " & _it.CDestino & vbNewLine & "Contacte o Suporte e informe o erro.")
                    End If
                    dtBanco.Remove(_it)
                Next
            End If



            dt_n = ""
            ' Maps the trimmed forma_rec to the movement code stored with the paid record, e.g.
            ' "CAIXA" gives "DIN" and "CARTÃO" gives "CCD". A value that matches no case leaves
            ' dt_n as "".
            Select Case forma_rec.Trim

                Case "Dinheiro Cofre".ToUpper, "Dinheiro Cofre".ToUpper, "COFRE", "CAIXA"
                    dt_n = "DIN"
                Case "PIX/Transferência".ToUpper
                    dt_n = "BCO"
                Case "Boleto".ToUpper
                    dt_n = "BOL"
                Case "Cartão".ToUpper
                    dt_n = "CCD"
                Case "Permuta Transitória".ToUpper
                    dt_n = "PT"
            End Select


            ' Runs only after all three queues have posted without an exception, so the settlement
            ' is never recorded ahead of its cash, safe or bank movement.
            AddBaixaGridAP(dt_n, dt, CDate(data), agrup, id_Bubble, datos_app)


        Catch ex As Exception

            ' Errors are logged to C:\JOIN\LOG\ and rethrown, so the batch stops and its queue is
            ' kept. baixoucontaapagar and retorno stay False.
            _log = New KeyLog
            Wait.BLL.Wait.Close()

            Dim tipoErro = "Erros BaixarContasAP SINC"
            msgLog = "Erro no processo " & vbNewLine & ex.Message & vbNewLine & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Date.Now, vbGeneralDate)
            _log.Log("C:\JOIN\LOG\", msgLog, tipoErro)
            _log = Nothing
            ' A bare Throw rethrows the original exception with its stack trace intact, so the
            ' caller sees the real failure point.
            Throw
        End Try

        tonomeiodeumaconversacombubble = False
    End Sub

    '-------------------- FUNCIONAL -------------------------
    Private Function AddBaixaGridAP(tipo As String, dtResultado As DataTable, Emissao As String, agrup As String, id_Bubble As String, datos_app As DataTable)
        ' Has no declared return type and no Return statement, so it returns Nothing;
        ' BaixarContasAP ignores the result and depends on exceptions and baixoucontaapagar
        ' instead.
        tonomeiodeumaconversacombubble = True
        Try
            Dim valor_pagando As Double
            Dim valor_saldo As Double
            Dim retorno As Boolean
            Try
                ' Records the paid entry first, with the app row's value, labelled "Integral" and
                ' with zeros for the other numeric arguments. The empty Catch turns any exception
                ' into retorno = False, which the check below turns into one generic error
                ' message.
                retorno = AdicionoCX_PAGAS(addCX_Pagas(Val(dtResultado.Rows(0).Item("ID").ToString), dtResultado.Rows(0).Item("Doc").ToString, Val(dtResultado.Rows(0).Item("apagar.CCLifor").ToString), CDate(FormatDateTime(CDate(Emissao), DateFormat.ShortDate)), ExtencaoSolar.isNumero(datos_app.Rows(0)("valor").ToString), tipo, 0, 0, "Integral", 0, dtResultado, agrup, datos_app, Nothing), dtResultado.Rows(0).Item("Doc").ToString)
            Catch ex As Exception
            End Try
            If retorno = False Then
                Throw New Exception("Não foi possível efetuar a Baixa Integral do Documento : " & dtResultado.Rows(0).Item("Doc").ToString & ", do fornecedor : " & dtResultado.Rows(0).Item("NCLifor").ToString & vbNewLine & "Contacte o Suporte e informe o erro.")
            End If

            ' The amount being paid comes from the app data, not from the valor parameter of
            ' BaixarContasAP.
            valor_pagando = ExtencaoSolar.isNumero(datos_app.Rows(0)("valor").ToString)
            valor_saldo = ExtencaoSolar.isNumero(dtResultado.Rows(0).Item("saldo").ToString)

            retorno = False
            ' Example: with a balance of 500, paying 500 or more runs the full settlement, while
            ' paying 200 runs the partial settlement with a remaining balance of 300.
            If valor_pagando >= valor_saldo Then
                Try
                    retorno = BaixaIntegralAP(Val(dtResultado.Rows(0).Item("ID").ToString), dtResultado.Rows(0).Item("Doc").ToString, Val(dtResultado.Rows(0).Item("apagar.CCLifor").ToString), tipo, id_Bubble, datos_app)
                Catch ex As Exception
                End Try
            Else
                Try
                    ' Both operands are strings, and VB converts them to Double before the
                    ' subtraction, so the remaining balance is saldo minus valor, e.g. "500" -
                    ' "200" gives 300.
                    retorno = BaixaParcialAP(Val(dtResultado.Rows(0).Item("ID").ToString), dtResultado.Rows(0).Item("Doc").ToString, Val(dtResultado.Rows(0).Item("apagar.CCLifor").ToString), tipo, id_Bubble, datos_app, dtResultado.Rows(0).Item("saldo").ToString - datos_app.Rows(0)("valor").ToString)
                Catch ex As Exception
                End Try
            End If

            If retorno = False Then
                Throw New Exception("Não foi possível efetuar a Baixa Integral do Documento : " & dtResultado.Rows(0).Item("Doc").ToString & ", do fornecedor : " & dtResultado.Rows(0).Item("NCLifor").ToString & vbNewLine & "Contacte o Suporte e informe o erro.")
            End If
            ' Reached only when both the paid record and the settlement returned True.
            baixoucontaapagar = retorno
        Catch ex As Exception
            _log = New KeyLog
            Wait.BLL.Wait.Close()

            Dim tipoErro = "Erros AddBaixaGridAP SINC"
            msgLog = "Erro no processo " & vbNewLine & ex.Message & vbNewLine & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Date.Now, vbGeneralDate)
            _log.Log("C:\JOIN\LOG\", msgLog, tipoErro)
            _log = Nothing
            Throw
        End Try
        ' Cleared only on normal exit; when an exception is rethrown, this line is skipped.
        tonomeiodeumaconversacombubble = False
    End Function
    ''' <summary>
    ''' Filled only when AdicionoCX_PAGAS is called with retornarID = True and the lookup finds a
    ''' row; otherwise it keeps its previous value.
    ''' </summary>
    Public _IDpagas As Integer
    ''' <summary>
    ''' Stores the entity in shared fields, inserts it through AdicionarCX_PAGASBo and returns the
    ''' class-level retorno. With retornarID it also reads back the new row's ID into _IDpagas.
    ''' </summary>
    Public Function AdicionoCX_PAGAS(_oCX_PAGAS As Key.Entidades.CX_PAGAS, doc As String, Optional retornarID As Boolean = False) As Boolean
        tonomeiodeumaconversacombubble = True
        Try
            _AdicionarCX_PAGAS = New AdicionarCX_PAGASBo
            _CX_PAGAS = _oCX_PAGAS
            _AdicionarCX_PAGAS._CX_PAGAS = _CX_PAGAS
            retorno = _AdicionarCX_PAGAS.AdicionarCX_PAGAS()
            If retorno = True Then
                If retornarID = True Then
                    _ConsultaGenericaBo = New GENERIC.BLL.ConsultaGenericaBo
                    ' Finds the inserted row by supplier code and document, with quotes doubled
                    ' and a Nothing Doc treated as "". If several rows match, the first one
                    ' returned is used.
                    Dim dt As DataTable = _ConsultaGenericaBo.ConsultaGenerica("Select ID from CX_PAGAS where CCLifor = " & _oCX_PAGAS.CCliFor & " and DOC ='" & If(_oCX_PAGAS.Doc, "").Replace("'", "''") & "'")
                    If dt.Rows.Count > 0 Then
                        _IDpagas = dt.Rows(0)("ID")
                    End If
                End If
            End If
        Catch ex As AdicionarCX_RECEBIDASExceptions
            _log = New KeyLog
            Wait.BLL.Wait.Close()

            Dim tipoErro = "Erros AdicionoCX_PAGAS SINC"
            msgLog = "Erro no processo " & vbNewLine & ex.Message & vbNewLine & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Date.Now, vbGeneralDate)
            _log.Log("C:\JOIN\LOG\", msgLog, tipoErro)
            _log = Nothing
        Finally
            ' Runs on success even when the error path was taken earlier, so every successful
            ' insert leaves an audit line.
            If retorno Then
                _log = New KeyLog
                Wait.BLL.Wait.Close()
                ' The audit log name is built from the user code, the user name and today's short
                ' date, so each user gets one log per day.
                Dim ID As String = usuario.CUsuario & "-" & usuario.NUsuario & "-" & PreparaStringNFe(CStr(FormatDateTime(Date.Now, vbShortDate)), True, True)
                msgLog = "Incluiu Contas Pagas pela Operação Documento : " & doc & "|" & Environment.UserName & "|" & FormatDateTime(Date.Now, vbGeneralDate)
                _log.Log("C:\JOIN\LOG\", msgLog, ID)
                _log = Nothing
            End If
            _AdicionarCX_PAGAS = Nothing
            _CX_PAGAS = Nothing
        End Try
        tonomeiodeumaconversacombubble = False
        Return retorno
    End Function

    ''' <summary>
    ''' Builds one column for each public property of T, in the order GetProperties returns them,
    ''' and one row for each item in the order of list. An empty list gives a table with columns but
    ''' no rows.
    ''' </summary>
    Public Shared Function CriarDataTabledeQualquerColecao(Of T)(list As IEnumerable(Of T)) As DataTable
        Dim type As Type = GetType(T)
        Dim properties As System.Reflection.PropertyInfo() = type.GetProperties
        Dim dataTable As New DataTable
        dataTable.TableName = GetType(T).FullName
        For Each info As System.Reflection.PropertyInfo In properties
            ' Nullable properties are unwrapped to their underlying type, because a DataColumn
            ' cannot be typed as Nullable(Of T); e.g. Integer? becomes an Integer column.
            dataTable.Columns.Add(New DataColumn(info.Name, If(Nullable.GetUnderlyingType(info.PropertyType), info.PropertyType)))
        Next

        For Each entity As T In list
            ' The value array is sized to the property count, so each value lines up with the
            ' column added for the same property.
            Dim values As Object() = New Object(properties.Length - 1) {}
            For i As Integer = 0 To properties.Length - 1
                values(i) = properties(i).GetValue(entity)
            Next

            dataTable.Rows.Add(values)
        Next

        Return dataTable
    End Function
End Class
