' Stands in for System.Data.OleDb.OleDbParameter, OleDbParameterCollection and OleDbType. As in
' OLE DB, parameters are bound by position: their names are not matched against the SQL.
Public Enum OleDbType
    [Boolean] = 11
    [Char] = 129
    [Double] = 5
    [Integer] = 3
    VarChar = 200
End Enum

Public Class OleDbParameter
    Public Property ParameterName As String
    Public Property OleDbType As OleDbType
    Public Property Value As Object
    Public Property SourceColumn As String
    Public Property SourceVersion As DataRowVersion = DataRowVersion.Current
    Public Property SourceColumnNullMapping As Boolean
End Class

Public Class OleDbParameterCollection
    Inherits ObjectModel.Collection(Of OleDbParameter)

    Public Overloads Function Add(nome As String, tipo As OleDbType) As OleDbParameter
        Dim p As New OleDbParameter With {.ParameterName = nome, .OleDbType = tipo}
        Add(p)
        Return p
    End Function

    Public Function AddWithValue(nome As String, valor As Object) As OleDbParameter
        Dim p As New OleDbParameter With {.ParameterName = nome, .Value = valor}
        Add(p)
        Return p
    End Function

    Public Overloads Function Contains(nome As String) As Boolean
        Return IndexOf(nome) >= 0
    End Function

    Public Overloads Sub RemoveAt(nome As String)
        RemoveAt(IndexOf(nome))
    End Sub

    Private Overloads Function IndexOf(nome As String) As Integer
        For i = 0 To Count - 1
            If String.Equals(Items(i).ParameterName, nome, StringComparison.OrdinalIgnoreCase) Then Return i
        Next
        Return -1
    End Function
End Class
