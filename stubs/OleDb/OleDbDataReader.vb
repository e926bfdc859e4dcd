' Stands in for System.Data.OleDb.OleDbDataReader: reads the rows of SQLite's reader.
Public Class OleDbDataReader
    Inherits DbDataReader

    Private ReadOnly r As SqliteDataReader
    Private jet As String()

    Friend Sub New(leitor As SqliteDataReader)
        r = leitor
    End Sub

    Public Overrides ReadOnly Property Depth As Integer
        Get
            Return r.Depth
        End Get
    End Property
    Public Overrides ReadOnly Property FieldCount As Integer
        Get
            Return r.FieldCount
        End Get
    End Property
    Public Overrides ReadOnly Property HasRows As Boolean
        Get
            Return r.HasRows
        End Get
    End Property
    Public Overrides ReadOnly Property IsClosed As Boolean
        Get
            Return r.IsClosed
        End Get
    End Property
    Public Overrides ReadOnly Property RecordsAffected As Integer
        Get
            Return r.RecordsAffected
        End Get
    End Property
    Default Public Overrides ReadOnly Property Item(i As Integer) As Object
        Get
            Return r(i)
        End Get
    End Property
    Default Public Overrides ReadOnly Property Item(nome As String) As Object
        Get
            Return r(GetOrdinal(nome))
        End Get
    End Property

    Public Overrides Sub Close()
        r.Close()
    End Sub
    Public Overrides Function Read() As Boolean
        Return r.Read()
    End Function
    Public Overrides Function NextResult() As Boolean
        Return r.NextResult()
    End Function
    Public Overrides Function GetSchemaTable() As DataTable
        Dim t = r.GetSchemaTable()?.Copy()
        ' As with Jet, a table loaded from a query takes no keys or not-null rules from the columns.
        If t IsNot Nothing Then Array.ForEach(Enumerable.Range(0, t.Rows.Count).ToArray(),
            Sub(i)
                t.Rows(i)("ColumnName") = GetName(i)
                t.Rows(i)("AllowDBNull") = True
                t.Rows(i)("IsKey") = False
                t.Rows(i)("IsUnique") = False
            End Sub)
        Return t
    End Function
    Public Overrides Function GetEnumerator() As IEnumerator
        Return r.GetEnumerator()
    End Function
    ' The names Jet gives the columns (see NomesJet).
    Public Overrides Function GetName(i As Integer) As String
        If jet Is Nothing Then jet = NomesJet.Nomes(r.GetSchemaTable())
        Return jet(i)
    End Function
    Public Overrides Function GetOrdinal(nome As String) As Integer
        GetName(0)
        Dim i = Array.FindIndex(jet, Function(n) String.Equals(n, nome, StringComparison.OrdinalIgnoreCase))
        Return If(i >= 0, i, r.GetOrdinal(nome))
    End Function
    Public Overrides Function GetDataTypeName(i As Integer) As String
        Return r.GetDataTypeName(i)
    End Function
    Public Overrides Function GetFieldType(i As Integer) As Type
        Return r.GetFieldType(i)
    End Function
    Public Overrides Function GetValue(i As Integer) As Object
        Return r.GetValue(i)
    End Function
    Public Overrides Function GetValues(valores() As Object) As Integer
        Return r.GetValues(valores)
    End Function
    Public Overrides Function IsDBNull(i As Integer) As Boolean
        Return r.IsDBNull(i)
    End Function
    Public Overrides Function GetBoolean(i As Integer) As Boolean
        Return r.GetBoolean(i)
    End Function
    Public Overrides Function GetByte(i As Integer) As Byte
        Return r.GetByte(i)
    End Function
    Public Overrides Function GetBytes(i As Integer, origem As Long, destino() As Byte, inicio As Integer, tamanho As Integer) As Long
        Return r.GetBytes(i, origem, destino, inicio, tamanho)
    End Function
    Public Overrides Function GetChar(i As Integer) As Char
        Return r.GetChar(i)
    End Function
    Public Overrides Function GetChars(i As Integer, origem As Long, destino() As Char, inicio As Integer, tamanho As Integer) As Long
        Return r.GetChars(i, origem, destino, inicio, tamanho)
    End Function
    Public Overrides Function GetDateTime(i As Integer) As Date
        Return r.GetDateTime(i)
    End Function
    Public Overrides Function GetDecimal(i As Integer) As Decimal
        Return r.GetDecimal(i)
    End Function
    Public Overrides Function GetDouble(i As Integer) As Double
        Return r.GetDouble(i)
    End Function
    Public Overrides Function GetFloat(i As Integer) As Single
        Return r.GetFloat(i)
    End Function
    Public Overrides Function GetGuid(i As Integer) As Guid
        Return r.GetGuid(i)
    End Function
    Public Overrides Function GetInt16(i As Integer) As Short
        Return r.GetInt16(i)
    End Function
    Public Overrides Function GetInt32(i As Integer) As Integer
        Return r.GetInt32(i)
    End Function
    Public Overrides Function GetInt64(i As Integer) As Long
        Return r.GetInt64(i)
    End Function
    Public Overrides Function GetString(i As Integer) As String
        Return r.GetString(i)
    End Function
End Class
