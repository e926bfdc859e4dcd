Imports System.Globalization
Imports System.Text.RegularExpressions
Imports Loguin.DAL

''' <summary>
''' Builds the WHERE clause of the lists and deletes written on the finance tables, in the way of
''' the V(n, 1) arrays of the other DAOs: a blank text, a number of zero or less, an unset date or
''' flag adds no criterion. Each "?" of a criterion becomes a parameter of its own (@p0, @p1, …),
''' its value kept in Valores in the order the criteria are, since OLE DB binds by position.
''' </summary>
Friend Class Filtros
    Public ReadOnly Valores As New List(Of Object)
    Private ReadOnly _partes As New List(Of String)

    ReadOnly Property Vazio As Boolean
        Get
            Return _partes.Count = 0
        End Get
    End Property

    ''' <summary>
    ''' Adds condicao as given, its "?" marks bound to argumentos in order.
    ''' </summary>
    Sub Add(condicao As String, ParamArray argumentos() As Object)
        For Each v In argumentos
            Dim i As Integer = condicao.IndexOf("?"c)
            condicao = condicao.Substring(0, i) & "@p" & Valores.Count & condicao.Substring(i + 1)
            Valores.Add(v)
        Next
        _partes.Add(condicao)
    End Sub

    ''' <summary>
    ''' coluna Like %texto% ("contains"), or coluna = texto when exato.
    ''' </summary>
    Sub Contem(coluna As String, texto As String, Optional exato As Boolean = False)
        If texto Is Nothing OrElse texto.Trim = "" Then Return
        If exato Then Add(coluna & " = ?", texto.Trim) Else Add(coluna & " Like ?", "%" & texto.Trim & "%")
    End Sub

    Sub Igual(coluna As String, valor As Object)
        If Val(valor) > 0 Then Add(coluna & " = ?", valor)
    End Sub

    ''' <summary>
    ''' coluna Between the two days, written as Jet date literals; only when both are given.
    ''' </summary>
    Sub Periodo(coluna As String, inicio As Date?, fim As Date?)
        If inicio.HasValue AndAlso fim.HasValue Then Add(coluna & " Between " & DataJet(inicio.Value) & " and " & DataJet(fim.Value))
    End Sub

    Sub Dia(coluna As String, dia As Date?)
        If dia.HasValue Then Add(coluna & " = " & DataJet(dia.Value))
    End Sub

    ''' <summary>
    ''' A tri-state flag: Nothing adds nothing, True adds seSim, False adds seNao.
    ''' </summary>
    Sub SimNao(valor As Boolean?, seSim As String, seNao As String)
        If valor.HasValue Then Add(If(valor.Value, seSim, seNao))
    End Sub

    Function Where() As String
        Return If(Vazio, "", " WHERE " & String.Join(" And ", _partes) & " ")
    End Function

    ''' <summary>
    ''' Jet reads #…# literals month first whatever the locale; the time of day is dropped.
    ''' </summary>
    Shared Function DataJet(d As Date) As String
        Return "#" & d.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture) & "#"
    End Function

    ''' <summary>
    ''' A column name that goes into the SQL text: anything but letters, digits and underscore
    ''' falls back to padrao.
    ''' </summary>
    Shared Function Coluna(nome As String, padrao As String) As String
        Return If(nome IsNot Nothing AndAlso Regex.IsMatch(nome, "^\w+$"), nome, padrao)
    End Function

    ''' <summary>
    ''' The account-group filter of the title lists: CContaAG split by length into CX_CONTA's
    ''' 1-, 2- and 2-character classes ("12345" gives CLASS1 "1", CLASS2 "23", CLASS3 "45"); it
    ''' applies only when no account was given, and lengths other than 1, 3 or 5 add nothing.
    ''' </summary>
    Sub GrupoDeContas(ContaAG As Boolean, CContaAG As String, CConta As Integer, NConta As String)
        If Not ContaAG OrElse CConta <> 0 OrElse NConta.Trim <> "" Then Return
        Dim c As String = CContaAG.Trim
        If c.Length <> 1 AndAlso c.Length <> 3 AndAlso c.Length <> 5 Then Return
        Add("CX_CONTA.CLASS1 = ?", c.Substring(0, 1))
        If c.Length >= 3 Then Add("CX_CONTA.CLASS2 = ?", c.Substring(1, 2))
        If c.Length = 5 Then Add("CX_CONTA.CLASS3 = ?", c.Substring(3, 2))
    End Sub
End Class

''' <summary>
''' The lists, deletes and next-number lookups written here, run through Loguin.DAL's
''' ComandoSimples in the connect, run and release pattern of the other DAOs.
''' </summary>
Friend Module ComandosFinanceiro

    ''' <summary>
    ''' Runs the SELECT that montar returns, after montar has added its criteria to the Filtros
    ''' it is given, and returns the rows read.
    ''' </summary>
    Function Listar(montar As Func(Of Filtros, String)) As DataTable
        Dim f As New Filtros
        Dim sql As String = montar(f)
        Return Consultar(sql, f.Valores.ToArray())
    End Function

    ''' <summary>
    ''' Deletes from tabela, inside a transaction, the rows that the criteria montar adds select.
    ''' With no criterion it throws before deleting, so the table is never emptied.
    ''' </summary>
    Function Excluir(tabela As String, montar As Action(Of Filtros)) As Boolean
        Dim f As New Filtros
        montar(f)
        If f.Vazio Then
            Throw New Exception("Nenhum Valor foi fornecido para que o documento seja DELETADO." & vbNewLine & "Não Iremos Prosseguir com a Exclusão.")
        End If
        Executar("Delete from " & tabela & f.Where(), f.Valores.ToArray())
        Return True
    End Function

    ''' <summary>
    ''' The highest value of coluna plus one, e.g. 41 gives 42; 1 when the table is empty.
    ''' </summary>
    Function ProximoCodigo(tabela As String, coluna As String) As Integer
        Dim dt As DataTable = Listar(Function(f) "SELECT Max(" & coluna & ") AS Ultimo FROM " & tabela)
        If dt.Rows.Count = 0 OrElse IsDBNull(dt.Rows(0)(0)) Then Return 1
        Return CInt(dt.Rows(0)(0)) + 1
    End Function

    ''' <summary>
    ''' The filters the payable list shares with the receivable list (ObterRelacaoContasAReceberDao)
    ''' and the paid and received lists, on table t joined to CX_CONTA and to CLIFOR as C.
    ''' </summary>
    Sub FiltrosDeTitulos(f As Filtros, t As String, CCLifor As Integer, NClifor As String, CConta As Integer, NConta As String, TDoc As String,
                         Vencidas As Boolean?, AVencer As Boolean?, VencemHoje As Boolean?, dInicio As Date?, dTFim As Date?, porOnde As String,
                         Valor As Double, CPFCNPJ As String, IE As String, NNumero As String, ID As Integer, Exceto As String, CCusto As Integer)
        f.Contem(t & ".NClifor", NClifor)
        f.Igual(t & ".CCLifor", CCLifor)
        f.Contem("CX_CONTA.NConta", NConta)
        f.Contem(t & ".TDoc", TDoc)
        f.Igual(t & ".CConta", CConta)
        If Valor > 0 Then f.Add(t & ".Valor = ?", Valor)
        ' As in the receivable list, only the first of the three that is set applies, whatever its
        ' value; AVencer means due tomorrow. The date range is used only when none is set.
        If Vencidas IsNot Nothing Then
            f.Add(t & ".DVenc < " & Filtros.DataJet(Date.Today))
        ElseIf AVencer IsNot Nothing Then
            f.Add(t & ".DVenc = " & Filtros.DataJet(Date.Today.AddDays(1)))
        ElseIf VencemHoje IsNot Nothing Then
            f.Add(t & ".DVenc = " & Filtros.DataJet(Date.Today))
        Else
            f.Periodo(t & "." & Filtros.Coluna(porOnde, "DVenc"), dInicio, dTFim)
        End If
        If CPFCNPJ.Trim <> "" Then
            ' Longer than 12 digits is a CNPJ (C.CGC), otherwise a CPF (C.CPF), zero-filled.
            Dim n As String = Extencoes_Solar.Solar.Extencao.ExtencaoSolar.PreparaStringNFe(CPFCNPJ)
            f.Contem(If(n.Length > 12, "C.CGC", "C.CPF"), n.PadLeft(If(n.Length > 12, 14, 11), "0"c))
        End If
        f.Contem("C.IE", IE)
        f.Contem(t & ".Origem2", NNumero)
        f.Igual(t & ".ID", ID)
        If Exceto.Trim <> "" Then f.Add(t & ".NClifor Not Like ?", "%" & Exceto.Trim & "%")
        f.Igual(t & ".CCusto", CCusto)
    End Sub

End Module
