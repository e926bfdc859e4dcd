Imports Loguin.DAL

''' <summary>
''' The numbers of one kind of fiscal document, kept in a table of their own that the code creates
''' when it is missing: one row a number, Status 0 while the number is free, another status once
''' it is taken (the caller's code).
''' </summary>
Public MustInherit Class NumeradorDao
    Private ReadOnly tabela As String
    ''' <summary>
    ''' The number found by DefinirNumeroSequencia or UltimoNumeradorDisponivel.
    ''' </summary>
    Public ultimoDoc As Integer = 0

    Protected Sub New(tabela As String)
        Me.tabela = tabela
    End Sub

    ''' <summary>
    ''' True when the table is there. When it cannot be read it is created, and False is returned;
    ''' a failure to create it is raised.
    ''' </summary>
    Public Function TabelaExiste() As Boolean
        Try
            ComandoSimples.Consultar("SELECT Count(*) FROM " & tabela)
            Return True
        Catch
        End Try
        CriarTabelaNFe()
        Return False
    End Function

    Public Function CriarTabelaNFe() As Boolean
        ComandoSimples.Executar("CREATE TABLE " & tabela & " (Numero INTEGER, Status INTEGER)")
        Return True
    End Function

    ''' <summary>
    ''' Adds Loops free numbers in a row, starting at apartirdDO, or when that is 0 or less just
    ''' after the highest number stored. Example: with 1 to 10 stored, (5, 0) adds 11 to 15.
    ''' </summary>
    Public Function AdicionaNumeradoresAtabela(Optional Loops As Integer = 10, Optional apartirdDO As Integer = 0) As Boolean
        If apartirdDO <= 0 Then
            DefinirNumeroSequencia()
            apartirdDO = ultimoDoc + 1
        End If
        For n = apartirdDO To apartirdDO + Loops - 1
            ComandoSimples.Executar("INSERT INTO " & tabela & " (Numero, Status) VALUES (@p0, 0)", n)
        Next
        Return True
    End Function

    ''' <summary>
    ''' Sets ultimoDoc to the highest number stored, taken or free (0 when there is none).
    ''' </summary>
    Public Function DefinirNumeroSequencia() As Boolean
        ultimoDoc = Numero("SELECT Max(Numero) FROM " & tabela)
        Return ultimoDoc > 0
    End Function

    Public Function RelacionaTodasNotasFiscais() As DataTable
        Return ComandoSimples.Consultar("SELECT * FROM " & tabela & " ORDER BY Numero")
    End Function

    ''' <summary>
    ''' Sets ultimoDoc to the lowest free number; False, with ultimoDoc 0, when none is free.
    ''' </summary>
    Public Function UltimoNumeradorDisponivel() As Boolean
        ultimoDoc = Numero("SELECT Min(Numero) FROM " & tabela & " WHERE Status = 0")
        Return ultimoDoc > 0
    End Function

    ''' <summary>
    ''' Removes the number from the table; False when it is not there.
    ''' </summary>
    Public Function ExcluirUltimoNumeroNR(numero As String) As Boolean
        Return ComandoSimples.Executar("DELETE FROM " & tabela & " WHERE Numero = @p0", CInt(Val(numero))) > 0
    End Function

    Protected Function ModificarStatus(numero As String, status As Integer) As Boolean
        Return ComandoSimples.Executar("UPDATE " & tabela & " SET Status = @p0 WHERE Numero = @p1", status, CInt(Val(numero))) > 0
    End Function

    ''' <summary>
    ''' The number after the highest one taken, or 1 when none is taken.
    ''' </summary>
    Protected Function ProximoNumero() As Integer
        Return Numero("SELECT Max(Numero) FROM " & tabela & " WHERE Status <> 0") + 1
    End Function

    Private Shared Function Numero(sql As String) As Integer
        Dim valor = ComandoSimples.Consultar(sql).Rows(0)(0)
        Return If(IsDBNull(valor), 0, CInt(valor))
    End Function
End Class
