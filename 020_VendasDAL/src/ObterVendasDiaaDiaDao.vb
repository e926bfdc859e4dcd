''' <summary>
''' The sales of the current month, day by day.
''' </summary>
Public Class ObterVendasDiaaDiaDao

    ''' <summary>
    ''' One table: a row a day with sales (VENDA rows of kind VENDA not cancelled) holding DATA,
    ''' QUANT (how many) and TOTAL (sum of VDoc), in date order.
    ''' </summary>
    Public Function ObterVendasDiaaDiaMes() As DataSet
        Dim primeiro = New Date(Today.Year, Today.Month, 1)
        Dim f As New Filtro
        f.Periodo("DEmis", primeiro, primeiro.AddMonths(1).AddDays(-1))
        f.Add("Origem = ? AND Desab = ?", "VENDA", False)
        Dim dados As New DataSet
        dados.Tables.Add(f.Consultar("SELECT DEmis AS DATA, Count(*) AS QUANT, Sum(VDoc) AS TOTAL FROM VENDA", " GROUP BY DEmis ORDER BY DEmis"))
        Return dados
    End Function
End Class
