''' <summary>
''' Pairs a symbol with a name as two strings; each is set by the constructor and can be read or
''' replaced through its property, with no checks.
''' </summary>
Public Class Stringvalue3
    Public Sub New(ByVal symb As String, ByVal name As String)
        _symbol = symb
        _name = name
    End Sub

    Private _symbol As String
    Private _name As String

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


End Class
