Imports System.Threading
Imports System.Data.OleDb
Imports System.Xml
Imports System.Drawing.Printing

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
<System.Runtime.InteropServices.ComVisible(True)>
<System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")>
Partial Public Class Form13
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ToolStripButton50 As ToolStripButton
    Friend WithEvents XyChartNETCtl4 As XYChartNet.XYChartNETCtl
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents DataGridView2 As DataGridView
    Friend WithEvents SplitContainer2 As SplitContainer
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents ToolStripButton1 As ToolStripButton
    Friend WithEvents ToolStripButton2 As ToolStripButton
    Friend WithEvents ToolStripComboBox1 As ToolStripComboBox
    Friend WithEvents ToolStripButton3 As ToolStripButton
    Friend WithEvents ToolStripButton4 As ToolStripButton
    Friend WithEvents ToolStripSeparator8 As ToolStripSeparator
    Friend WithEvents ToolStripComboBox2 As ToolStripComboBox
    Friend WithEvents ToolStripButton23 As ToolStripButton
    ''' <summary>
    ''' WebBrowser wraps an ActiveX control and must be used only from the UI thread. The same holds
    ''' for WebBrowser2, WebBrowser3 and WebBrowser4.
    ''' </summary>
    Friend WithEvents WebBrowser1 As WebBrowser
    Friend WithEvents DataGridView1 As DataGridView
    Friend WithEvents XyChartNETCtl As XYChartNet.XYChartNETCtl
    Friend WithEvents SplitContainer6 As SplitContainer
    Friend WithEvents WebBrowser2 As WebBrowser
    Friend WithEvents Panel1 As Panel
    Friend WithEvents ToolStrip2 As ToolStrip
    Friend WithEvents ToolStripButton10 As ToolStripButton
    Friend WithEvents ToolStripButton12 As ToolStripButton
    Friend WithEvents ToolStripButton11 As ToolStripButton
    Friend WithEvents ToolStripButton13 As ToolStripButton
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents ToolStripButton15 As ToolStripButton
    Friend WithEvents ToolStripButton14 As ToolStripButton
    Friend WithEvents ToolStripSeparator7 As ToolStripSeparator
    Friend WithEvents ToolStripTextBox1 As ToolStripTextBox
    Friend WithEvents ToolStripButton5 As ToolStripButton
    Friend WithEvents Panel14 As Panel
    Friend WithEvents ToolStripButton6 As ToolStripButton
    Friend WithEvents ToolStripButton8 As ToolStripButton
    Friend WithEvents ToolStripButton9 As ToolStripButton
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents ToolStripButton45 As ToolStripButton
    Friend WithEvents WebBrowser4 As WebBrowser
    Friend WithEvents BackgroundWorker6 As System.ComponentModel.BackgroundWorker
    Friend WithEvents Button13 As Button
    Friend WithEvents BackgroundWorker7 As System.ComponentModel.BackgroundWorker
    Friend WithEvents BackgroundWorker8 As System.ComponentModel.BackgroundWorker
    Friend WithEvents Timer8 As System.Windows.Forms.Timer
    Friend WithEvents Button14 As Button
    Friend WithEvents BackgroundWorker9 As System.ComponentModel.BackgroundWorker
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents ToolStripButton21 As ToolStripButton
    ''' <summary>
    ''' DirectoryEntry binds to the directory only when its members are first used, and that access
    ''' can throw COMException if the directory cannot be reached. It is IDisposable.
    ''' </summary>
    Friend WithEvents DirectoryEntry1 As System.DirectoryServices.DirectoryEntry
    Friend WithEvents BackgroundWorker10 As System.ComponentModel.BackgroundWorker
    Friend WithEvents FlowLayoutPanel3 As FlowLayoutPanel
    Friend WithEvents Panel15 As Panel
    Friend WithEvents Label3 As Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents CheckBox3 As CheckBox
    Friend WithEvents CheckBox2 As CheckBox
    Friend WithEvents CheckBox1 As CheckBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents TextBox3 As TextBox
    Friend WithEvents CheckBox4 As CheckBox
    Friend WithEvents CheckBox5 As CheckBox
    Friend WithEvents CheckBox6 As CheckBox
    Friend WithEvents Panel16 As Panel
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents TextBox4 As TextBox
    Friend WithEvents CheckBox7 As CheckBox
    Friend WithEvents CheckBox8 As CheckBox
    Friend WithEvents CheckBox9 As CheckBox
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents TextBox5 As TextBox
    Friend WithEvents CheckBox10 As CheckBox
    Friend WithEvents CheckBox11 As CheckBox
    Friend WithEvents CheckBox12 As CheckBox
    Friend WithEvents Panel17 As Panel
    Friend WithEvents CheckBox13 As CheckBox
    Friend WithEvents Timer9 As System.Windows.Forms.Timer
    Friend WithEvents Panel18 As Panel
    Friend WithEvents Label21 As Label
    Friend WithEvents Panel19 As Panel
    Friend WithEvents RadioButton10 As RadioButton
    Friend WithEvents RadioButton9 As RadioButton
    Friend WithEvents RadioButton8 As RadioButton
    Friend WithEvents RadioButton7 As RadioButton
    Friend WithEvents FundamentalAnalysisToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ListOfDataVendorsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ComboBox2 As ComboBox
    Friend WithEvents Label22 As Label
    Friend WithEvents Panel20 As Panel
    Friend WithEvents Timer10 As System.Windows.Forms.Timer
    Friend WithEvents Label23 As Label
    Friend WithEvents CheckBox14 As CheckBox
    Friend WithEvents PictureBox2 As PictureBox
    Friend WithEvents Button15 As Button

    'Start of stock scans
    ''' <summary>
    ''' DataArray is Nothing until it is sized with ReDim or assigned. Visual Basic bounds are
    ''' inclusive on each dimension, so ReDim DataArray(4, 99) gives 5 by 100 elements, 500 in all.
    ''' </summary>
    Private DataArray(,) As Double
    'Portolio 
    'Tradebook
    'Intra day simulation
    ''' <summary>
    ''' String fields start as Nothing. The = operator treats Nothing like a zero-length string, but
    ''' calling a member such as Length or Trim on it throws NullReferenceException.
    ''' </summary>
    Public currentsymbol, currentname As String
    Private iteration As Integer
    Public target As Double
    Private simrun As Integer
    Private target_frank As Double

    ''' <summary>
    ''' These start at 0.0. Double division does not throw, so a ratio taken against a value still
    ''' at zero gives Infinity or NaN. For example, (lclose - pclose) / pclose with both at zero
    ''' yields NaN.
    ''' </summary>
    Private lclose, pclose, lcall As Double

    ''' <summary>
    ''' lastdate holds DateTime.MinValue until assigned, so it compares as earlier than any real
    ''' date.
    ''' </summary>
    Private lastdate As DateTime
    Public filename, exchange As String
    Private ping As String

    Private nextchart As Integer
    Public scaninterval As Integer
    '
    ' Declaring variables for Walkforward
    '
    Private labpchn, labexchn As String
    Public hbar, heloc, hiloc As Integer
    Private lcount, lablast, labopen, labhigh, lablow, labpre, labchn As String
    Private franklin, franklin1, fastoc, slowstoc, rsindex, rsindex1, aroos, aroos1, macdata, macsig As Double
    Private mfindex, mfindex1, prate, prate1, cmflow, cmflow1 As Double
    Public plotsymbol As String
    Private comparesymbol As String
    Public finalclose, firstdate, finaldate, finalfranklin, finalrsi, finalfast As String
    Public finalmacd, finalaroon, finalmfi, finalroc, finalcmf, finalcustom1, finalcustom2 As String
    Public scrolloption As String
    Public brushstart, brushend As Integer
    Public nextsignal As Double
    Public stop_loss As Double
    Public srtype As String
    Public chartcolor As Integer
    Private nod, nodintra As Integer
    Public tabcode As String
    Public jsondata, fulljsondata, supportdata, tradedata, statusdata As String
    ''' <summary>
    ''' These are Object too, so the same run-time resolution applies, and they are Nothing until
    ''' set.
    ''' </summary>
    Public numbase, filter1, filter2, eoddir, realdir As Object

#Region "Declare API Functions"

    '
    ' Get global resolution in Windows API
    '
    Private Declare Function GetActiveWindow Lib "user32" () As IntPtr

    ''' <summary>
    ''' RECT must have the Win32 layout of four 32-bit integers in the order left, top, right,
    ''' bottom, because ByRef hands the API a pointer that it fills in. The result is in screen
    ''' coordinates and includes the window frame. A zero return means the call failed and lpRect
    ''' cannot be relied on. A zero handle causes this, and GetActiveWindow returns one when the
    ''' calling thread has no active window.
    ''' </summary>
    Private Declare Function GetWindowRect Lib "user32" (ByVal hwnd As IntPtr, ByRef lpRect As RECT) As Int32

#End Region

End Class
