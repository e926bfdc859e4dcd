Imports Loguin.DAL

''' <summary>
''' Reads the number of the last request stored in SOLICIT.
''' </summary>
Public Class ObterUltimoSolicitDao

    ''' <summary>
    ''' The numeric part of the highest control ("CO000041" gives "41"), or "0" when there is
    ''' none. Controls are zero-filled to one width, so the highest text is the highest number.
    ''' </summary>
    Public Function ObterUltimoSolicit() As String
        Dim tabela = ComandoSimples.Consultar("SELECT Max(Controle) AS Ultimo FROM SOLICIT")
        Dim ultimo = tabela.Rows(0)("Ultimo")
        If IsDBNull(ultimo) Then Return "0"
        Return Val(Mid(ultimo.ToString, 3)).ToString
    End Function
End Class
