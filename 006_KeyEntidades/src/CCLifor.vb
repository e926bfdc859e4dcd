''' <summary>
''' Wraps an Integer and a Boolean behind properties with explicit backing fields, whose getters and
''' setters pass values through unchanged.
''' </summary>
Public Class CCLifor
    ''' <summary>
    ''' Has no initializer, so it reads as 0 until set.
    ''' </summary>
    Private _idClifor As Integer
    Private _usarLockeBlok As Boolean = False

    Public Property IdClifor() As Integer
        Get
            Return _idClifor
        End Get
        Set(ByVal value As Integer)
            _idClifor = value
        End Set
    End Property

    Public Property usarLockeBlok() As Boolean
        Get
            Return _usarLockeBlok
        End Get
        Set(ByVal value As Boolean)
            _usarLockeBlok = value
        End Set
    End Property
End Class
