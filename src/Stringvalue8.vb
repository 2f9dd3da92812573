''' <summary>
''' Holds one price bar as seven strings: date, open, high, low, close, volume and open interest.
''' The constructor stores each argument in order, and each property reads or replaces one field,
''' with no parsing and no check that high is at least low.
''' </summary>
Public Class Stringvalue8
    ''' <summary>
    ''' All seven arguments are strings, so a caller that reorders them, for example open and close,
    ''' gets no compile error.
    ''' </summary>
    Public Sub New(ByVal mdate As String, ByVal open As String, ByVal high As String, ByVal low As String, ByVal close As String, ByVal volume As String, ByVal ointerest As String)
        _mdate = mdate
        _open = open
        _high = high
        _low = low
        _close = close
        _volume = volume
        _ointerest = ointerest
    End Sub

    Private _mdate As String
    Private _open As String
    Private _high As String
    Private _low As String
    Private _close As String
    Private _volume As String
    Private _ointerest As String

    ''' <summary>
    ''' Named Date_ because Date is a Visual Basic keyword; it returns the text passed in as mdate.
    ''' </summary>
    Public Property Date_() As String
        Get
            Return _mdate
        End Get
        Set(value As String)
            _mdate = value
        End Set
    End Property

    Public Property Open() As String
        Get
            Return _open
        End Get
        Set(value As String)
            _open = value
        End Set
    End Property
    Public Property High() As String
        Get
            Return _high
        End Get
        Set(value As String)
            _high = value
        End Set
    End Property
    Public Property Low() As String
        Get
            Return _low
        End Get
        Set(value As String)
            _low = value
        End Set
    End Property
    Public Property Close() As String
        Get
            Return _close
        End Get
        Set(value As String)
            _close = value
        End Set
    End Property
    Public Property Volume() As String
        Get
            Return _volume
        End Get
        Set(value As String)
            _volume = value
        End Set
    End Property
    Public Property Open_Interest() As String
        Get
            Return _ointerest
        End Get
        Set(value As String)
            _ointerest = value
        End Set
    End Property


End Class
