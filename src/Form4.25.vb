' Handles a group of toolbar and menu events on the main form: charting how each buy-list stock
' has moved since it was added, opening other forms and context menus, and preparing the embedded
' web browser. The chart path reads buylist.xml twice and looks up each symbol's last price
' record, first in realdir and then in eoddir. It turns entry and latest dates and prices into a
' two-point line per symbol and hands the filled DataArray to the chart control. Shared form state
' (the timers, news, tabletop, buylist and toolbar button states) is switched between views by
' browsersetup and showstrip, so the view shown last decides which context menu and buttons are
' live.
Imports System.Xml
Imports TradingTools

Partial Public Class Form4
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Draws one profile per buy-list entry with two samples each, a start at the origin and an end
    ''' at (days held, percent change); the chart must be configured and DataArray sized before the
    ''' rows are filled.
    ''' </summary>
    Private Sub GraphToolStripMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GraphToolStripMenuItem3.Click
        Dim found As Integer = 0
        ' Two samples per profile: the origin and the latest point.
        Dim NumOfPoints As Integer = 2
        ' These four lists are filled in step, so index x in each refers to the same XML element.
        Dim plist As ArrayList = New ArrayList
        Dim plistname As ArrayList = New ArrayList
        Dim pdate As ArrayList = New ArrayList
        Dim pprice As ArrayList = New ArrayList
        Try
            Dim x As Integer
            _xmlDocument.Load("buylist.xml")
            ' The element name is database(numbase), so the selected database decides which
            ' entries are read; an element lacking a symbol, name, date or price child makes
            ' InnerText fail, which lands in the outer Catch.
            Dim xNodelist As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
            For Each node As XmlNode In xNodelist
                plist.Add(node("symbol").InnerText)
                plistname.Add(node("name").InnerText)
                pdate.Add(node("date").InnerText)
                pprice.Add(node("price").InnerText)
                found = 1
            Next
            ' found stays 0 only when no element matched, so an empty list exits before any timer
            ' or control is changed.
            If found = 0 Then
                MsgBox("Buylist is empty. Please run the stock filter to create a new buy list.", MsgBoxStyle.Information)
                Exit Sub
            End If
            ' Timers are stopped before the chart is built and again at the end, so their handlers
            ' do not change the view meanwhile.
            Timer1.Enabled = False
            Timer2.Enabled = False
            Timer3.Enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False
            splitTimeroff()
            news = 0
            Label3.Visible = False
            XyChartNETCtl.Enabled = False
            With ToolStripStatusLabel1
                If ToolStripProgressBar1.Visible = True Then
                    ' With the progress bar shown, a client width of 1000 and a bar width of 200
                    ' give (1000 - 200) / 2 + 50 = 450.
                    .Width = ((Me.ClientRectangle.Width - ToolStripProgressBar1.Width) / 2) + 50
                Else
                    .Width = (Me.ClientRectangle.Width / 2) + 150
                End If
            End With
            With XyChartNETCtl
                .NumProfiles = plist.Count
                .NumXScales = 1
                .NumYScales = 1
                .YStacking = False
                .Title.Label = "Buylist Status"
                .XAxis(0).Scale.Label = "Days since adding to buylist"
                .XAxis(0).Scale.FormatStyle = XYChartNet.XYChartNETCtl.FormatStyles.enNumberH
                .XAxis(0).Scale.ScaleMode = XYChartNet.XYChartNETCtl.ScaleModes.enModeAutoScale
                .YAxis(0).Scale.ScaleMode = XYChartNet.XYChartNETCtl.ScaleModes.enModeAutoScale
                .YAxis(0).Scale.LabelVertical = "Total percentage change [%]"
                For x = 0 To plist.Count - 1
                    .Profile(x).NumSamples = NumOfPoints
                Next x
                For x = 0 To plist.Count - 1
                    .Profile(x).Label = plist(x)
                Next x
                For x = 0 To plist.Count - 1
                    .Profile(x).LineWidth = 3
                Next x
                Dim z1 As Integer = 0
                Dim rnd As New Random()
                Dim colors = New String() {"blue", "red", "green", "black", "brown", "deepskyblue", "indigo", _
                                           "lime", "magenta", "gray", "cyan", "pink", "tan", "yellow", "orange", _
                                           "olive", "lavender", "gold", "purple", "lightgreen", "orchid", _
                                           "khaki", "turquoise", "darkblue", "darkcyan", "darkgray", "darkmagenta", _
                                           "darkorange", "darkred"}
                ' The first 27 profiles take named colours in list order; from the 28th on each
                ' gets a random opaque colour whose channels lie in 0..254, so those colours
                ' differ on every redraw.
                For z1 = 0 To plist.Count - 1
                    If z1 < 27 Then
                        .Profile(z1).LineColor = Color.FromName(colors(z1))
                    Else
                        .Profile(z1).LineColor = Color.FromArgb(255, rnd.Next(0, 255), rnd.Next(0, 255), rnd.Next(0, 255))
                    End If
                Next z1
                ' Columns come in pairs per profile, with column 2k holding profile k's x values
                ' and 2k+1 its y values; rows are sample indices, and rows 0 and 1 are written
                ' below.
                ReDim DataArray(.Profile(0).NumSamples, (2 * .NumProfiles) - 1)
            End With
            ToolStripStatusLabel2.Text = ""
            ToolStripProgressBar2.Minimum = 0
            ToolStripProgressBar2.Maximum = 100
            ToolStripProgressBar2.Value = 0
            ToolStripProgressBar2.Visible = True
            ToolStripProgressBar2.Value = 10
            Dim endprice As ArrayList = New ArrayList
            Dim enddates As ArrayList = New ArrayList
            Dim xdate As ArrayList = New ArrayList
            Dim xprice As ArrayList = New ArrayList
            ' The file is read again in the same element order, so xdate and xprice line up with
            ' plist by index.
            _xmlDocument.Load("buylist.xml")
            Dim xNodelist1 As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
            For Each node2 As XmlNode In xNodelist1
                ' The stored date is split on "/" as month, day, year and reassembled as
                ' year-month-day before conversion to an OLE Automation day number.
                Dim mdy2() As String = node2("date").InnerText.Split("/"c)
                Try
                    Dim dtTmp2 As Date = CType(mdy2(2) & "-" & mdy2(0) & "-" & mdy2(1), Date)
                    xdate.Add(dtTmp2.ToOADate)
                    xprice.Add(node2("price").InnerText)
                Catch ex As Exception
                    xdate.Add(Date.Today.ToOADate)
                    xprice.Add("1.00")
                End Try
            Next
            Dim x1 As Integer = 0
            ToolStripProgressBar2.Value = 50
            ' Each symbol adds exactly one entry to enddates and endprice on every path that does
            ' not throw, so x1 keeps matching the entry lists.
            For Each item In plist
                If realdir <> "" Then
                    ' When realdir is set it is searched first; eoddir is the fallback.
                    _metaLib.OpenDirectory(realdir, System.IO.FileAccess.ReadWrite)
                    If _metaLib.OpenSecuritySymbol(item) Then
                        Try
                        _metaLib.SeekForLastRecord()
                        Dim pr As PriceRecord = _metaLib.ReadPriceRecord
                        Dim MLdate As String = pr.Date.MLDate
                        ' MLDate is cut as four year digits, two month digits and two day digits,
                        ' then joined with dashes for conversion.
                        Dim s() As String = {MLdate.Substring(0, 4), MLdate.Substring(4, 2), MLdate.Substring(6, 2)}
                        Dim mydate As Date = CType(Join(s, "-"), Date)
                        Dim oadate As Double = mydate.ToOADate()
                        enddates.Add(oadate)
                        endprice.Add(pr.Close)
                        Catch
                            _metaLib.CloseDirectory()
                            Throw
                        End Try
                        _metaLib.CloseDirectory()
                    Else
                        ' Symbol not found in realdir, so a fresh MetaLib searches eoddir, and
                        ' Finally closes it whatever happens.
                        _metaLib.CloseDirectory()
                        Dim eodlib As New MetaLib
                        eodlib.OpenDirectory(eoddir, System.IO.FileAccess.ReadWrite)
                        Try
                        If eodlib.OpenSecuritySymbol(item) Then
                            eodlib.SeekForLastRecord()
                            Dim pr As PriceRecord = eodlib.ReadPriceRecord
                            Dim MLdate As String = pr.Date.MLDate
                            Dim s() As String = {MLdate.Substring(0, 4), MLdate.Substring(4, 2), MLdate.Substring(6, 2)}
                            Dim mydate As Date = CType(Join(s, "-"), Date)
                            Dim oadate As Double = mydate.ToOADate()
                            enddates.Add(oadate)
                            endprice.Add(pr.Close)
                        Else
                            ' Found in neither directory, so the end point repeats the entry date
                            ' and price, giving 1 day and 0 percent.
                            enddates.Add(xdate(x1))
                            endprice.Add(xprice(x1))
                        End If
                        Finally
                            eodlib.CloseDirectory()
                        End Try
                    End If
                Else
                    ' realdir is empty, so only eoddir is searched.
                    _metaLib.CloseDirectory()
                    Dim eodlib As New MetaLib
                    eodlib.OpenDirectory(eoddir, System.IO.FileAccess.ReadWrite)
                    Try
                    If eodlib.OpenSecuritySymbol(item) Then
                        eodlib.SeekForLastRecord()
                        Dim pr As PriceRecord = eodlib.ReadPriceRecord
                        Dim MLdate As String = pr.Date.MLDate
                        Dim s() As String = {MLdate.Substring(0, 4), MLdate.Substring(4, 2), MLdate.Substring(6, 2)}
                        Dim mydate As Date = CType(Join(s, "-"), Date)
                        Dim oadate As Double = mydate.ToOADate()
                        enddates.Add(oadate)
                        endprice.Add(pr.Close)
                    Else
                        enddates.Add(xdate(x1))
                        endprice.Add(xprice(x1))
                    End If
                    Finally
                        eodlib.CloseDirectory()
                    End Try
                End If
                x1 = x1 + 1
            Next
            ToolStripProgressBar2.Value = 90
            Dim i As Integer = 0
            Dim j As Integer = 0
            ' Row 0 is zeroed for every profile so each line starts at the origin.
            While i < enddates.Count
                DataArray(0, j) = 0
                DataArray(0, j + 1) = 0
                j = j + 2
                i = i + 1
            End While
            Dim n As Integer = 0
            Dim count As Integer = 0
            While n < enddates.Count
                ' Both ends count as days: a last record dated 10 days after entry gives 10 + 1 =
                ' 11, and the same day gives 1.
                Dim ndays = enddates(n) - xdate(n) + 1
                ' Values mix strings and numbers and are converted by late binding; entry price 20
                ' and last close 23 give ((23 - 20) / 20) * 100 = 15.
                Dim ypercent = Math.Round(((endprice(n) - xprice(n)) / xprice(n)) * 100, 2)
                ' A last record older than the entry date, or a gain above 99 percent, is plotted
                ' at (0, 0), collapsing that line onto the origin.
                If (ndays < 0 Or ypercent > 99) Then
                    DataArray(1, count) = 0
                    DataArray(1, count + 1) = 0
                Else
                    DataArray(1, count) = ndays
                    DataArray(1, count + 1) = ypercent
                End If
                count = count + 2
                n += 1
            End While
            clearselect()

            ' The in-memory buylist is seeded from the file only when it is empty and no automatic
            ' scan is running; ListBox2 shows names while buylist holds symbols.
            If buylist.Count = 0 And Not autoscan Then
                buylist.AddRange(plist)
                buyname.AddRange(plistname)
                ListBox2.Items.Clear()
                For Each value In buyname
                    ListBox2.Items.Add(value)
                Next
            End If
            ListBox1.ClearSelected()
            ListBox2.ClearSelected()
            ListBox3.ClearSelected()
            ListBox5.ClearSelected()
            ListBox6.ClearSelected()

            ' Items 0 to 3, 5 and 6 of the chart's context menu are disabled, and item 4 is left
            ' as it was.
            ContextMenuStrip1.Items(0).Enabled = False
            ContextMenuStrip1.Items(1).Enabled = False
            ContextMenuStrip1.Items(2).Enabled = False
            ContextMenuStrip1.Items(3).Enabled = False
            ContextMenuStrip1.Items(5).Enabled = False
            ContextMenuStrip1.Items(6).Enabled = False

            XyChartNETCtl.Enabled = True
            ToolStripProgressBar2.Value = 100
            ToolStripProgressBar2.Visible = False
            ToolStripStatusLabel2.Text = "Last update " & Now.ToLocalTime
            ' The data is handed over only after every row is filled, then the control is redrawn.
            XyChartNETCtl.ChartData = DataArray
            XyChartNETCtl.Refresh()
            Label1.Visible = False
            Label2.Visible = False
            Label4.Visible = False
            FlowLayoutPanel1.Visible = False
            FlowLayoutPanel2.Visible = False
            XyChartNETCtl.BringToFront()
            ' tabletop 0 makes ToolStripButton11 open ContextMenuStrip1 rather than the table
            ' menu.
            tabletop = 0
            showstrip(1)
            Timer1.Enabled = False
            Timer2.Enabled = False
            Timer3.Enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False
        Catch ex As Exception
            MsgBox("The buylist file could be empty or has some error. If this error persists, you can recreate the buylist.", MsgBoxStyle.Exclamation)
            ToolStripProgressBar2.Value = 100
            ToolStripProgressBar2.Visible = False
            ContextMenuStrip2.Items(6).Enabled = False

        End Try
    End Sub

    ''' <summary>
    ''' Opens Form8 and hands it the name of the currently selected database.
    ''' </summary>
    Private Sub ToolStripButton10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton10.Click
        Form8.Show()
        Form8.dbase = database(numbase)
    End Sub

    Private Sub ToolStripButton11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton11.Click
        ' tabletop 1 marks the table view, which has its own context menu, shown at the mouse
        ' position.
        If tabletop = 1 Then
            ContextMenuStrip2.Show(Cursor.Position)
        Else
            ContextMenuStrip1.Show(Cursor.Position)
        End If
    End Sub

    ''' <summary>
    ''' Same as ToolStripButton10, then switches Form8 to its fourth tab (index 3).
    ''' </summary>
    Private Sub ToolStripButton12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton12.Click
        Form8.Show()
        Form8.dbase = database(numbase)
        Form8.TabControl1.SelectTab(3)
    End Sub

    ''' <summary>
    ''' The grid is disabled before the table handler runs.
    ''' </summary>
    Private Sub ViewBuylistToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewBuylistToolStripMenuItem.Click
        DataGridView1.Enabled = False
        TableToolStripMenuItem3_Click(Me, e)
    End Sub


    Private Sub ToolStripButton13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton13.Click
        ToolStripButton39_Click(Me, e)
    End Sub


    ''' <summary>
    ''' Both data directories are passed to Form6; eodscan is set only when intra is 0 and is not
    ''' reset here.
    ''' </summary>
    Private Sub ToolStripButton15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton15.Click
        Try

            Form6.realdir = realdir
            Form6.eoddir = eoddir
            If intra = 0 Then
                Form6.eodscan = True
            End If
            Form6.Show()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Stopping relies on the worker honouring pstop or the cancellation request; the lists are
    ''' refilled from the stored buylist and selllist, and the Start and Stop buttons swap enabled
    ''' states.
    ''' </summary>
    Private Sub ToolStripButton14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton14.Click
        Try
            pstop = 1
            BackgroundWorker1.CancelAsync()
            Timer6.Enabled = False
            ListBox2.Items.Clear()
            ListBox3.Items.Clear()
            For Each item In buylist
                ListBox2.Items.Add(item)
            Next
            For Each item In selllist
                ListBox3.Items.Add(item)
            Next
            ToolStripButton15.Enabled = True
            ToolStripButton14.Enabled = False
            ToolStripStatusLabel1.Text = "Process stopped"
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ToolStripButton16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton16.Click
        LinkLabel2_Click(Me, e)
    End Sub

    Private Sub ToolStripButton17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton17.Click
        ToolStripButton23_Click(Me, e)
    End Sub

    ''' <summary>
    ''' Switches the form to the browser view: news becomes 1, timers stop, and each channel element
    ''' of news.xml adds its section to the combo box and its link to newschannel at the same index.
    ''' There is no Try, so a missing or bad news.xml throws to the caller.
    ''' </summary>
    Function browsersetup()
        news = 1
        Timer1.Enabled = False
        Timer2.Enabled = False
        Timer3.Enabled = False
        Timer4.Enabled = False
        Timer5.Enabled = False
        splitTimeroff()
        clearselect()
        ToolStripComboBox2.Items.Clear()
        newschannel.Clear()
        _xmlDocument.Load("news.xml")
        Dim xNodelist As XmlNodeList = _xmlDocument.GetElementsByTagName("channel")
        For Each node As XmlNode In xNodelist
            ToolStripComboBox2.Items.Add(node("section").InnerText)
            newschannel.Add(node("link").InnerText)
        Next
        ' Article lists from any earlier channel are cleared so the new view starts empty.
        titlelist.Clear()
        linklist.Clear()
        descrip.Clear()
        newsdate.Clear()
        ToolStripStatusLabel2.Text = ""
        ' The channel combo box takes 45 percent of the toolbar width.
        ToolStripComboBox1.Width = ToolStrip1.Width * 0.45
        ToolStripButton1.Enabled = False
        ToolStripButton2.Enabled = False
        ToolStripButton13.Enabled = False
        ToolStripButton25.Enabled = False
        ToolStripButton29.Enabled = False
        ToolStripButton33.Enabled = False
        ToolStripButton41.Enabled = False
        ' Collapsing Panel1 gives the browser side the full width of the split container.
        SplitContainer1.Panel1Collapsed = True
        SplitContainer1.BringToFront()
        SplitContainer2.SplitterDistance = 30
        SplitContainer1.BorderStyle = BorderStyle.FixedSingle
        WebBrowser1.ScriptErrorsSuppressed = True
    End Function

    Private Sub ToolStripButton18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton18.Click
        ' LinkLabel2_Click runs before browsersetup, so the browser settings are applied last,
        ' before navigating.
        LinkLabel2_Click(Me, e)
        browsersetup()
        WebBrowser1.Navigate("http://www.product-site.example")
        WebBrowser1.Focus()
    End Sub

    Private Sub ToolStripButton20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton20.Click
        ' Same sequence as ToolStripButton18 with a different start page.
        LinkLabel2_Click(Me, e)
        browsersetup()
        WebBrowser1.Navigate("http://www.facebook.com/productpage")
        WebBrowser1.Focus()
    End Sub

    ''' <summary>
    ''' These menu items only forward to the matching period handlers.
    ''' </summary>
    Private Sub MonthToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MonthToolStripMenuItem1.Click
        MonthToolStripMenuItem_Click(Me, e)
    End Sub

    Private Sub MonthsToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MonthsToolStripMenuItem2.Click
        MonthsToolStripMenuItem1_Click(Me, e)
    End Sub

    Private Sub MonthsToolStripMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MonthsToolStripMenuItem3.Click
        MonthsToolStripMenuItem_Click(Me, e)
    End Sub

    Private Sub YearToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YearToolStripMenuItem1.Click
        YearToolStripMenuItem_Click(Me, e)
    End Sub

    Private Sub YearsToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YearsToolStripMenuItem1.Click
        YearsToolStripMenuItem_Click(Me, e)
    End Sub


    ''' <summary>
    ''' Each indicator item passes a fixed index, 2 through 9, to plotchart, which decides what is
    ''' drawn.
    ''' </summary>
    Private Sub FranklinOscillatorToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FranklinOscillatorToolStripMenuItem1.Click
        plotchart(2)
    End Sub

    Private Sub StochasticOscillatorToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StochasticOscillatorToolStripMenuItem.Click
        plotchart(3)
    End Sub

    Private Sub RelativeStrengthIndexToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RelativeStrengthIndexToolStripMenuItem1.Click
        plotchart(4)
    End Sub

    Private Sub AroonOscillatorToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AroonOscillatorToolStripMenuItem1.Click
        plotchart(5)
    End Sub

    Private Sub MACDToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MACDToolStripMenuItem.Click
        plotchart(6)
    End Sub

    Private Sub MoneyFlowIndexToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoneyFlowIndexToolStripMenuItem1.Click
        plotchart(7)
    End Sub

    Private Sub PriceRateOfChangeToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PriceRateOfChangeToolStripMenuItem1.Click
        plotchart(8)
    End Sub

    Private Sub ChaikinMoneyFlowToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChaikinMoneyFlowToolStripMenuItem1.Click
        plotchart(9)
    End Sub

    ''' <summary>
    ''' n = 1 and n = 3 disable the chart toolbar buttons, and n = 3 also disables the chart and
    ''' grid; n = 2 enables the buttons. Any other n only recolours and resizes Panel1, and errors
    ''' are swallowed.
    ''' </summary>
    Function showstrip(ByVal n As Integer)

        Try
            ToolStrip2.BackColor = Color.FromArgb(211, 211, 211)
            Panel1.BackColor = Color.FromArgb(211, 211, 211)
            If n = 1 Then
                ToolStripButton13.Enabled = False
                ToolStripButton25.Enabled = False
                ToolStripButton29.Enabled = False
                ToolStripButton33.Enabled = False
                ToolStripButton39.Enabled = False
                ToolStripButton41.Enabled = False
                ToolStripDropDownButton1.Enabled = False
                ToolStripDropDownButton2.Enabled = False
                Panel1.Left = ListBox1.Left + ListBox1.Width + 230
                Panel1.BringToFront()
            ElseIf n = 2 Then
                ToolStripButton13.Enabled = True
                ToolStripButton25.Enabled = True
                ToolStripButton29.Enabled = True
                ToolStripButton33.Enabled = True
                ToolStripButton39.Enabled = True
                ToolStripButton41.Enabled = True
                ToolStripDropDownButton1.Enabled = True
                ToolStripDropDownButton2.Enabled = True
                Panel1.Left = ListBox1.Left + ListBox1.Width + 230
                Panel1.BringToFront()
            ElseIf n = 3 Then
                ToolStripButton13.Enabled = False
                ToolStripButton25.Enabled = False
                ToolStripButton29.Enabled = False
                ToolStripButton33.Enabled = False
                ToolStripButton39.Enabled = False
                ToolStripButton41.Enabled = False
                ToolStripDropDownButton1.Enabled = False
                ToolStripDropDownButton2.Enabled = False
                Panel1.Left = ListBox1.Left + ListBox1.Width + 230
                XyChartNETCtl.Enabled = False
                DataGridView2.Enabled = False
                Panel1.BringToFront()
            End If
            ' Panel1 fills the space up to ListBox5; a client width of 1200, Panel1.Left of 500
            ' and ListBox5 width of 150 give 1200 - 500 - 10 - 150 - 15 = 525.
            Panel1.Width = Me.ClientRectangle.Width - Panel1.Left - 10 - ListBox5.Width - 15
        Catch ex As Exception

        End Try
    End Function


End Class
