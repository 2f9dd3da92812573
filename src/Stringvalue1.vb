''' <summary>
''' Holds one record of a stock that is still held, as eleven strings covering its identity,
''' purchase details, the latest trade date and price, holding length, two change figures and profit
''' or loss. Like the sold-position record, it only stores constructor arguments and exposes each
''' one through a read/write property, with no conversion or checks.
''' </summary>
Public Class Stringvalue1
    ''' <summary>
    ''' Positional arguments map to properties with other names: lastdate to Last_Trade_Date,
    ''' lastprice to Last_Trade_Price, realchange to Latest_Change and change to Total_Change. The
    ''' two change arguments can be swapped without any error.
    ''' </summary>
    Public Sub New(ByVal symb As String, ByVal name As String, ByVal purchasedate As String, ByVal purchaseprice As String, ByVal purchasequantity As String, ByVal lastdate As String, ByVal lastprice As String, ByVal days As String, ByVal realchange As String, ByVal change As String, ByVal profit As String)
        _symbol = symb
        _name = name
        _purchasedate = purchasedate
        _purchaseprice = purchaseprice
        _purchasequantity = purchasequantity
        _lastdate = lastdate
        _lastprice = lastprice
        _days = days
        _realchange = realchange
        _change = change
        _profit = profit
    End Sub

    ''' <summary>
    ''' Because storage is string-only, callers must parse prices, quantities and days before doing
    ''' arithmetic, and a Nothing argument is kept as it is.
    ''' </summary>
    Private _symbol As String
    Private _name As String
    Private _purchasedate As String
    Private _purchaseprice As String
    Private _purchasequantity As String
    Private _lastdate As String
    Private _lastprice As String
    Private _days As String
    Private _realchange As String
    Private _change As String
    Private _profit As String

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

    Public Property Purchase_Date() As String
        Get
            Return _purchasedate
        End Get
        Set(value As String)
            _purchasedate = value
        End Set
    End Property
    Public Property Purchase_Price() As String
        Get
            Return _purchaseprice
        End Get
        Set(value As String)
            _purchaseprice = value
        End Set
    End Property
    Public Property Purchase_Quantity() As String
        Get
            Return _purchasequantity
        End Get
        Set(value As String)
            _purchasequantity = value
        End Set
    End Property
    Public Property Last_Trade_Date() As String
        Get
            Return _lastdate
        End Get
        Set(value As String)
            _lastdate = value
        End Set
    End Property
    Public Property Last_Trade_Price() As String
        Get
            Return _lastprice
        End Get
        Set(value As String)
            _lastprice = value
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
    ''' <summary>
    ''' Backed by _realchange, which is separate from the _change field behind Total_Change.
    ''' </summary>
    Public Property Latest_Change() As String
        Get
            Return _realchange
        End Get
        Set(value As String)
            _realchange = value
        End Set
    End Property
    ''' <summary>
    ''' Backed by _change, the constructor's tenth argument.
    ''' </summary>
    Public Property Total_Change() As String
        Get
            Return _change
        End Get
        Set(value As String)
            _change = value
        End Set
    End Property
    ''' <summary>
    ''' Profit or loss text is stored as supplied; its sign and format come from the caller.
    ''' </summary>
    Public Property Profit_Loss() As String
        Get
            Return _profit
        End Get
        Set(value As String)
            _profit = value
        End Set
    End Property
End Class
