' Stands in for System.Data.OleDb.OleDbConnection: the file named by DATA SOURCE= in the Jet
' connection string is opened as a SQLite database.
Public Class OleDbConnection
    Implements IDisposable

    Friend ReadOnly Banco As New SqliteConnection()
    Private _linha As String = ""

    Public Sub New()
    End Sub

    Public Sub New(connectionString As String)
        Me.ConnectionString = connectionString
    End Sub

    Public Property ConnectionString As String
        Get
            Return _linha
        End Get
        Set(value As String)
            _linha = value
            Dim arquivo = ""
            For Each parte In value.Split(";"c)
                Dim par = parte.Split(New Char() {"="c}, 2)
                If par.Length = 2 AndAlso par(0).Trim().Equals("DATA SOURCE", StringComparison.OrdinalIgnoreCase) Then arquivo = par(1).Trim()
            Next
            Banco.ConnectionString = "Data Source=" & arquivo
        End Set
    End Property

    Public ReadOnly Property State As ConnectionState
        Get
            Return Banco.State
        End Get
    End Property

    Public Sub Open()
        JetSql.RegistrarFuncoes()
        Banco.Open()
    End Sub

    Public Sub Close()
        Banco.Close()
    End Sub

    Public Function BeginTransaction(nivel As IsolationLevel) As OleDbTransaction
        Return New OleDbTransaction(Banco.BeginTransaction(nivel))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Banco.Dispose()
    End Sub
End Class
