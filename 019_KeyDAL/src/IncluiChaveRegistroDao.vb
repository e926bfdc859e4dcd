''' <summary>
''' Stores the registration record the caller hands in (KEY_REG: its fields as the caller encoded
''' them; the key is Senha) and tells whether a key was used already. It makes no key.
''' </summary>
Public Class IncluiChaveRegistroDao
    Public Function IncluirChaveDeRegistroDao(ByVal Ativo As String, ByVal Senha As String, ByVal CClifor As String,
                                              ByVal Dvenc As String, ByVal Dcad As String, ByVal _001 As String) As Boolean
        ComandoSimples.Executar("INSERT INTO KEY_REG (Ativo, Senha, CClifor, DVenc, DCad, [001]) VALUES (@p0, @p1, @p2, @p3, @p4, @p5)",
                                Ativo, Senha, CClifor, Dvenc, Dcad, _001)
        Return True
    End Function

    Public Function VerificaSeaGUIJafoi(ByVal chave As String) As Boolean
        Return ComandoSimples.Consultar("SELECT Senha FROM KEY_REG WHERE Senha=@p0", chave).Rows.Count > 0
    End Function

    ''' <summary>The stored registration records, oldest first.</summary>
    Public Function ObterDadosChave() As DataTable
        Return ComandoSimples.Consultar("SELECT * FROM KEY_REG ORDER BY ID")
    End Function
End Class
