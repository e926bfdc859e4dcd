' Part of the stand-in for System.Data.OleDb: the Jet functions that the code's SQL calls, as SQLite
' functions (Left as JetLeft: SQLite takes LEFT for LEFT JOIN). As in Jet, a Null argument gives Null.
Friend MustInherit Class FuncaoJet
    Inherits SqliteFunction

    Public Overrides Function Invoke(a() As Object) As Object
        If a.Any(Function(x) IsDBNull(x)) Then Return DBNull.Value
        Return Calcular(a)
    End Function

    Protected MustOverride Function Calcular(a() As Object) As Object
End Class

<SqliteFunction(Name:="YEAR", Arguments:=1, FuncType:=FunctionType.Scalar)>
Friend Class JetYear
    Inherits FuncaoJet
    Protected Overrides Function Calcular(a() As Object) As Object
        Return CDate(a(0)).Year
    End Function
End Class

<SqliteFunction(Name:="MONTH", Arguments:=1, FuncType:=FunctionType.Scalar)>
Friend Class JetMonth
    Inherits FuncaoJet
    Protected Overrides Function Calcular(a() As Object) As Object
        Return CDate(a(0)).Month
    End Function
End Class

<SqliteFunction(Name:="DATEVALUE", Arguments:=1, FuncType:=FunctionType.Scalar)>
Friend Class JetDateValue
    Inherits FuncaoJet
    Protected Overrides Function Calcular(a() As Object) As Object
        Return Texto(CDate(a(0)).Date)
    End Function
End Class

<SqliteFunction(Name:="DATEDIFF", Arguments:=3, FuncType:=FunctionType.Scalar)>
Friend Class JetDateDiff
    Inherits FuncaoJet
    Protected Overrides Function Calcular(a() As Object) As Object
        Return DateDiff(CStr(a(0)), CDate(a(1)), CDate(a(2)))
    End Function
End Class

<SqliteFunction(Name:="NOW", Arguments:=0, FuncType:=FunctionType.Scalar)>
Friend Class JetNow
    Inherits FuncaoJet
    Protected Overrides Function Calcular(a() As Object) As Object
        Return Texto(Date.Now)
    End Function
End Class

<SqliteFunction(Name:="ISDATE", Arguments:=1, FuncType:=FunctionType.Scalar)>
Friend Class JetIsDate
    Inherits SqliteFunction
    Public Overrides Function Invoke(a() As Object) As Object
        Return IsDate(a(0))
    End Function
End Class

<SqliteFunction(Name:="MID", Arguments:=-1, FuncType:=FunctionType.Scalar)>
Friend Class JetMid
    Inherits FuncaoJet
    Protected Overrides Function Calcular(a() As Object) As Object
        Return If(a.Length > 2, Mid(CStr(a(0)), CInt(a(1)), CInt(a(2))), Mid(CStr(a(0)), CInt(a(1))))
    End Function
End Class

<SqliteFunction(Name:="JETLEFT", Arguments:=2, FuncType:=FunctionType.Scalar)>
Friend Class JetLeft
    Inherits FuncaoJet
    Protected Overrides Function Calcular(a() As Object) As Object
        Return Left(CStr(a(0)), CInt(a(1)))
    End Function
End Class

<SqliteFunction(Name:="LEN", Arguments:=1, FuncType:=FunctionType.Scalar)>
Friend Class JetLen
    Inherits FuncaoJet
    Protected Overrides Function Calcular(a() As Object) As Object
        Return Len(CStr(a(0)))
    End Function
End Class

<SqliteFunction(Name:="FORMAT", Arguments:=2, FuncType:=FunctionType.Scalar)>
Friend Class JetFormat
    Inherits FuncaoJet
    Protected Overrides Function Calcular(a() As Object) As Object
        Dim formato = CStr(a(1))
        ' In Jet's date formats mm is the month unless it follows an hour.
        If Not formato.ToLower().Contains("h") Then formato = formato.Replace("mm", "MM")
        Return Format(CDate(a(0)), formato)
    End Function
End Class

<SqliteFunction(Name:="FIRST", Arguments:=1, FuncType:=FunctionType.Aggregate)>
Friend Class JetFirst
    Inherits SqliteFunction
    Public Overrides Sub [Step](a() As Object, passo As Integer, ByRef primeiro As Object)
        If passo = 1 Then primeiro = a(0)
    End Sub
    Public Overrides Function Final(primeiro As Object) As Object
        Return If(primeiro, DBNull.Value)
    End Function
End Class
