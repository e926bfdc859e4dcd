' Stands in for System.Data.OleDb.OleDbTransaction: a SQLite transaction.
Public Class OleDbTransaction
    Implements IDisposable

    Friend ReadOnly Banco As SqliteTransaction

    Friend Sub New(transacao As SqliteTransaction)
        Banco = transacao
    End Sub

    Public Sub Commit()
        Banco.Commit()
    End Sub

    Public Sub Rollback()
        Banco.Rollback()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Banco.Dispose()
    End Sub
End Class
