' Lists CAIXA-type rows still marked Desab False with movement dates before today, grouped per
' cashier, day, Desab and Tipo. Each group carries summed credits, debits and opening balances,
' plus SALDO_FECHAR, the balance to close with. A positive CCx limits the list to one cashier;
' otherwise every cashier is returned.
Imports System.Data.OleDb
Imports System.Data
Imports Loguin.DAL

Public Class VerificaCaixasAbertoUsuarioDao
    Private dt As DataTable
    Private Command As OleDbCommand = New OleDbCommand()
    Private _oledap As OleDbDataAdapter = Nothing

    Public Function VerificaCaixasAbertoUsuarioBo(ByVal CCx As Integer, Optional deHoje As Boolean? = Nothing) As DataTable

        Try
            dt = Nothing
            Command = New OleDbCommand()
            Conexao.Conectar()
            Command.Connection = Conexao.connection

            Dim XS As String = ""

            Dim Str_Dt_ As String = ""
            ' The round trip through the short date string drops the time, so the literal holds
            ' today at midnight.
            Dim data As Date = CDate(FormatDateTime(Date.Now, DateFormat.ShortDate))
            Str_Dt_ = "#" + data.ToString("MM/dd/yyyy") & "#"

            Dim Op_ As String = " < "
            ' Any value of deHoje, including False, switches to <= so that today's own rows are
            ' included. Only Nothing keeps the strict <.
            If deHoje.HasValue Then Op_ = " <= "

            If CCx > 0 Then
                ' SALDO_FECHAR is opening plus credits minus debits, so opening 100, credits 50
                ' and debits 20 give 130. PrimeiroDeId is the Id that Access First picks from the
                ' group.
                XS = "SELECT CX_CAIXA.CCx, CX_CAIXA.DMOv, CX_CAIXA.Desab, Sum(CX_CAIXA.Credito) AS SomaDeCredito, Sum(CX_CAIXA.Debito) AS SomaDeDebito, " &
"  (Sum(CX_CAIXA.SaldoAbertura) +  (Sum(CX_CAIXA.Credito)  - Sum(CX_CAIXA.Debito))) as SALDO_FECHAR, First(CX_CAIXA.Id) AS PrimeiroDeId," &
" (Sum([CX_CAIXA].[SaldoAbertura])) AS SALDO_ABERTURA, CX_CAIXA.Tipo " &
" From CX_CAIXA " &
" Group By CX_CAIXA.CCx, CX_CAIXA.DMOv, CX_CAIXA.Desab, CX_CAIXA.Tipo " &
" HAVING(((CX_CAIXA.CCx) = " & CCx & " ) And ((CX_CAIXA.DMOv) " & Op_ & Str_Dt_ & ") And ((CX_CAIXA.Desab) = False)  AND ((CX_CAIXA.Tipo)='CAIXA'))"
            Else
                XS = "SELECT CX_CAIXA.CCx, CX_CAIXA.DMOv, CX_CAIXA.Desab, Sum(CX_CAIXA.Credito) AS SomaDeCredito, Sum(CX_CAIXA.Debito) AS SomaDeDebito, " &
"  (Sum(CX_CAIXA.SaldoAbertura) +  (Sum(CX_CAIXA.Credito)  - Sum(CX_CAIXA.Debito))) as SALDO_FECHAR, First(CX_CAIXA.Id) AS PrimeiroDeId," &
" (Sum([CX_CAIXA].[SaldoAbertura])) AS SALDO_ABERTURA, CX_CAIXA.Tipo " &
" From CX_CAIXA " &
" Group By CX_CAIXA.CCx, CX_CAIXA.DMOv, CX_CAIXA.Desab, CX_CAIXA.Tipo " &
" HAVING((CX_CAIXA.DMOv) " & Op_ & Str_Dt_ & ") And ((CX_CAIXA.Desab) = False)  AND ((CX_CAIXA.Tipo)='CAIXA')"
            End If

            Command.CommandText = XS
            _oledap = New OleDbDataAdapter(Command)

            dt = New DataTable()
            _oledap.Fill(dt)

            Command.Dispose()

            Return dt

        Catch exp As Exception
            Throw New Exception(exp.Message)

        Finally

            If Not _oledap Is Nothing Then
                _oledap.Dispose()
                _oledap = Nothing
            End If

            If Not Command Is Nothing Then
                Command.Cancel()
                Command.Dispose()
                Command = Nothing
            End If
            Conexao.Desconectar()
        End Try
    End Function

End Class
