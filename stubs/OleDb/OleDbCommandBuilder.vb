' Stands in for System.Data.OleDb.OleDbCommandBuilder. The code makes it without a DataAdapter, and
' then, like the real one, it cannot build a command.
Public Class OleDbCommandBuilder
    Public Function GetInsertCommand() As OleDbCommand
        Throw New InvalidOperationException("The DataAdapter property has not been set.")
    End Function

    Public Function GetUpdateCommand() As OleDbCommand
        Throw New InvalidOperationException("The DataAdapter property has not been set.")
    End Function
End Class
