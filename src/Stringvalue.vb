''' <summary>
''' Holds one record of a stock that was bought and later sold, as eleven strings covering its
''' identity, purchase details, sale details, holding length, percentage change and profit or loss.
''' The constructor takes every value by position, and each property reads or replaces one backing
''' field. No parsing, validation or arithmetic happens here, so values keep whatever format the
''' caller built.
''' </summary>
Public Class Stringvalue
    ''' <summary>
    ''' Arguments are stored in the order given, and the later ones map to properties with other
    ''' names: stocks to Shares_Sold, days to No_of_Days, change to Percentage_Change and profit to
    ''' Profit_Loss. Swapping two arguments silently swaps what those properties show.
    ''' </summary>
    Public Sub New(ByVal symb As String, ByVal name As String, ByVal purchasedate As String, ByVal purchaseprice As String, ByVal purchasequantity As String, ByVal selldate As String, ByVal sellprice As String, ByVal stocks As String, ByVal days As String, ByVal change As String, ByVal profit As String)
        _symbol = symb
        _name = name
        _purchasedate = purchasedate
        _purchaseprice = purchaseprice
        _purchasequantity = purchasequantity
        _selldate = selldate
        _sellprice = sellprice
        _stocks = stocks
        _days = days
        _change = change
        _profit = profit
    End Sub


    ''' <summary>
    ''' All fields are strings, so numbers and dates must be converted by whoever reads them, and a
    ''' Nothing argument stays Nothing.
    ''' </summary>
    Private _symbol As String
    Private _name As String
    Private _purchasedate As String
    Private _purchaseprice As String
    Private _purchasequantity As String
    Private _selldate As String
    Private _sellprice As String
    Private _stocks As String
    Private _days As String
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
    Public Property Selling_Date() As String
        Get
            Return _selldate
        End Get
        Set(value As String)
            _selldate = value
        End Set
    End Property
    Public Property Selling_Price() As String
        Get
            Return _sellprice
        End Get
        Set(value As String)
            _sellprice = value
        End Set
    End Property
    ''' <summary>
    ''' Reads the _stocks field, which holds the constructor's stocks argument.
    ''' </summary>
    Public Property Shares_Sold() As String
        Get
            Return _stocks
        End Get
        Set(value As String)
            _stocks = value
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
    ''' Holds the change text exactly as passed in; no percent sign or rounding is added here.
    ''' </summary>
    Public Property Percentage_Change() As String
        Get
            Return _change
        End Get
        Set(value As String)
            _change = value
        End Set
    End Property
    Public Property Profit_Loss() As String
        Get
            Return _profit
        End Get
        Set(value As String)
            _profit = value
        End Set
    End Property


End Class
