Imports System.IO
Imports Xunit

' The data-access classes share one connection (Loguin.DAL.Conexao) and one connection string, so
' test classes run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A fresh database made from schema/BANCO.sql for one test class (use as IClassFixture), with
''' Loguin.DAL pointed at it the way the program does.
''' </summary>
Public Class BancoDeTeste
    Implements IDisposable

    Public ReadOnly Arquivo As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".mdb")

    Public Sub New()
        CriarBanco.CriarBanco.Criar(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "BANCO.sql"), Arquivo)
        Call New StringDeConecao.LinhaDeConexao().ConnectionString("PROVIDER=MICROSOFT.JET.OLEDB.4.0;DATA SOURCE=" & Arquivo)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(Arquivo)
    End Sub
End Class

''' <summary>Reads and writes the test database through Loguin.DAL's shared statement runner.</summary>
Public Module SqlDeTeste
    Public Function Ler(sql As String) As DataTable
        Return Loguin.DAL.ComandoSimples.Consultar(sql)
    End Function

    Public Sub Gravar(ParamArray sql() As String)
        For Each s In sql
            Loguin.DAL.ComandoSimples.Executar(s)
        Next
    End Sub
End Module
