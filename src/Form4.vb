Partial Public Class Form4
    Inherits System.Windows.Forms.Form

#Region "Class Members"

    ''' <summary>
    ''' Fields declared without As are typed Object, so arithmetic on them is late-bound.
    ''' </summary>
    Dim emax = 75
    Dim pstop = 0
    Dim intra = 0
    Dim news = 0

    Dim _clientId = 0 'for charts
    Dim buystat = 0
    Dim tabletop = 0
    Public scantype = 0
    Public charttype = 0

    Dim nplot As Integer = 2 'indicator shown in the lower pane
    Dim prot As Integer = 0

    Public stockname As New ArrayList
    Public stocksymbol As New ArrayList

    Dim portname As New ArrayList
    Dim portsymbol As New ArrayList

    Dim buylist As New ArrayList 'stock buy symbol list
    Dim selllist As New ArrayList 'stock sell symbol list
    Dim buyname As New ArrayList 'stock buy symbol name
    Dim buydate As New ArrayList
    Dim buyprice As New ArrayList 'stock buy price
    Dim sellname As New ArrayList
    Dim indexsymbol As New ArrayList 'index symbol list
    Dim indexname As New ArrayList 'index symbol name
    Dim database As New ArrayList 'Database symbol list
    Dim watchsymbol As New ArrayList 'StockWatch symbol list
    Dim watchname As New ArrayList 'StockWatch symbol name
    Dim titlelist As New ArrayList
    Dim newsdate As New ArrayList
    Dim linklist As New ArrayList
    Dim descrip As New ArrayList

    Public newschannel As New ArrayList
    Dim tbook As New ArrayList
    Dim tname As New ArrayList
    Dim intradata As New ArrayList

    Dim _dayCount As Integer = 0

    Public autoscan As Boolean = False
    Public rankstocks As Boolean = False
    Dim franklinrank As New ArrayList
    Dim timeinterval As Integer = 1
    Dim _metaLib As New TradingTools.MetaLib
    Dim _xmlDocument As New System.Xml.XmlDocument
    Dim _privateFonts As New System.Drawing.Text.PrivateFontCollection

    ''' <summary>
    ''' Shared, so every Form4 instance uses this one mutex; it is created without initial
    ''' ownership.
    ''' </summary>
    Shared _navigationMutex As New System.Threading.Mutex

#End Region

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes sure the base form still releases its window even when disposing the
        ' component container throws.
        Try
            ' When disposing is False the call comes from the finalizer, so managed objects such
            ' as the container must not be touched.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
