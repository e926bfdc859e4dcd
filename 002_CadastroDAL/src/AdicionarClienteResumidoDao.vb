''' <summary>
''' Inserts one CLIFOR row with the caller's code. Pessoa is "J" for a legal person, else "F";
''' CCid, the city's IBGE code, goes to NCID.
''' </summary>
Public Class AdicionarClienteResumidoDao
    Public Function AdicionarClienteResumido(ByVal CCliFor As Integer, ByVal NCliFor As String, ByVal IE As String,
                                             ByVal Juridica As Boolean, ByVal CGC As String, ByVal Cep As String,
                                             ByVal Cid As String, ByVal Bair As String, ByVal UF As String,
                                             ByVal CCid As String, ByVal [End] As String, ByVal Email As String,
                                             ByVal Fant As String, ByVal Tipo As String, ByVal Venda As Boolean) As Boolean
        ComandoSimples.Executar("INSERT INTO CLIFOR (CCliFor, NCliFor, IE, Pessoa, CGC, Cep, Cid, Bair, UF, NCID, [End], Email, Fant, Tipo, Venda) " &
                                "VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p12, @p13, @p14)",
                                CCliFor, NCliFor, IE, If(Juridica, "J", "F"), CGC, Cep, Cid, Bair, UF, CCid, [End], Email, Fant, Tipo, Venda)
        Return True
    End Function
End Class
