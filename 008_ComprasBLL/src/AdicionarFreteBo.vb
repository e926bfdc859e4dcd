' Passes the freight fields straight to a fresh AdicionaFreteDao and returns its result, turning a
' False result into an exception.
Imports Compras.DAL
Public Class AdicionarFreteBo
    Private _Adicionar As AdicionaFreteDao

    Public Function AdicionarFrete(Optional CONH As String = "", Optional CTRANS As String = "", Optional ORIGEM2 As String = "", Optional NTRANS As String = "", Optional VALOR As Double = 0.0, Optional ENTRADA As String = "", Optional ORIGEM As String = "", Optional DEMIS As Date? = Nothing, Optional DCONV As Date? = Nothing, Optional FIM As Integer? = Nothing) As Boolean
        Dim Sucess As Boolean = False
        Try
            _Adicionar = New AdicionaFreteDao
            Sucess = _Adicionar.AdicionaFrete(CONH, CTRANS, ORIGEM2, NTRANS, VALOR, ENTRADA, ORIGEM, DEMIS, DCONV, FIM)
            ' Because of this check, a completed call returns only True.
            If Not Sucess Then
                Throw New Exception
            End If
            Return Sucess
        Catch ex As Exception
            ' Only the message is kept, so the original exception type and stack trace are lost.
            Throw New Exception(ex.Message)
        Finally
            ' Runs on success and failure alike, so no DAO instance is kept between calls.
            _Adicionar = Nothing
        End Try
    End Function
End Class
