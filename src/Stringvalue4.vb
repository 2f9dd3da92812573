''' <summary>
''' Describes a listed symbol by four strings: its symbol, name, exchange and type. Each is stored
''' as passed and exposed through a read/write property with no validation.
''' </summary>
Public Class Stringvalue4
    ''' <summary>
    ''' Arguments are positional and all strings, so a caller can swap exchange and type without any
    ''' error.
    ''' </summary>
    Public Sub New(ByVal symb As String, ByVal name As String, ByVal exchange As String, ByVal type As String)
        _symbol = symb
        _name = name
        _exchange = exchange
        _type = type
    End Sub

    Private _symbol As String
    Private _name As String
    Private _exchange As String
    Private _type As String

    Public Property Symbol() As String
        Get
            Return _symbol
        End Get
        Set(value As String)
            _symbol = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property

    Public Property Exchange() As String
        Get
            Return _exchange
        End Get
        Set(value As String)
            _exchange = value
        End Set
    End Property

    Public Property Type() As String
        Get
            Return _type
        End Get
        Set(value As String)
            _type = value
        End Set
    End Property
End Class
