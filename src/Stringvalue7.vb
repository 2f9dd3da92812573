''' <summary>
''' Pairs a news category with a feed address, both strings stored by the constructor and exposed as
''' read/write properties; the link argument maps to Feed_Address and is not checked or parsed.
''' </summary>
Public Class Stringvalue7
    Public Sub New(ByVal category As String, ByVal link As String)
        _category = category
        _link = link
    End Sub

    Private _category As String
    Private _link As String

    Public Property News_Category() As String
        Get
            Return _category
        End Get
        Set(value As String)
            _category = value
        End Set
    End Property

    Public Property Feed_Address() As String
        Get
            Return _link
        End Get
        Set(ByVal value As String)
            _link = value
        End Set
    End Property

End Class
