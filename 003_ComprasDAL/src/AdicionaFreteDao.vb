''' <summary>
''' Records one freight bill (CONH) of a carrier (CTRANS, NTRANS) against a purchase entry in FRETE.
''' An unset date or FIM is stored as null.
''' </summary>
Public Class AdicionaFreteDao
    Public Function AdicionaFrete(ByVal CONH As String, ByVal CTRANS As String, ByVal ORIGEM2 As String, ByVal NTRANS As String,
                                  ByVal VALOR As Double, ByVal ENTRADA As String, ByVal ORIGEM As String,
                                  ByVal DEMIS As Date?, ByVal DCONV As Date?, ByVal FIM As Integer?) As Boolean
        Loguin.DAL.ComandoSimples.Executar("INSERT INTO FRETE (CONH, CTRANS, ORIGEM2, NTRANS, VALOR, ENTRADA, ORIGEM, DEMIS, DCONV, FIM) " &
                                           "VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9)",
                                           CONH, CTRANS, ORIGEM2, NTRANS, VALOR, ENTRADA, ORIGEM, DEMIS, DCONV, FIM)
        Return True
    End Function
End Class
