''' <summary>
''' AlterarTabelaBo could not reach the database to change the table.
''' </summary>
Public Class AlterarTabelaExceptions
    Inherits Exception
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class

''' <summary>
''' AlterarTabelaBo ran the statement and it did not apply (the table stays as it was).
''' </summary>
Public Class AlterarTabelaExceptions2
    Inherits Exception
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class
