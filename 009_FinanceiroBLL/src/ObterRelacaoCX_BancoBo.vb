' Forwards all 26 optional filters, in declaration order, to
' ObterRelacaoCX_BancoDao.ObterRelacaoCX_Banco and returns the DataTable it produces. A fresh DAO
' is created on each call and cleared in Finally, and the dadosResultado field keeps the last
' table returned. A Nothing result throws ObterRelacaoCX_BancoExceptions inside the Try. Callers
' therefore receive ObterClientesVencidosExceptions with that message, as they do for any other
' failure.
Imports System.Data
Imports System.Data.SqlClient
Imports Financeiro.DAL

Public Class ObterRelacaoCX_BancoBo

    Private _ObterRelacaoCX_Banco As ObterRelacaoCX_BancoDao
    Dim dadosResultado As New DataTable

    Public Function ObterRelacaoCX_Banco(Optional origem As String = "", Optional CBco As Integer = 0, Optional Doc As String = "", Optional dtInicio As Date? = Nothing, Optional dtFim As Date? = Nothing, Optional porOnde As String = "DVenc", Optional CConta As Integer = 0, Optional NConta As String = "", Optional Natu As String = "", Optional Valor As Double = 0, Optional COrigem As Integer = 0, Optional NOrigem As String = "", Optional CDestino As Integer = 0, Optional NDestino As String = "", Optional OBS As String = "", Optional ID As Integer = 0, Optional JoinCaixa As Boolean = False, Optional statusCX As String = "", Optional CUsuario As Integer = 0, Optional CCX As Integer = 0, Optional NBanco As String = "", Optional tipoDoc As String = "", Optional _chequeEnvcado As String = "", Optional tentarCheque As Boolean = False, Optional aDComp As String = "", Optional aOrdem As String = "") As DataTable


        Try
            _ObterRelacaoCX_Banco = New ObterRelacaoCX_BancoDao
            ' The arguments are positional, so any added or reordered parameter must match the DAO
            ' signature exactly. Many neighbours share a type (String, Integer, Date?), so a swap
            ' would still compile.
            dadosResultado = _ObterRelacaoCX_Banco.ObterRelacaoCX_Banco(origem, CBco, Doc, dtInicio, dtFim, porOnde, CConta, NConta, Natu, Valor, COrigem, NOrigem, CDestino, NDestino, OBS, ID, JoinCaixa, statusCX, CUsuario, CCX, NBanco, tipoDoc, _chequeEnvcado, tentarCheque, aDComp, aOrdem)

            If dadosResultado Is Nothing Then
                Throw New ObterRelacaoCX_BancoExceptions()
            End If

            Return dadosResultado

        Catch ex As Exception
            Throw New ObterClientesVencidosExceptions(ex.Message)

        Finally
            _ObterRelacaoCX_Banco = Nothing
        End Try

    End Function

End Class
