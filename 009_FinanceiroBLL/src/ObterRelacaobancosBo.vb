' Passes bank-record filters, including a Solar.Core.SolarTextBox_ instance, to
' ObterRelacaobancosDao and returns its DataTable. A Nothing result throws
' ObterRelacaobancosExceptions inside the Try, and the Catch rethrows every failure as
' ObterFinanceirodoDiaExceptions with the message.
Imports System.Data
Imports System.Data.SqlClient
Imports Financeiro.DAL
Public Class ObterRelacaobancosBo

    Private _ObterRelacaobancos As ObterRelacaobancosDao
    Dim bancos As New DataTable

    Public Function ObterRelacaobancos(Optional CBco As Integer = 0, Optional NBco As String = "", Optional NCorrentista As String = "", Optional Agencia As String = "", Optional NConta As String = "", Optional Homologado As Boolean? = Nothing, Optional CCOnta As Integer = 0, Optional txt As Solar.Core.SolarTextBox_ = Nothing) As DataTable

        Try
            _ObterRelacaobancos = New ObterRelacaobancosDao
            ' Homologado is Boolean? defaulting to Nothing, so the DAO can tell "not given" from
            ' False. txt may be Nothing and is forwarded as is.
            bancos = _ObterRelacaobancos.ObterRelacaobancos(CBco, NBco, NCorrentista, Agencia, NConta, Homologado, CCOnta, txt)

            If bancos Is Nothing Then
                Throw New ObterRelacaobancosExceptions()
            End If

            Return bancos

        Catch ex As Exception
            Throw New ObterFinanceirodoDiaExceptions(ex.Message)

        Finally
            _ObterRelacaobancos = Nothing
        End Try

    End Function

End Class
