''' <summary>
''' Holds five string values as a plain data carrier, each exposed through a read-write property
''' over its own private backing field. Setters store the value as given, with no trimming, checks
''' or change tracking, and getters return it unchanged; every field stays Nothing until its
''' property is set.
''' </summary>
Public Class CLI_IBGE
    Private mCUF As String
    Private mNUF As String
    Private mEstado As String
    Private mCCid As String
    Private mNCid As String

    Property CUF As String
        Get
            Return mCUF
        End Get
        Set(ByVal value As String)
            mCUF = value
        End Set
    End Property
    Property NUF As String
        Get
            Return mNUF
        End Get
        Set(ByVal value As String)
            mNUF = value
        End Set
    End Property
    Property Estado As String
        Get
            Return mEstado
        End Get
        Set(ByVal value As String)
            mEstado = value
        End Set
    End Property
    Property CCid As String
        Get
            Return mCCid
        End Get
        Set(ByVal value As String)
            mCCid = value
        End Set
    End Property
    Property NCid As String
        Get
            Return mNCid
        End Get
        Set(ByVal value As String)
            mNCid = value
        End Set
    End Property
End Class
