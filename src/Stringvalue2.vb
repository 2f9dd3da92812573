''' <summary>
''' Holds one row for a listed symbol followed from a listing date and price, with the previous
''' close, the latest price, high and low, and today's and overall change, all as strings. Every
''' property is a plain read/write wrapper over one field filled by the constructor, so nothing is
''' computed or checked here.
''' </summary>
Public Class Stringvalue2
    ''' <summary>
    ''' Arguments are positional: priceyesterday feeds Previous_Close, pricetoday Latest_Price,
    ''' highlimit Latest_High, lowlimit Latest_Low, changetoday Latest_Change and totalchange
    ''' Total_Change. Every parameter is a String, so a caller that reorders them gets no compile
    ''' error.
    ''' </summary>
    Public Sub New(ByVal symb As String, ByVal name As String, ByVal adddate As String, ByVal addprice As String, ByVal days As String, ByVal priceyesterday As String, ByVal pricetoday As String, ByVal highlimit As String, ByVal lowlimit As String, ByVal changetoday As String, ByVal totalchange As String)
        _symbol = symb
        _name = name
        _adddate = adddate
        _addprice = addprice
        _days = days
        _priceyesterday = priceyesterday
        _pricetoday = pricetoday
        _highlimit = highlimit
        _lowlimit = lowlimit
        _changetoday = changetoday
        _totalchange = totalchange
    End Sub

    ''' <summary>
    ''' Fields keep the caller's text unchanged, so numeric comparisons, such as high against low,
    ''' have to parse the values first.
    ''' </summary>
    Private _symbol As String
    Private _name As String
    Private _adddate As String
    Private _addprice As String
    Private _days As String
    Private _priceyesterday As String
    Private _pricetoday As String
    Private _highlimit As String
    Private _lowlimit As String
    Private _changetoday As String
    Private _totalchange As String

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

    Public Property Listing_Date() As String
        Get
            Return _adddate
        End Get
        Set(value As String)
            _adddate = value
        End Set
    End Property
    Public Property Listing_Price() As String
        Get
            Return _addprice
        End Get
        Set(value As String)
            _addprice = value
        End Set
    End Property
    Public Property No_of_Days() As String
        Get
            Return _days
        End Get
        Set(value As String)
            _days = value
        End Set
    End Property
    Public Property Previous_Close() As String
        Get
            Return _priceyesterday
        End Get
        Set(value As String)
            _priceyesterday = value
        End Set
    End Property
    Public Property Latest_Price() As String
        Get
            Return _pricetoday
        End Get
        Set(value As String)
            _pricetoday = value
        End Set
    End Property
    ''' <summary>
    ''' No rule ties Latest_High to Latest_Low or Latest_Price; any strings may be stored.
    ''' </summary>
    Public Property Latest_High() As String
        Get
            Return _highlimit
        End Get
        Set(value As String)
            _highlimit = value
        End Set
    End Property
    Public Property Latest_Low() As String
        Get
            Return _lowlimit
        End Get
        Set(value As String)
            _lowlimit = value
        End Set
    End Property
    ''' <summary>
    ''' Latest_Change and Total_Change are separate fields, and setting one leaves the other
    ''' unchanged.
    ''' </summary>
    Public Property Latest_Change() As String
        Get
            Return _changetoday
        End Get
        Set(value As String)
            _changetoday = value
        End Set
    End Property
    Public Property Total_Change() As String
        Get
            Return _totalchange
        End Get
        Set(value As String)
            _totalchange = value
        End Set
    End Property


End Class
