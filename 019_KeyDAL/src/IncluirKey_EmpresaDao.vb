''' <summary>
''' Writes the company that uses the system: a new KEY_EMPRESA row, or with Alterar the row of
''' CEmpr rewritten.
''' </summary>
Public Class IncluirKey_EmpresaDao
    Public Function IncluirKey_Empresa(ByVal CEmpr As Integer, ByVal NEmpr As String, ByVal Fant As String, ByVal [End] As String,
                                       ByVal Bair As String, ByVal Cid As String, ByVal UF As String, ByVal Cep As String,
                                       ByVal Fone As String, ByVal CGC As String, ByVal IE As String, ByVal CCid As String,
                                       ByVal Alterar As Boolean, ByVal CRT As String, ByVal email As String, ByVal CCusto As Integer) As Boolean
        Dim sql As String = "INSERT INTO KEY_EMPRESA (NEmpr, Fant, [End], Bair, Cid, UF, Cep, Fone, CGC, IE, CCid, CRT, email, CCusto, CEmpr) " &
                            "VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p12, @p13, @p14)"
        If Alterar Then
            sql = "UPDATE KEY_EMPRESA SET NEmpr=@p0, Fant=@p1, [End]=@p2, Bair=@p3, Cid=@p4, UF=@p5, Cep=@p6, Fone=@p7, CGC=@p8, " &
                  "IE=@p9, CCid=@p10, CRT=@p11, email=@p12, CCusto=@p13 WHERE CEmpr=@p14"
        End If
        ComandoSimples.Executar(sql, NEmpr, Fant, [End], Bair, Cid, UF, Cep, Fone, CGC, IE, CCid, CRT, email, CCusto, CEmpr)
        Return True
    End Function
End Class
