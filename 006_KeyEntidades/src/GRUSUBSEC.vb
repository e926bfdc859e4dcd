''' <summary>
''' Pairs a name with an integer Id through explicit backing fields. Unlike ES_PRODUTO, nOme starts
''' as Nothing and Id starts as 0.
''' </summary>
Public Class GRUSUBSEC
    Private mnOme As String
    Public Property nOme() As String
        Get
            Return mnOme
        End Get
        Set(ByVal Value As String)
            mnOme = Value
        End Set
    End Property
    Private mid As Integer
    Public Property Id() As Integer
        Get
            Return mid
        End Get
        Set(ByVal Value As Integer)
            mid = Value
        End Set
    End Property
End Class
