' Runs the main window of a stock charting and simulation program. Loading sets up the charts,
' toolbars and lists, reads the default symbol from index.xml and the simulation limits from
' settings.xml, then starts Timer6. Timer6 first fires after 25 seconds, when it can offer a stock
' scan to trial users, and after that every ten minutes, when it hands a trial or license check to
' BackgroundWorker3. That check ends the program when it fails twice in a row, when the license
' file is absent or when it throws. Shown opens Form2 if index.xml has no default entry, and
' closing can write the buy lists back to buylist.xml.
Imports System.Net.Mail
Imports System.Security.Permissions
Imports System.Threading
Imports Newtonsoft.Json.Linq
Imports System.IO
Imports System.Xml
Imports System.Reflection
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports XYChartNET

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Shared _navigationMutex As New Mutex
    Public numdata = 100
    Dim emax = 75
    Dim pstop = 0
    Dim intra = 0
    Dim news = 0
    ''' <summary>
    ''' When this is 1, closing the form asks whether to save the buy list; at any other value the
    ''' form closes without asking.
    ''' </summary>
    Dim buystat = 0
    Dim tabletop = 0
    Dim nplot As Integer = 2
    Dim prot As Integer = 0
    Dim stockname As New ArrayList
    Public stocksymbol As New ArrayList
    Dim portname As New ArrayList
    Dim portsymbol As New ArrayList
    ''' <summary>
    ''' buylist, buyname, buydate and buyprice are read at the same index when the buy list is
    ''' saved, so an entry needs a value in each of the four lists.
    ''' </summary>
    Dim buylist As New ArrayList
    Dim selllist As New ArrayList
    Dim buyname As New ArrayList
    Dim buydate As New ArrayList
    Dim buyprice As New ArrayList
    Dim sellname As New ArrayList
    Dim indexsymbol As New ArrayList
    Dim intradata As New ArrayList
    Dim indexname As New ArrayList
    Dim database As New ArrayList
    Public currentsymbol As String
    Public currentname As String
    Dim watchsymbol As New ArrayList
    Dim watchname As New ArrayList
    Dim titlelist As New ArrayList
    Dim newsdate As New ArrayList
    Dim linklist As New ArrayList
    Dim descrip As New ArrayList
    Public newschannel As New ArrayList
    Dim tbook As New ArrayList
    Dim tname As New ArrayList
    Dim eodtointra As New ArrayList
    ''' <summary>
    ''' Counts Timer6 ticks. Load sets it to 1, so the first tick makes it 2 and every later tick
    ''' goes above 2.
    ''' </summary>
    Dim _timerTicks = 0
    Dim timeinterval As Integer = 1
    Public rankstocks As Boolean = False
    Dim franklinrank As New ArrayList
    Dim _dayCount As Integer
    ''' <summary>
    ''' One document is reused for index.xml, settings.xml and buylist.xml. Each Load replaces what
    ''' was read before, so a value needed later must be copied out before the next file is loaded.
    ''' </summary>
    Dim _xmlDocument As New XmlDocument
    Dim _privateFonts As New System.Drawing.Text.PrivateFontCollection()

    Friend WithEvents ToolStrip2 As System.Windows.Forms.ToolStrip
    Friend WithEvents SplitContainer3 As System.Windows.Forms.SplitContainer
    Friend WithEvents BackgroundWorker3 As System.ComponentModel.BackgroundWorker

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ichart.period = 850
            numbase = 0
            createlist()
            ' The form stays hidden while its controls are configured and is made visible again
            ' once the context menu and splitters are set.
            Me.Visible = False
            WebBrowser1.ObjectForScripting = Me
            Me.WindowState = FormWindowState.Maximized
            If verify.active = 1 Then
                ToolStripStatusLabel1.Text = My.Application.Info.ProductName & " v" & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor
            Else
                ToolStripStatusLabel1.Text = My.Application.Info.ProductName & " v" & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & " Trial"
            End If
            XyChartNETCtl.XAxis(0).Scale.Label = " "
            XyChartNETCtl.Refresh()
            ToolStripProgressBar1.Visible = False
            ToolStripProgressBar2.Visible = False
            LinkLabel5.LinkBehavior = LinkBehavior.NeverUnderline
            plotsetup()
            ListBox5.Visible = True
            ListBox6.Visible = True
            ' Only items 1, 2, 3, 5 and 6 of the context menu are disabled at start; items 0 and 4
            ' keep their designer state.
            ContextMenuStrip1.Items.Item(1).Enabled = False
            ContextMenuStrip1.Items.Item(2).Enabled = False
            ContextMenuStrip1.Items.Item(3).Enabled = False
            ContextMenuStrip1.Items.Item(5).Enabled = False
            ContextMenuStrip1.Items.Item(6).Enabled = False
            DataGridView1.SendToBack()
            SplitContainer1.SendToBack()
            SplitContainer3.SendToBack()
            Me.Visible = True
            Me.Text = "LorveRio Basic"
            ToolStrip2.BackColor = Color.FromArgb(211, 211, 211)
            ToolStrip3.BackColor = Color.FromArgb(211, 211, 211)
            ToolStrip4.BackColor = Color.FromArgb(211, 211, 211)
            ToolStrip5.BackColor = Color.FromArgb(211, 211, 211)
            ToolStrip6.BackColor = Color.FromArgb(211, 211, 211)
            ToolStrip7.BackColor = Color.FromArgb(211, 211, 211)
            ToolStrip8.BackColor = Color.FromArgb(211, 211, 211)
            ToolStrip9.BackColor = Color.FromArgb(211, 211, 211)
            ToolStrip10.BackColor = Color.FromArgb(211, 211, 211)
            ToolStrip11.BackColor = Color.FromArgb(211, 211, 211)
            ToolStrip12.BackColor = Color.FromArgb(211, 211, 211)

            ToolStripStatusLabel2.Text = "Last update " & Now.ToLocalTime
            listlabels()
            ' The progress bar was hidden above, so the second branch is taken: a client width of
            ' 1200 gives 1200 / 2 + 150 = 750 pixels for the label.
            ToolStripStatusLabel1.Width = If(ToolStripProgressBar1.Visible = True, (Me.ClientRectangle.Width - ToolStripProgressBar1.Width) / 2 + 50, Me.ClientRectangle.Width / 2 + 150)
            ' A missing or unreadable font file is ignored, and loading goes on without the font.
            If ichart.havewings = 0 Then
                Try
                    _privateFonts.AddFontFile("Wingdings 3.ttf")
                Catch ex As Exception
                End Try
            End If
            _dayCount = 120
            _xmlDocument.Load("index.xml")
            ' The first DEFAULT element supplies the starting symbol and name. Without one, the
            ' first entries of indexsymbol and indexname are used.
            Dim nl As XmlNodeList = _xmlDocument.GetElementsByTagName("DEFAULT")
            If nl.Count > 0 Then
                Dim defn As XmlNode = nl(0)
                currentsymbol = defn("symbol").InnerText
                currentname = defn("name").InnerText
            Else
                currentsymbol = indexsymbol(0)
                currentname = indexname(0)
            End If
            ' Only the display name is replaced here; currentsymbol keeps the value chosen above.
            If (ichart.noYahoodata) Then
                currentname = "S&P 500"
            End If
            _xmlDocument.Load("settings.xml")
            Dim snl As XmlNodeList
            snl = _xmlDocument.SelectNodes("settings/Simulation")
            Dim snlc As Integer
            snlc = snl.Count
            ' Exactly one Simulation node supplies both iteration limits. With none, the limits
            ' are 70 and 35, and with two or more nodes the TradingSimulator values are left
            ' untouched.
            If snlc = 1 Then
                For Each item As XmlNode In snl
                    TradingSimulator.max_eod_iterations = item("eod").InnerText
                    TradingSimulator.max_intra_iterations = item("intraday").InnerText
                Next
            ElseIf snlc = 0 Then
                TradingSimulator.max_eod_iterations = 70
                TradingSimulator.max_intra_iterations = 35
            End If
            chartlabel(0)
            plotquick(nplot, 125, 0)
            ListBox4.SelectedIndex = 0
            ToolStripTextBox1.ForeColor = Color.LightGray
            ToolStripTextBox2.ForeColor = Color.LightGray
            ToolStripTextBox3.ForeColor = Color.LightGray
            ToolStripTextBox4.ForeColor = Color.LightGray
            ToolStripTextBox5.ForeColor = Color.LightGray
            ToolStripTextBox1.Text = "Type stock name"
            ToolStripTextBox2.Text = "Type stock name"
            ToolStripTextBox3.Text = "Type stock name"
            ToolStripTextBox4.Text = "Type stock name"
            ToolStripTextBox5.Text = "Type stock name"
            ' Timer6 starts with a 25 second interval. The first tick raises it to ten minutes, so
            ' only the first tick comes early.
            _timerTicks = 1
            Timer6.Enabled = True
            Timer6.Interval = 25000
        Catch ex As Exception
            MsgBox("Error loading this application", MsgBoxStyle.Critical)
            End
        End Try
    End Sub
    Private Sub Form1_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        Try
            ' index.xml is loaded again because Load later reused the document for settings.xml.
            ' With no DEFAULT element, Form2 opens on its fifth tab (index 4). Errors here are
            ' ignored.
            _xmlDocument.Load("index.xml")
            Dim nl As XmlNodeList = _xmlDocument.GetElementsByTagName("DEFAULT")
            If nl.Count = 0 Then
                Form2.Show()
                Form2.TabControl1.SelectTab(4)
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub Form1_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If buystat = 1 Then
                Dim notice As MsgBoxResult = MsgBox("Do you wish to save the buy list?", MsgBoxStyle.YesNo)
                If notice = MsgBoxResult.No Then
                    ' Answering No leaves the handler at once, so the form closes without saving
                    ' and the Form12 step below is skipped.
                    Exit Sub
                ElseIf notice = MsgBoxResult.Yes Then
                    _xmlDocument.Load("buylist.xml")
                    ' Every element named database(numbase) is removed, last first, so the list
                    ' is rewritten rather than merged.
                    Dim root As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
                    Dim nrcount As Integer = root.Count
                    While nrcount > 0
                        Dim nodeitem As XmlNode = root.Item(nrcount - 1)
                        nodeitem.ParentNode.RemoveChild(nodeitem)
                        nrcount = nrcount - 1
                    End While
                    For i As Integer = 0 To buylist.Count - 1
                        ' The ampersand is escaped in place, so buylist and buyname keep the
                        ' escaped text after saving. Unescaped, an ampersand would make the
                        ' InnerXml assignment below fail.
                        buylist(i) = buylist(i).Replace("&", "&amp;")
                        buyname(i) = buyname(i).Replace("&", "&amp;")
                        ' The entry is built as raw XML text. The file is saved once every entry
                        ' is appended, so a failure leaves the old buy list in the file.
                        Dim xml As String = "<" & database(numbase) & ">" & vbCrLf & vbTab & "<symbol>" & buylist(i) & "</symbol>" & vbCrLf & vbTab & "<name>" & buyname(i) & "</name>" & vbCrLf & vbTab & "<date>" & buydate(i) & "</date>" & vbCrLf & vbTab & "<price>" & buyprice(i) & "</price>" & vbCrLf & vbTab & "  </" & database(numbase) & ">"
                        Dim xmlDF As XmlDocumentFragment = _xmlDocument.CreateDocumentFragment()
                        xmlDF.InnerXml = xml
                        Dim root1 As XmlNode = _xmlDocument.DocumentElement
                        root1.AppendChild(xmlDF)
                    Next
                    _xmlDocument.Save("buylist.xml")
                    MsgBox("The buylist has been saved. You can view its status later.", MsgBoxStyle.Information)
                End If
            End If
            ' Form12 is closed along with the main window. Any error from that step is ignored and
            ' closing continues.
            Try
                If Form12.Enabled Then
                    Form12.Close()
                End If
            Catch ex As Exception
            End Try
        Catch ex As Exception
            MsgBox("Unable to save the data to file")
            Exit Sub
        End Try
    End Sub
    Private Sub Timer6_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer6.Tick
        Try
            ' Setting the interval on every tick keeps the timer at ten minutes after the first 25
            ' second wait.
            Timer6.Interval = 600000
            _timerTicks = _timerTicks + 1
            ' Only the second tick, the first one to fire, can offer the scan, and only when
            ' verify.active is 0 and more than 8 trial units remain. On that tick the license
            ' check is not started, even when verify.active is not 0.
            If _timerTicks = 2 And verify.active = 0 Then
                If verify.trialremaining > 8 Then
                    Dim notice As MsgBoxResult = MsgBox("Would you like to scan and rank the stocks based on its performance?", MsgBoxStyle.YesNo, "Stock filter")
                    If notice = MsgBoxResult.No Then
                        Exit Sub
                    ElseIf notice = MsgBoxResult.Yes Then
                        ' The checkme values and rankstocks are set before scannersetup starts, so
                        ' the scan runs with trend 1, strength 8 and 3 days.
                        checkme.trend = 1
                        checkme.strength = 8
                        checkme.ndays = 3
                        rankstocks = True
                        Dim go = scannersetup(2, 0)
                        Dim answer As MsgBoxResult = MsgBox("Stock filter has started. It may take a few minutes to complete." & vbNewLine & vbNewLine & "In the meantime, would you like to watch a video tutorial on LorveRio?", MsgBoxStyle.YesNo, "Video tutorial")
                        If answer = MsgBoxResult.No Then
                            Exit Sub
                        ElseIf answer = MsgBoxResult.Yes Then
                            Process.Start("https://video.example/tutorial")
                        End If
                    End If
                End If
            ElseIf _timerTicks > 2 Then
                ' From the third tick on, a license check starts every ten minutes unless the
                ' previous one is still running.
                If BackgroundWorker3.IsBusy = False Then
                    BackgroundWorker3.RunWorkerAsync()
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub BackgroundWorker3_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker3.DoWork
        Try
            ' The license file has to exist at all; without it the program ends even during a
            ' trial.
            If File.Exists(verify.licfile) Then
                Dim snlk As String
                Dim x = verify.ReadfromConfig
                Dim i = 0
                ' The config text is a ";" separated list in which the value follows its key. For
                ' "a;serial;X;b" the token "serial" sits at index 1, so snlk becomes element 2,
                ' "X".
                For Each token In x.Split(";")
                    If token = "serial" Then
                        snlk = x.Split(";")(i + 1)
                        Exit For
                    End If
                    i += 1
                Next
                ' A missing or empty serial value sends the check down the trial path; any other
                ' value is checked as a license.
                If snlk = "" Then
                    Dim gettrialpurchase = verify.trial(verify.trialperiod, 10, 0, 0)
                    ' A Nothing result becomes a default KeyValuePair whose Key is 0, so it counts
                    ' as a failed check.
                    Dim trialpurchase = If(gettrialpurchase Is Nothing, Nothing, CType(gettrialpurchase, KeyValuePair(Of Integer, Integer)))
                    If trialpurchase.Key = 0 Then
                        ' A failed first trial check is retried with the last argument set to 1.
                        ' The program stops only when both calls return Key 0.
                        Dim gettrialpurchase2 = verify.trial(verify.trialperiod, 10, 0, 1)
                        Dim trialpurchase2 = If(gettrialpurchase2 Is Nothing, Nothing, CType(gettrialpurchase2, KeyValuePair(Of Integer, Integer)))
                        If trialpurchase2.Key = 0 Then
                            ' All seven timers are turned off before the message so that none of
                            ' them fires while the dialog waits and End runs.
                            Timer1.Enabled = False
                            Timer2.Enabled = False
                            Timer3.Enabled = False
                            Timer4.Enabled = False
                            Timer5.Enabled = False
                            Timer6.Enabled = False
                            Timer7.Enabled = False
                            MsgBox("Trial period has expired. Please purchase license to continue." & vbNewLine & vbNewLine & "Trial message: " & trialpurchase2.Key & "x" & trialpurchase2.Value & "x" & verify.trialID & vbNewLine & vbNewLine & "Please provide the message above for any support regarding the same.", MsgBoxStyle.Critical)
                            End
                        End If
                    End If
                Else
                    ' License checks follow the same two-step pattern as the trial checks. Here
                    ' the pair's Value holds the message shown when both attempts fail.
                    Dim getlicpurchase = verify.license(snlk, 0, 10, 0)
                    Dim licpurchase = If(getlicpurchase Is Nothing, Nothing, CType(getlicpurchase, KeyValuePair(Of Integer, String)))
                    If licpurchase.Key = 0 Then
                        Dim getlicpurchase2 = verify.license(snlk, 0, 10, 1)
                        Dim licpurchase2 = If(getlicpurchase2 Is Nothing, Nothing, CType(getlicpurchase2, KeyValuePair(Of Integer, String)))
                        If licpurchase2.Key = 0 Then
                            Timer1.Enabled = False
                            Timer2.Enabled = False
                            Timer3.Enabled = False
                            Timer4.Enabled = False
                            Timer5.Enabled = False
                            Timer6.Enabled = False
                            Timer7.Enabled = False
                            MsgBox(licpurchase2.Value, MsgBoxStyle.Exclamation)
                            End
                        End If
                    End If
                End If
            Else
                MsgBox("Some files are missing. This program needs to close.", MsgBoxStyle.Critical)
                End
            End If
        Catch ex As Exception
            MsgBox("Unable to verify license. This program needs to close.", MsgBoxStyle.Critical)
            End
        End Try
    End Sub
End Class
