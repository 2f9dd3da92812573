' Holds the state of a Windows Forms window that charts stock data, together with its constructor
' and disposal. The fields cover symbol and name lists, portfolio, buy, sell, watch and news
' collections, and paging counters for records and chart sets. They also hold the selected
' indicators, indicator periods, chart type and flags for drawing tools such as trend, percent and
' stop-loss lines. Many fields are Public, so other code can read or change this state directly.
' The constructor builds the controls, and Dispose releases them.
Imports System.Data.OleDb
Imports System.Threading
Imports System.Xml
Imports System.Security.Permissions
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports Microsoft.Win32
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports Newtonsoft
Imports TradingTools
Imports XYChartNet


Partial Public Class Form13
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Public numdata = 100
    ''' <summary>
    ''' Fields declared with no As clause, such as emax and pstop here, are typed Object, so any
    ''' arithmetic or comparison on them is resolved at run time rather than checked when compiling.
    ''' </summary>
    Dim emax = 75
    Dim pstop = 0

    Public intra = 0
    Dim news = 0
    Dim buystat = 0
    Dim tabletop = 0
    Dim charttop = 0
    Public scantype = 0
    Dim nplot As Integer = 2
    Dim prot As Integer = 0
    ''' <summary>
    ''' These ArrayLists are untyped and start empty, so every item read from them comes back as
    ''' Object and must be converted by the code that uses it.
    ''' </summary>
    Private stockname As New Collections.ArrayList()
    Public stocksymbol As New Collections.ArrayList()
    Public chartrefresh As Boolean = False
    Dim portname As New Collections.ArrayList()
    Dim portsymbol As New Collections.ArrayList()
    Dim buylist As New Collections.ArrayList()
    Dim selllist As New Collections.ArrayList()
    Dim buyname As New Collections.ArrayList()
    Dim buydate As New Collections.ArrayList()
    Dim buyprice As New Collections.ArrayList()
    Dim sellname As New Collections.ArrayList()
    Dim indexsymbol As New Collections.ArrayList()
    Dim intradata As New Collections.ArrayList()
    Dim indexname As New Collections.ArrayList()
    Dim database As New Collections.ArrayList()
    Dim runsim As Integer = 0
    Dim watchsymbol As New Collections.ArrayList()
    Dim watchname As New Collections.ArrayList()
    Dim titlelist As New Collections.ArrayList()
    Dim newsdate As New Collections.ArrayList()
    Dim linklist As New Collections.ArrayList()
    Dim descrip As New Collections.ArrayList()
    Dim smalllist As New Collections.ArrayList()
    Dim peakarray As New Collections.ArrayList()
    Public stepback As Integer = 0
    Public offsetrecords As Integer = 0
    Dim overclocking As Integer = 0
    Dim targets As New Collections.ArrayList
    Dim supresarray As New Collections.ArrayList()
    Public newschannel As New Collections.ArrayList()
    Private tbook As New Collections.ArrayList()
    Dim tname As New Collections.ArrayList()
    Dim eodtointra As New Collections.ArrayList()
    Dim ChartId = 0
    Public setsize As Integer = 6
    Dim newset As Integer = 6
    Public nextset As Integer = 0
    Dim prevset As Integer = 0
    ''' <summary>
    ''' This flag is kept as the text "false" rather than a Boolean, so any test against it is a
    ''' string comparison.
    ''' </summary>
    Public allLines As String = "false"
    Public selchart As Integer = 0
    Dim selectedtab As Integer = 0
    Dim compareperiod As String = "6mo"
    Dim compareselect As Integer = 1
    Public timeinterval As Integer = 1
    Dim splitsearch As Integer = -1
    Dim splitchart As Integer = 0
    Dim splitmessage As Integer = 0
    Public tradetype As Integer = 1
    ''' <summary>
    ''' Each string "0" in the initializer is converted to the Double 0 when the form is built,
    ''' giving four zero entries.
    ''' </summary>
    Dim alertTime() As Double = {"0", "0", "0", "0"}
    Dim alertTimercall As Integer = 0
    Public compare As Integer = 0
    Public ncharts As Integer = -1
    Public autoscan As Boolean = False
    Public rankstocks As Boolean = False
    Public scanlist As Integer = 0
    Public importcsv As Integer = 0
    Public steptime As Double = 0
    Public customindicator As Integer = 0
    Public customindicatorname As String = "Custom Indicator"
    Public nextsignalarray As New Collections.ArrayList()
    Public stoplossarray As New Collections.ArrayList
    Public targetarray As New Collections.ArrayList
    Public nextstartID As Double = 0.0
    Dim franklinrank As New Collections.ArrayList()
    Public totalrecords As Integer = 0
    Public steprecords As Integer = 0
    Public scrollstep = 0
    Public numrecords As Integer = 0
    Public pushend As Integer = 0
    Public loader As Integer = 0
    Public fundamental As Integer = 0
    Public demo As Integer = 0
    Public switch As Integer = 0
    Public firstscroll As Integer = 0
    Public scanperiod As Integer = 0
    Public pdata As String = "Daily"
    Public charttype As String = "Candle"
    ''' <summary>
    ''' These indicator names are held in a fixed order, so code that refers to an indicator by its
    ''' position in this array depends on that order.
    ''' </summary>
    Public indicators() = {"Franklin Oscillator", "RSI - Relative Strength Index", "Franklin Momentum Oscillator", "Custom Indicator", "ADX - Average Directional Index", "Ichimoku Cloud", "MACD - Moving Average Convergence Divergence", "Aroon Oscillator", "MFI - Money Flow Index", "ATR - Average True Range", "Super Trend Indicator", "PROC - Price Rate of Change", "CMF - Chaikin Money Flow", "EMA - Exponential Moving Average", "SMA - Simple Moving Average", "Bollinger Bands"}
    Public indicator0 As Integer = 0
    Public indicator1 As Integer = 0
    Public indicator2 As Integer = 0
    Public emacount As Integer = 0
    Public smacount As Integer = 0
    Public x2color As String = "none"
    Public percent As Integer = 0
    Public percentline As Integer = 0
    Public stplossline As Integer = 0
    Public trendline As Integer = 0
    Public drawcurve As Integer = 0
    Public supportresistance As Integer = 0
    Public supstance As String = ""
    Public buysell As Integer = 0
    Public suplevel As Double = 0
    Public reslevel As Double = 0
    Public tarlevel As Double = 0
    Public brushhigh As Double = 0.00
    Public brushlow As Double = 0.00
    Public splitstart As Integer = 0
    Public spliterror As Integer = 0
    Public LB4cancel As Boolean = False
    Public unevenbars As Integer = 0
    Dim itemcheck As Integer = 0
    Public peakdetect As Double = 0.05
    ''' <summary>
    ''' Default periods for the two EMA lines (12 and 26) and the two SMA lines (5 and 10) start
    ''' here and can be changed at run time.
    ''' </summary>
    Dim emap1 As Integer = 12
    Dim emap2 As Integer = 26
    Dim smap1 As Integer = 5
    Dim smap2 As Integer = 10
    Public MessageNumber As Integer = 0
    Public backtips As Integer = 0
    Dim indicatorselect As Integer = 0
    Public chartdata As New Collections.ArrayList()
    Private timeperiod As Integer = 0
    Public tabselect() As String = {"", "", "", "", "", ""}
    Public baddata As Integer = 0
    ''' <summary>
    ''' One XmlDocument is created with each form instance and reused for the life of the form.
    ''' </summary>
    Dim _xmlDocument As New XmlDocument()
    Dim _metaLib As New MetaLib()
    Dim PrivateFonts As New System.Drawing.Text.PrivateFontCollection()
    ''' <summary>
    ''' The Mutex is Shared, so one instance exists for all Form13 windows and is created when the
    ''' class is first used. It is unnamed, so it only coordinates threads inside this process.
    ''' </summary>
    Private Shared InstanceMutex As New Mutex()

    ''' <summary>
    ''' InitializeComponent must run before any control on the form is touched, because it creates
    ''' and lays out those controls.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes sure the base class still disposes itself even if releasing the
        ' components throws an exception.
        Try
            ' Components are only released when disposing is True, meaning Dispose was called
            ' explicitly rather than from finalization, where managed objects may already be gone.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Passing the same disposing flag lets the base Form apply the same
            ' managed-or-finalizer distinction to its own resources.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
