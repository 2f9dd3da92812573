''' <summary>
''' Holds a news item's publication date and headline as strings behind read/write properties.
''' </summary>
Public Class Stringvalue5
    ''' <summary>
    ''' The Date argument is turned into text by Visual Basic's implicit conversion, which uses the
    ''' current culture's date format.
    ''' </summary>
    Public Sub New(ByVal pubdate As Date, ByVal title As String)
        _pubdate = pubdate
        _title = title
    End Sub

    Private _pubdate As String
    Private _title As String

    Public Property Publication_Date() As String
        Get
            Return _pubdate
        End Get
        Set(value As String)
            _pubdate = value
        End Set
    End Property

    Public Property Headline() As String
        Get
            Return _title
        End Get
        Set(ByVal value As String)
            _title = value
        End Set
    End Property
End Class
