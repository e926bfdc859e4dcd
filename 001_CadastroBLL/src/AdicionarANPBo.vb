''' <summary>
''' Passes the two codes to AdicionarANPDao and returns True; a False result or any error is
''' rethrown as AdicionarANPExceptions carrying only the message, and the DAO reference is cleared
''' after each call.
''' </summary>
Public Class AdicionarANPBo
    Private _novoANP As Cadastro.DAL.AdicionarANPDao

    Function AdicionarANP(ByVal CANP As String, ByVal NANP As String) As Boolean
        Try
            _novoANP = New Cadastro.DAL.AdicionarANPDao
            Dim _ret As Boolean
            _ret = _novoANP.AdicionarANP(CANP, NANP)
            If _ret = False Then
                Throw New AdicionarANPExceptions
            End If
            Return _ret
        Catch ex As Exception
            Throw New AdicionarANPExceptions(ex.Message)
        Finally
            _novoANP = Nothing
        End Try
    End Function
End Class
