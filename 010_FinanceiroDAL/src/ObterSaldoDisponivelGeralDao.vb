' Gathers, for one cutoff date passed as text, the figures of a financial dashboard into one
' DataSet: cash box, safe, bank and cheque totals, monthly chart series for the cutoff's year,
' receivables grouped by how long ago they fell due, payables against receivables, movements dated
' after the cutoff and a balance per cash box. ObterSaldoDisponivelGeral opens the shared
' connection of Loguin.DAL.Conexao, then runs one Jet SQL query after another through the same
' command and a fresh adapter, adding each result as the next table and naming it by its index.
' The safe, safe PT and cheque tables each come from two queries, with the second query's sum
' written into placeholder columns of the first. The adapter and command are released and the
' connection closed in Finally, whether the queries succeed or fail.
Imports Solar.Core
Imports System.Data.OleDb
Imports Key.Entidades
Imports Solar
Imports Extencoes_Solar
Imports Extencoes_Solar.Solar.Extencao
Imports Loguin
Imports Loguin.DAL


Public Class ObterSaldoDisponivelGeralDao


    ''' <summary>
    ''' Keeps the last DataSet built; it is assigned only just before the Return.
    ''' </summary>
    Dim Ds As Data.DataSet
    ''' <summary>
    ''' Replaced by a new adapter for every query; Finally disposes the last one and sets the field
    ''' back to Nothing.
    ''' </summary>
    Private _oledap As OleDbDataAdapter = Nothing
    ''' <summary>
    ''' The instance created here is replaced before first use, and after a call the field is
    ''' Nothing, so the method always builds its own command.
    ''' </summary>
    Dim Command As OleDbCommand = New OleDbCommand
    
    ''' <summary>
    ''' AteAData must be text that DateValue and CDate can parse in the current culture, since every
    ''' date filter and the chart year derive from it. A cbco of zero or less means all bank
    ''' accounts; a positive value limits the bank balance and the post-cutoff bank tables to
    ''' CX_BANCO rows whose CBco equals it. Tables are read back by name or by index 0 to 19, so the
    ''' order of the Tables.Add calls below fixes those indices.
    ''' </summary>
    Public Function ObterSaldoDisponivelGeral(ByVal AteAData As String, Optional ByVal cbco As Integer = 0) As DataSet
        'cbco = conta banco
        Try

            Dim D1 As String = ""
            ' Parsing throws here when AteAData is not a date, before any connection is opened.
            Dim Parati As Date = DateValue(AteAData)

            ' Jet reads #...# literals month first, so the date is written in that order whatever
            ' form AteAData had; D1 is the inclusive upper bound of every "up to the cutoff" query
            ' and the exclusive lower bound of the "after the cutoff" ones.
            D1 = "#" & Parati.ToString("MM/dd/yyyy") & "#"


            Dim dsF As New Data.DataSet
            Dim dtR As New Data.DataTable
           
            ' Every query below reuses this one command and changes only CommandText; it is bound
            ' to the shared connection opened next.
            Command = New OleDbCommand

            ' Opens the connection exposed as Loguin.DAL.Conexao.connection; Desconectar in
            ' Finally is called on both success and failure.
            Loguin.DAL.Conexao.Conectar()
            Command.Connection = Loguin.DAL.Conexao.connection

            Dim sqlstatus As String = ""

            ' SaldoCaixa reuses the aliases SomaDeCredito and SomaDeDebito within the same SELECT;
            ' only rows of TIPO 'CAIXA' dated on or before the cutoff count. With no matching rows
            ' the aggregate still returns one row, holding Null sums.
            sqlstatus = "SELECT (Sum(CX_CAIXA.Credito)) AS SomaDeCredito, (Sum(CX_CAIXA.Debito)) AS SomaDeDebito, (SomaDeCredito - SomaDeDebito) as SaldoCaixa  " & _
            "FROM CX_CAIXA where TIPO ='CAIXA'  and DEmis <= " & (D1)

            Command.CommandText = sqlstatus

            ' The adapter runs the command's current CommandText on Fill; since the connection is
            ' already open, Fill leaves it open for the next step.
            _oledap = New OleDbDataAdapter(Command)
            dtR = New DataTable
            _oledap.Fill(dtR)

            dsF.Tables.Add(dtR)
            ' Naming by index 0 holds only because the DataSet starts empty and this is the first
            ' table added.
            dsF.Tables(0).TableName = "CX_CAIXA"

            '==================COFRE==========

            dtR = New DataTable


            ' Credit side of the safe up to the cutoff; SomaDeDebito and SaldoCofre come back as
            ' the text '0.00' and serve as placeholders overwritten below once the debit sum is
            ' known.
            sqlstatus = "SELECT Sum(CX_Cofre.Valor) AS SomaDeCredito,'0.00' as SomaDeDebito, '0.00' as SaldoCofre FROM CX_Cofre WHERE CX_Cofre.DC='C' and Dmov <= " & (D1)

            Command.CommandText = sqlstatus

            _oledap = New OleDbDataAdapter(Command)
            dtR = New DataTable
            _oledap.Fill(dtR)

            '==================SEGUNDO DADOS COFRE ========================
            Dim dtrcofre As New DataTable


            ' Debit side of the safe, read into its own table so its sum can be copied into the
            ' credit table.
            sqlstatus = "SELECT Sum(CX_Cofre.Valor) AS SomaDeDebito  FROM CX_Cofre WHERE CX_Cofre.DC='D' and Dmov <= " & (D1)

            Command.CommandText = sqlstatus

            _oledap = New OleDbDataAdapter(Command)
            dtrcofre = New DataTable
            _oledap.Fill(dtrcofre)
            Dim soma_saldo As Double = 0
            Dim total_credito As Double = 0
            Dim total_debito As Double = 0

            ' Each sum is passed as text through ExtencaoSolar.isNumero and the result kept as a
            ' Double for the balance arithmetic.
            If dtR.Rows.Count > 0 Then
                total_credito = ExtencaoSolar.isNumero(dtR.Rows(0)("SomaDeCredito").ToString)

            End If
            If dtrcofre.Rows.Count > 0 Then
                total_debito = ExtencaoSolar.isNumero(dtrcofre.Rows(0)("SomaDeDebito").ToString)
                ' The balance is computed only when the debit table has a row; credits of 500 and
                ' debits of 200 give 300, stored below as "300.00" by FormatNumber with two
                ' decimals, using the current culture's separators.
                soma_saldo = total_credito - total_debito

            End If

            ' Writes the formatted debit sum and balance into row 0 of the credit table over the
            ' '0.00' placeholders, so CX_COFRE carries credit, debit and balance in one row.
            dtR.Rows(0)("SomaDeDebito") = FormatNumber(total_debito, 2)
            dtR.Rows(0)("SaldoCofre") = FormatNumber(soma_saldo, 2)


            dsF.Tables.Add(dtR)
            dsF.Tables(1).TableName = "CX_COFRE"



            '==================BANCO==========
            dtR = New DataTable


            ' All accounts, counting only rows with a DComp on or before the cutoff; IIF turns a
            ' Null sum into 0, so an account with credits but no debits gets a balance equal to
            ' its credits.
            If cbco <= 0 Then
                sqlstatus = "SELECT Sum(CX_BANCO.Credito) AS SomaDeCredito, Sum(CX_BANCO.Debito) AS SomaDeDebito, (IIF(SomaDeCredito Is Null,0,SomaDeCredito)-IIF(SomaDeDebito Is Null,0,SomaDeDebito)) AS SaldoBanco  FROM CX_BANCO where DComp <= " & (D1) & " and CX_BANCO.DComp Is Not Null "

            Else
                ' The same query narrowed to account cbco, appended as an integer.
                sqlstatus = "SELECT Sum(CX_BANCO.Credito) AS SomaDeCredito, Sum(CX_BANCO.Debito) AS SomaDeDebito, (IIF(SomaDeCredito Is Null,0,SomaDeCredito)-IIF(SomaDeDebito Is Null,0,SomaDeDebito)) AS SaldoBanco  FROM CX_BANCO where DComp <= " & (D1) & " and CX_BANCO.DComp Is Not Null and CX_BANCO.CBco=" & cbco

            End If


            Command.CommandText = sqlstatus

            _oledap = New OleDbDataAdapter(Command)
            dtR = New DataTable
            _oledap.Fill(dtR)

            dsF.Tables.Add(dtR)
            dsF.Tables(2).TableName = "CX_BANCO"

            '==================CHEQUES==========
            dtR = New DataTable


            dtrcofre = New DataTable
            ' Cheques with no DEnv and Desab false are totalled with no date filter;
            ' SomaDeValorPerdido is a '0.00' placeholder filled from the next query.
            sqlstatus = "SELECT Sum(CX_CHEQUE.Valor) AS SomaDeValorTotal, '0.00' as SomaDeValorPerdido  FROM CX_CHEQUE WHERE CX_CHEQUE.DEnv Is Null and Desab=false"

            Command.CommandText = sqlstatus

            _oledap = New OleDbDataAdapter(Command)
            dtR = New DataTable
            _oledap.Fill(dtR)

            dtrcofre = New DataTable
            ' Total of the cheques with no DEnv and Desab true, also regardless of the cutoff.
            sqlstatus = "SELECT Sum(CX_CHEQUE.Valor) AS SomaDeValorPerdido  FROM CX_CHEQUE WHERE CX_CHEQUE.DEnv Is Null and Desab=true"

            Command.CommandText = sqlstatus

            _oledap = New OleDbDataAdapter(Command)
            dtrcofre = New DataTable
            _oledap.Fill(dtrcofre)
            Dim valor_perdido As Double = 0

            If dtrcofre.Rows.Count > 0 Then
                valor_perdido = ExtencaoSolar.isNumero(dtrcofre.Rows(0)("SomaDeValorPerdido").ToString)

            End If
            ' Row 0 of the first cheque table receives the second total with two decimals, so
            ' CX_CHEQUE holds both sums in one row.
            dtR.Rows(0)("SomaDeValorPerdido") = FormatNumber(valor_perdido, 2)

            dsF.Tables.Add(dtR)
            dsF.Tables(3).TableName = "CX_CHEQUE"

            '============================CX_CAIXA GRAFICO==================================================================
            sqlstatus = "SELECT Year(DEmis) AS ANO, Month(DEmis) AS MES, Sum(TUDO.TOTAL_CREDITO) AS SOMA_CREDITO, Sum(TUDO.TOTAL_DEBITO) AS SOMA_DEBITO, (SOMA_CREDITO-SOMA_DEBITO) AS CALCULAR_SALDO  " & _
            "FROM [SELECT TIPO, DEmis, SUM(CX_CAIXA.Credito) + SUM(CX_CAIXA.SaldoAbertura) AS TOTAL_CREDITO , SUM(CX_CAIXA.Debito) + SUM(CX_CAIXA.SaldoTotalEncerramento)  AS TOTAL_DEBITO, " & _
            " ((SUM(CX_CAIXA.Credito)  + SUM(CX_CAIXA.SaldoAbertura)) -  (SUM(CX_CAIXA.Debito) + SUM(CX_CAIXA.SaldoTotalEncerramento))) as CALCULAR_SALDO " & _
            " FROM CX_CAIXA GROUP BY DEmis,TIPO]. AS TUDO " & _
            " GROUP BY TIPO , Year(DEmis), Month(DEmis), Year([DEmis]) " & _
            " HAVING TIPO ='CAIXA' and (((Year([DEmis]))=" & Year(CDate(AteAData.PadRight(4))) & "))"
            ' The inner query adds SaldoAbertura to credits and SaldoTotalEncerramento to debits
            ' per day and TIPO; the outer one sums those per month and keeps TIPO 'CAIXA' in the
            ' year of AteAData, giving at most twelve rows with ANO, MES and the month's balance.
            ' This series is filtered by year only, not by D1, so months after the cutoff are
            ' included.
            Command.CommandText = sqlstatus
            _oledap = New OleDbDataAdapter(Command)
            dtR = New DataTable
            _oledap.Fill(dtR)
            dsF.Tables.Add(dtR)
            dsF.Tables(4).TableName = "CX_CAIXA_GRAFICO"

            '============================CX_COFRE GRAFICO==================================================================
            sqlstatus = "SELECT DC,Year(DMov) AS ANO, Month(DMov) AS MES, Sum(TUDO.TOTAL_CREDITO) AS SOMA_CREDITO, '0.00' AS SOMA_DEBITO, (SOMA_CREDITO-SOMA_DEBITO) AS CALCULAR_SALDO  " & _
            "FROM [SELECT CX_COFRE.DC, DMov, SUM(CX_COFRE.Valor) AS TOTAL_CREDITO , '0.00' AS TOTAL_DEBITO, (SUM(CX_COFRE.Valor) - 0) as CALCULAR_SALDO  " & _
            "FROM CX_COFRE GROUP BY DMov,DC]. AS TUDO " & _
            " GROUP BY DC,Year(DMov), Month(DMov), Year([DMov]) " & _
            " HAVING (((Year([DMov]))=" & Year(CDate(AteAData.PadRight(4))) & ") and DC ='C');  UNION  " & _
            "SELECT DC,Year(DMov) AS ANO, Month(DMov) AS MES,  '0.00' AS SOMA_CREDITO,Sum(TUDO.TOTAL_DEBITO) AS SOMA_DEBITO, (SOMA_DEBITO-SOMA_CREDITO) AS CALCULAR_SALDO  " & _
            "FROM [SELECT CX_COFRE.DC, DMov, '0.00' AS TOTAL_CREDITO, SUM(CX_COFRE.Valor) AS TOTAL_DEBITO, (SUM(CX_COFRE.Valor) - 0) as CALCULAR_SALDO  " & _
            "FROM CX_COFRE GROUP BY DMov,DC]. AS TUDO " & _
            " GROUP BY DC,Year(DMov), Month(DMov), Year([DMov]) " & _
            " HAVING (((Year([DMov]))=" & Year(CDate(AteAData.PadRight(4))) & ") and DC ='D');"

            ' Two SELECTs merged by UNION give one row per month for credits (DC 'C') and one per
            ' month for debits (DC 'D') in the year of AteAData; each row keeps DC so the two
            ' series can be told apart, and the side that does not apply is the text '0.00', so in
            ' debit rows CALCULAR_SALDO is the debit sum minus that zero.
            Command.CommandText = sqlstatus
            _oledap = New OleDbDataAdapter(Command)
            dtR = New DataTable
            _oledap.Fill(dtR)
            dsF.Tables.Add(dtR)
            dsF.Tables(5).TableName = "CX_COFRE_GRAFICO"

            '======CX_BANCOS_GRAFICO==========================================================================================
            sqlstatus = "SELECT Year(DMov) AS ANO, Month(DMov) AS MES, Sum(TUDO.TOTAL_CREDITO) AS SOMA_CREDITO, Sum(TUDO.TOTAL_DEBITO) AS SOMA_DEBITO, (SOMA_CREDITO-SOMA_DEBITO) AS CALCULAR_SALDO  " & _
            "FROM [SELECT  DMov, SUM(CX_BANCO.Credito) AS TOTAL_CREDITO , SUM(CX_BANCO.Debito) AS TOTAL_DEBITO, (SUM(CX_BANCO.Credito) -  SUM(CX_BANCO.Debito) ) as CALCULAR_SALDO  " & _
            "FROM CX_BANCO GROUP BY DMov]. AS TUDO " & _
            " GROUP BY Year(DMov), Month(DMov), Year([DMov]) " & _
            " HAVING (((Year([DMov]))=" & Year(CDate(AteAData.PadRight(4))) & "));"
            ' Monthly bank credits and debits in the year of AteAData, grouped by DMov rather than
            ' the DComp used for the balances, and over all accounts since cbco is not applied
            ' here.
            Command.CommandText = sqlstatus
            _oledap = New OleDbDataAdapter(Command)
            dtR = New DataTable
            _oledap.Fill(dtR)
            dsF.Tables.Add(dtR)
            dsF.Tables(6).TableName = "CX_BANCOS_GRAFICO"
            '========================CAIXA RECEITAS DESPESAS GRAFICO====================================================================
            sqlstatus = "SELECT Year(DMov) AS ANO, Month(DMov) AS MES, Sum(TUDO.TOTAL_CREDITO) AS SOMA_CREDITO, Sum(TUDO.TOTAL_DEBITO) AS SOMA_DEBITO, DC   " & _
            "FROM [SELECT 'C' as DC, DMov, SUM(CX_RECEBIDAS.Recebido) AS TOTAL_CREDITO ,'0.00' AS TOTAL_DEBITO  " & _
            "FROM CX_RECEBIDAS GROUP BY DMov]. AS TUDO  " & _
            " GROUP BY DC, Month(DMov),Year(DMov)  " & _
            "  HAVING Year(DMov)=" & Year(CDate(AteAData.PadRight(4))) & " UNION  " & _
            " SELECT Year(DMov) AS ANO, Month(DMov) AS MES, Sum(TUDO.TOTAL_CREDITO) AS SOMA_CREDITO, Sum(TUDO.TOTAL_DEBITO) AS SOMA_DEBITO, DC   " & _
            "FROM [SELECT 'D' as DC  , DMov, '0.00' AS TOTAL_CREDITO , SUM(CX_PAGAS.pago) AS TOTAL_DEBITO  " & _
            "FROM CX_PAGAS GROUP BY DMov]. AS TUDO  " & _
            " GROUP BY DC, Month(DMov),Year(DMov)  " & _
            "  HAVING Year(DMov)=" & Year(CDate(AteAData.PadRight(4))) & ";"
            ' Monthly amounts received from CX_RECEBIDAS tagged 'C' and paid from CX_PAGAS tagged
            ' 'D', merged by UNION for the year of AteAData; the side that does not apply is the
            ' text '0.00'.
            Command.CommandText = sqlstatus
            _oledap = New OleDbDataAdapter(Command)
            dtR = New DataTable
            _oledap.Fill(dtR)
            dsF.Tables.Add(dtR)
            dsF.Tables(7).TableName = "RECEITAS_DESPESAS_GRAFICO"


            '=============================================================================================================================

            Dim vencimento1a30 As String = ""
            Dim vencimento31a60 As String = ""

            '=================INDICADOR PARA CONTAS A RECEBER=========================================

            '========================30 DIAS=======================================================================
            Dim de30dias As String = DateAdd("d", -30, ExtencaoSolar.PrimeiroDiaMes(CDate(AteAData)))
            ' The date goes through short-date text and is parsed back with DateValue before being
            ' written as a month-first literal; every band bound below takes the same round trip.
            ' This band starts 30 days before the PrimeiroDiaMes value of AteAData.
            de30dias = FormatDateTime(CDate(de30dias), DateFormat.ShortDate)

            Dim datae30 As Date = DateValue(de30dias)

            vencimento1a30 = "#" & datae30.ToString("MM/dd/yyyy") & "#"
            ' The 1 to 30 band ends at the UltimoDiaMes value of AteAData.
            Dim vencimento30Fim As String = ExtencaoSolar.UltimoDiaMes(CDate(AteAData))
            vencimento30Fim = FormatDateTime(CDate(vencimento30Fim), DateFormat.ShortDate)

            Dim datat30 As Date = DateValue(vencimento30Fim)

            vencimento31a60 = "#" & datat30.ToString("MM/dd/yyyy") & "#"

            ' Between includes both ends in Jet, so a DVenc equal to either bound counts in this
            ' band; the first column carries only the band's label text.
            sqlstatus = "SELECT 'De 01 a 30 Dias' as 'De 01 a 30 Dias' , Sum(ARECEBER.Saldo) " & _
            "AS SomaDeSaldo1a30 FROM ARECEBER WHERE ARECEBER.DVenc Between " & vencimento1a30 & " And  " & vencimento31a60 & ""
            Command.CommandText = sqlstatus
            _oledap = New OleDbDataAdapter(Command)
            dtR = New DataTable
            _oledap.Fill(dtR)
            dsF.Tables.Add(dtR)
            dsF.Tables(8).TableName = "INADI_1_A_30"

            '========================31 DIAS=======================================================================
            Dim de31dias As String = DateAdd("d", -60, ExtencaoSolar.PrimeiroDiaMes(CDate(AteAData)))
            ' Together with the upper bounds set later, the bands run -60..-31, -90..-61 and
            ' -120..-91 days from the PrimeiroDiaMes value, each end inclusive, so neighbouring
            ' bands neither overlap nor leave a day out.
            de31dias = FormatDateTime(CDate(de31dias), DateFormat.ShortDate)

            Dim data31 As Date = DateValue(de31dias)

            vencimento1a30 = "#" & data31.ToString("MM/dd/yyyy") & "#"
            ' From this band on, the upper bound is taken 31 days before the PrimeiroDiaMes value
            ' of AteAData, like the band's start.
            vencimento30Fim = DateAdd("d", -31, ExtencaoSolar.PrimeiroDiaMes(CDate(AteAData)))
            vencimento30Fim = FormatDateTime(CDate(vencimento30Fim), DateFormat.ShortDate)
            datat30 = DateValue(vencimento30Fim)
            vencimento31a60 = "#" & datat30.ToString("MM/dd/yyyy") & "#"

            ' A band with no matching receivables still yields one row, with a Null sum.
            sqlstatus = "SELECT 'De 31 a 60 Dias' as 'De 31 a 60 Dias' , Sum(ARECEBER.Saldo) " & _
            "AS SomaDeSaldo31a60 FROM ARECEBER WHERE ARECEBER.DVenc Between " & vencimento1a30 & " And  " & vencimento31a60 & ""
            Command.CommandText = sqlstatus
            _oledap = New OleDbDataAdapter(Command)
            dtR = New DataTable
            _oledap.Fill(dtR)
            dsF.Tables.Add(dtR)
            dsF.Tables(9).TableName = "INADI_31_A_60"
            '========================61 DIAS=======================================================================

            Dim de61dias As String = DateAdd("d", (-90), ExtencaoSolar.PrimeiroDiaMes(CDate(AteAData)))
            ' 90 days back gives the start of the 61 to 90 band.
            de61dias = FormatDateTime(CDate(de61dias), DateFormat.ShortDate)

            Dim data61 As Date = DateValue(de61dias)

            vencimento1a30 = "#" & data61.ToString("MM/dd/yyyy") & "#"
            ' The upper bound follows the same rule as the 31 to 60 band, 61 days back from the
            ' PrimeiroDiaMes value of AteAData.
            vencimento30Fim = DateAdd("d", (-61), ExtencaoSolar.PrimeiroDiaMes(CDate(AteAData)))
            vencimento30Fim = FormatDateTime(CDate(vencimento30Fim), DateFormat.ShortDate)
            datat30 = DateValue(vencimento30Fim)
            vencimento31a60 = "#" & datat30.ToString("MM/dd/yyyy") & "#"

            sqlstatus = "SELECT 'De 61 a 90 Dias' as 'De 61 a 90 Dias' , Sum(ARECEBER.Saldo) " & _
            "AS SomaDeSaldo61a90 FROM ARECEBER WHERE ARECEBER.DVenc Between " & vencimento1a30 & " And  " & vencimento31a60 & ""
            Command.CommandText = sqlstatus
            _oledap = New OleDbDataAdapter(Command)
            dtR = New DataTable
            _oledap.Fill(dtR)
            dsF.Tables.Add(dtR)
            dsF.Tables(10).TableName = "INADI_61_A_90"
            '========================91 DIAS=======================================================================

            Dim de91dias As String = DateAdd("d", -120, ExtencaoSolar.PrimeiroDiaMes(CDate(AteAData)))
            ' 120 days back gives the start of the 91 to 120 band; the same offset sets the limit
            ' of the last band.
            de91dias = FormatDateTime(CDate(de91dias), DateFormat.ShortDate)

            Dim data91 As Date = DateValue(de91dias)

            vencimento1a30 = "#" & data91.ToString("MM/dd/yyyy") & "#"
            ' The upper bound follows the same rule, 91 days back from the PrimeiroDiaMes value of
            ' AteAData.
            vencimento30Fim = DateAdd("d", -91, ExtencaoSolar.PrimeiroDiaMes(CDate(AteAData)))
            vencimento30Fim = FormatDateTime(CDate(vencimento30Fim), DateFormat.ShortDate)
            datat30 = DateValue(vencimento30Fim)
            vencimento31a60 = "#" & datat30.ToString("MM/dd/yyyy") & "#"

            sqlstatus = "SELECT 'De 91 a 120 Dias' as 'De 91 a 120 Dias' , Sum(ARECEBER.Saldo) " & _
            "AS SomaDeSaldo91a120 FROM ARECEBER WHERE ARECEBER.DVenc Between " & vencimento1a30 & " And  " & vencimento31a60 & ""
            Command.CommandText = sqlstatus
            _oledap = New OleDbDataAdapter(Command)
            dtR = New DataTable
            _oledap.Fill(dtR)
            dsF.Tables.Add(dtR)
            dsF.Tables(11).TableName = "INADI_91_A_120"
            '========================ACIMA 120 DIAS=======================================================================
            Dim de30120dias As String = DateAdd("d", -120, ExtencaoSolar.PrimeiroDiaMes(CDate(AteAData)))
            ' This limit equals the start of the 91 to 120 band; since that band includes its
            ' start and this one uses a strict <, a due date exactly 120 days back is counted
            ' once, in the 91 to 120 band.
            de30120dias = FormatDateTime(CDate(de30120dias), DateFormat.ShortDate)

            Dim data30120 As Date = DateValue(de30120dias)

            vencimento1a30 = "#" & data30120.ToString("MM/dd/yyyy") & "#"


            ' Receivables due after the UltimoDiaMes value of AteAData fall into none of the five
            ' band tables.
            sqlstatus = "SELECT 'Acima de 120 Dias' as 'Acima de 120 Dias' , Sum(ARECEBER.Saldo) " & _
            "AS SomaDeSaldoMais120 FROM ARECEBER WHERE ARECEBER.DVenc < " & vencimento1a30 & ""
            Command.CommandText = sqlstatus
            _oledap = New OleDbDataAdapter(Command)
            dtR = New DataTable
            _oledap.Fill(dtR)
            dsF.Tables.Add(dtR)
            dsF.Tables(12).TableName = "INADI_ACIMA_DE_120"
            '=============================FIM CONTAS A RECEBER============================================================================================

            '================================PAGAR X RECEBER=============================================================
            Dim dataAtividadeC As String = ""
            Dim dataVencimentoC As String = AteAData
            ' The cutoff day comes straight from AteAData through the same text round trip and
            ' becomes the "already due" limit.
            dataVencimentoC = FormatDateTime(CDate(dataVencimentoC), DateFormat.ShortDate)
            Dim dataC As Date = DateValue(dataVencimentoC)
            dataAtividadeC = "#" & dataC.ToString("MM/dd/yyyy") & "#"
            ' The first SELECT reads APAGAR and the second ARECEBER; each cross-joins two one-row
            ' totals, so TOTAL is the whole open balance and VENCIDO the part whose DVENC is
            ' before the cutoff day, with the cutoff day itself not counted as overdue. No column
            ' names the source table of a row.
            sqlstatus = "SELECT Sum(T.SALDO) AS TOTAL, Sum(T2.SALDO2) AS VENCIDO " & _
            "FROM [SELECT SUM(APAGAR.SALDO) AS SALDO  FROM APAGAR]. AS T, " & _
            " [SELECT SUM(APAGAR.SALDO) AS SALDO2 FROM APAGAR WHERE APAGAR.DVENC < (" & dataAtividadeC & ")]. AS T2" & _
            " UNION" & _
            " SELECT Sum(T.SALDO) AS TOTAL, Sum(T2.SALDO2) AS VENCIDO " & _
            "FROM [SELECT SUM(ARECEBER.SALDO) AS SALDO  FROM ARECEBER]. AS T, " & _
            " [SELECT SUM(ARECEBER.SALDO) AS SALDO2 FROM ARECEBER WHERE ARECEBER.DVENC < (" & dataAtividadeC & ")]. AS T2;"
            Command.CommandText = sqlstatus
            _oledap = New OleDbDataAdapter(Command)
            dtR = New DataTable
            _oledap.Fill(dtR)
            dsF.Tables.Add(dtR)
            dsF.Tables(13).TableName = "PAGAR_X_ARECEBER"
            '=============================cx banco==========================================================================

            dtR = New DataTable

            If cbco <= 0 Then

                ' Bank debits with DComp strictly after the cutoff, the movements the CX_BANCO
                ' balance leaves out; rows without DComp are excluded here as they are there.
                sqlstatus = "SELECT   Sum(CX_BANCO.Debito) AS SomaDeDebito  FROM CX_BANCO where DComp > " & (D1) & " and CX_BANCO.DComp Is Not Null "

            Else
                sqlstatus = "SELECT   Sum(CX_BANCO.Debito) AS SomaDeDebito  FROM CX_BANCO where CX_BANCO.CBco = " & (cbco) & " and DComp > " & (D1) & " and CX_BANCO.DComp Is Not Null "
            End If


            Command.CommandText = sqlstatus

            _oledap = New OleDbDataAdapter(Command)
            dtR = New DataTable
            _oledap.Fill(dtR)

            dsF.Tables.Add(dtR)
            dsF.Tables(14).TableName = "CX_BANCO_PD"

            '=============================cx banco==========================================================================

            dtR = New DataTable

            If cbco <= 0 Then

                ' Matching bank credits after the cutoff, with the same cbco rule, stored as
                ' CX_BANCO_PC.
                sqlstatus = "SELECT Sum(CX_BANCO.Credito) AS SomaDeCredito   FROM CX_BANCO where DComp > " & (D1) & " and CX_BANCO.DComp Is Not Null "

            Else
                sqlstatus = "SELECT Sum(CX_BANCO.Credito) AS SomaDeCredito   FROM CX_BANCO where CX_BANCO.CBco = " & (cbco) & " and  DComp > " & (D1) & " and CX_BANCO.DComp Is Not Null "

            End If


            Command.CommandText = sqlstatus

            _oledap = New OleDbDataAdapter(Command)
            dtR = New DataTable
            _oledap.Fill(dtR)

            dsF.Tables.Add(dtR)
            dsF.Tables(15).TableName = "CX_BANCO_PC"
            '=============================cx CAIXA DEBITO==========================================================================

            sqlstatus = "SELECT Sum(CX_CAIXA.Debito)  AS SomaDeDebito   FROM CX_CAIXA where TIPO ='CAIXA'  and DEmis > " & (D1)

            ' Cash box debits of TIPO 'CAIXA' dated after D1; with the credits below they cover
            ' what the up-to-cutoff totals of table 0 leave out.
            Command.CommandText = sqlstatus

            _oledap = New OleDbDataAdapter(Command)
            dtR = New DataTable
            _oledap.Fill(dtR)
            dsF.Tables.Add(dtR)
            dsF.Tables(16).TableName = "CX_CAIXA_D"
            '=============================cx CAIXA CREDITO==========================================================================
            sqlstatus = "SELECT  Sum(CX_CAIXA.Credito)  AS SomaDeCredito  FROM CX_CAIXA where TIPO ='CAIXA'  and DEmis > " & (D1)

            Command.CommandText = sqlstatus

            _oledap = New OleDbDataAdapter(Command)
            dtR = New DataTable
            _oledap.Fill(dtR)
            dsF.Tables.Add(dtR)
            dsF.Tables(17).TableName = "CX_CAIXA_C"

            '=============================CX CAIXAS===================================================
            sqlstatus = "SELECT CX_CAIXA.CCx, CLIFOR.NCliFor, Sum(CX_CAIXA.Credito) AS SumCredito, Sum(CX_CAIXA.Debito) AS SumDebito, " & _
             " (SumCredito-SumDebito) AS SaldoCaixa" & _
             " FROM CX_CAIXA LEFT JOIN CLIFOR ON CX_CAIXA.CCx = CLIFOR.CCliFor " & _
             " WHERE  CX_CAIXA.DEmis <= " & (D1) & " And  CX_CAIXA.TIPO ='CAIXA'" & _
             " GROUP BY CX_CAIXA.CCx, CLIFOR.NCliFor "

             
            ' One row per cash box code CCx with credits, debits and their difference up to the
            ' cutoff; the LEFT JOIN keeps codes with no CLIFOR row, leaving NCliFor Null, while
            ' boxes with no movement up to the cutoff do not appear.
            Command.CommandText = sqlstatus

            _oledap = New OleDbDataAdapter(Command)
            dtR = New DataTable
            _oledap.Fill(dtR)
            dsF.Tables.Add(dtR)
            dsF.Tables(18).TableName = "CX_CAIXA_CAIXAS"

            '==================COFRE PT==========
            dtR = New DataTable


            ' Same two-query scheme as the safe totals, limited to rows whose Origem1 starts with
            ' 'PT'.
            sqlstatus = "SELECT Sum(CX_Cofre.Valor) AS SomaDeCredito,'0.00' as SomaDeDebito, '0.00' as SaldoCofre FROM CX_Cofre WHERE LEFT(CX_COFRE.Origem1,2) = 'PT' and CX_Cofre.DC='C' and Dmov <= " & (D1)


            Command.CommandText = sqlstatus

            _oledap = New OleDbDataAdapter(Command)
            dtR = New DataTable
            _oledap.Fill(dtR)

            '==================SEGUNDO DADOS COFRE ========================
            Dim dtrcofre1 As New DataTable


            sqlstatus = "SELECT Sum(CX_Cofre.Valor) AS SomaDeDebito  FROM CX_Cofre WHERE LEFT(CX_COFRE.Origem1,2) = 'PT' and CX_Cofre.DC='D' and Dmov <= " & (D1)

            Command.CommandText = sqlstatus

            _oledap = New OleDbDataAdapter(Command)
            dtrcofre1 = New DataTable
            _oledap.Fill(dtrcofre1)
            Dim soma_saldo1 As Double = 0
            Dim total_credito1 As Double = 0
            Dim total_debito1 As Double = 0

            If dtR.Rows.Count > 0 Then
                total_credito1 = ExtencaoSolar.isNumero(dtR.Rows(0)("SomaDeCredito").ToString)

            End If
            If dtrcofre1.Rows.Count > 0 Then
                total_debito1 = ExtencaoSolar.isNumero(dtrcofre1.Rows(0)("SomaDeDebito").ToString)
                soma_saldo = total_credito1 - total_debito1

            End If

            ' As with the full safe, the formatted debit sum and balance replace the '0.00'
            ' placeholders of row 0 of the credit table before it is added as CX_COFRE_PT at index
            ' 19.
            dtR.Rows(0)("SomaDeDebito") = FormatNumber(total_debito1, 2)
            dtR.Rows(0)("SaldoCofre") = FormatNumber(soma_saldo, 2)


            dsF.Tables.Add(dtR)
            dsF.Tables(19).TableName = "CX_COFRE_PT"
          
            Command.Dispose()
            ' Ds refers to the same DataSet that is returned.
            Ds = dsF

            Return Ds


        Catch ex As Exception
            ' Any failure, from date parsing to a query error, reaches the caller as a plain
            ' Exception carrying only the original message; the partly filled DataSet is dropped.
            Throw New Exception(ex.Message)
        Finally
            ' Runs on both paths, so the adapter and command of the last step are released even
            ' when a query fails midway.
            If (_oledap IsNot Nothing) Then
                _oledap.Dispose()
                _oledap = Nothing
            End If
            If (Command IsNot Nothing) Then
                Command.Cancel()
                Command.Dispose()
                Command = Nothing
            End If
            ' Called even when Conectar itself threw, since the connect call sits inside the Try.
            Loguin.DAL.Conexao.Desconectar()
        End Try

    End Function

End Class
