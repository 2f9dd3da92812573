' Event handlers of the main form that plot the buy list's performance, open helper forms and web
' pages, stop a background ranking run, and switch the chart's time frame or indicator. The
' buy-list graph reads buylist.xml twice, once to collect and check entries and once to fetch a
' quote per symbol through ichart. It then fills the shared DataArray with one pair of columns per
' symbol and hands it to the chart control. The browser pages share browsersetup, which reloads
' the news channels and reshapes the toolbar before any navigation. Many handlers only forward to
' other handlers and rely on form-level state such as news, intra, nodintra, _dayCount, buylist
' and buyname.
Imports System
Imports System.IO
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports System.Xml
Imports System.Security.Permissions
Imports System.Threading.Thread
Imports XYChartNet
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds a two-point line per buy-list symbol. Every line starts at (0, 0) and ends at (days
    ''' held, total percent change), so its slope shows how each pick has moved since it was added.
    ''' Entries are the elements of buylist.xml whose tag is database(numbase).
    ''' </summary>
    Private Sub GraphToolStripMenuItem3_Click(sender As Object, e As EventArgs) Handles GraphToolStripMenuItem3.Click
        Dim count As Integer = 0
        Dim k As Integer = 0
        ' Two samples per profile: the origin and the latest quote.
        Dim numsamp As Integer = 2
        Dim wantsymbol As New ArrayList
        Dim wantname As New ArrayList
        Dim wantdate As New ArrayList
        Dim wantprice As New ArrayList

        wantsymbol.Clear()
        wantname.Clear()
        wantdate.Clear()
        wantprice.Clear()
        Try
            _xmlDocument.Load("buylist.xml")
            Dim objnodelist As Xml.XmlNodeList = Nothing
            objnodelist = _xmlDocument.GetElementsByTagName(database(numbase))

            ' The first pass only gathers the four fields and sets k once any element exists. A
            ' missing child element makes xmlnode(...) Nothing, and the exception from InnerText
            ' lands in the outer Catch.
            For Each xmlnode As Xml.XmlNode In objnodelist
                wantsymbol.Add(xmlnode("symbol").InnerText)
                wantname.Add(xmlnode("name").InnerText)
                wantdate.Add(xmlnode("date").InnerText)
                wantprice.Add(xmlnode("price").InnerText)
                k = 1
            Next
            ' With no matching elements the handler leaves before touching timers or the chart, so
            ' the current view stays as it was.
            If k = 0 Then
                MsgBox("Buylist is empty. Please run the stock filter to create a new buy list.", MsgBoxStyle.Information)
                Exit Sub
            Else

            End If
            ' news is set to 0 here, while browsersetup sets it to 1 for the browser view.
            news = 0
            Timer1.Enabled = False
            Timer2.Enabled = False
            Timer3.Enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False
            splitTimeroff()

            Label3.Visible = False
            XyChartNETCtl.Enabled = False

            With ToolStripStatusLabel1
                If ToolStripProgressBar1.Visible = True Then
                    ' With a 1000 px client area and a 200 px progress bar this gives 450 px; with
                    ' the bar hidden it gives 650 px.
                    .Width = (Me.ClientRectangle.Width - ToolStripProgressBar1.Width) / 2 + 50
                Else
                    .Width = (Me.ClientRectangle.Width / 2) + 150
                End If

            End With

            With XyChartNETCtl
                .NumProfiles = wantsymbol.Count
                ' We want one subplot
                .NumXScales = 1
                .NumYScales = 1
                .YStacking = False

                ' We also want a Title, a X scale and a Y scale
                .Title.Label = "Buylist Status"

                .XAxis(0).Scale.Label = "Days since adding to buylist"

                ' We want the same time format
                .XAxis(0).Scale.FormatStyle = XYChartNet.XYChartNETCtl.FormatStyles.formatLinDay
                .XAxis(0).Scale.ScaleMode = XYChartNet.XYChartNETCtl.ScaleModes.modeManual
                .YAxis(0).Scale.ScaleMode = XYChartNet.XYChartNETCtl.ScaleModes.modeManual
                .YAxis(0).Scale.LabelVertical = "Total percentage change [%]"

                For i = 0 To wantsymbol.Count - 1
                    .Profile(i).NumSamples = numsamp
                Next


                For i = 0 To wantsymbol.Count - 1
                    .Profile(i).Label = wantsymbol(i)
                Next
                ' We want to set the attribute for each profile.
                For I = 0 To wantsymbol.Count - 1
                    .Profile(I).LineWidth = XYChartNet.XYChartNETCtl.WidthOptions.wLineWidth4

                Next I
                'randomize color
                Dim colorIndex As Integer = 0

                Dim colorRnd As New Random()
                Dim colorname As String() = {"blue", "red", "green", "black", "brown", "deepskyblue", "indigo", "lime", "magenta", "gray", "cyan", "pink", "tan", "yellow", "orange", "olive", "lavender", "gold", "purple", "lightgreen", "orchid", "khaki", "turquoise", "darkblue", "darkcyan", "darkgray", "darkmagenta", "darkorange", "darkred"}
                ' The first 27 profiles take fixed named colors in list order. From index 27 on,
                ' each gets a random opaque color, so those may repeat or look alike.
                While (colorIndex < wantsymbol.Count)
                    If colorIndex < 27 Then
                        .Profile(colorIndex).LineColor = Color.FromName(colorname(colorIndex))
                    Else
                        .Profile(colorIndex).LineColor = Color.FromArgb(255, colorRnd.Next(0, 255), colorRnd.Next(0, 255), colorRnd.Next(0, 255))
                    End If

                    colorIndex += 1
                End While

                ' DataArray gets NumSamples + 1 rows and two columns per profile. Profile i owns
                ' column 2i for x (days) and 2i + 1 for y (percent), so three symbols use columns
                ' 0 to 5. Profile(0) must exist, which the earlier empty check ensures.
                ReDim DataArray(0 To .Profile(0).NumSamples, 0 To 2 * .NumProfiles - 1)
            End With

            ToolStripStatusLabel2.Text = ""
            ToolStripProgressBar2.Minimum = 0
            ToolStripProgressBar2.Maximum = 100
            ToolStripProgressBar2.Value = 0

            ToolStripProgressBar2.Visible = True
            ' buylist and buyname are seeded from the file only when empty, so an existing list is
            ' kept; ListBox2 is later refilled from buyname.
            If buylist.Count = 0 Then
                buylist.AddRange(wantsymbol)
                buyname.AddRange(wantname)
            End If

            Dim c As Integer = 0
            Dim x As Integer = 0
            ' The second pass over the same elements does the quote lookups. c steps by 2 to the
            ' next column pair, and x counts symbols for the progress bar.
            _xmlDocument.Load("buylist.xml")
            Dim nodelist As Xml.XmlNodeList = Nothing

            nodelist = _xmlDocument.GetElementsByTagName(database(numbase))

            For Each xmlnode As Xml.XmlNode In nodelist
                ' With four symbols the bar shows 0, 25, 50 and 75 before each lookup, and 100 is
                ' set after the loop.
                ToolStripProgressBar2.Value = (x / wantsymbol.Count * 100)

                Dim symbol As Object = xmlnode("symbol").InnerText
                Dim whos As Object = xmlnode("name").InnerText
                Dim at As String = xmlnode("date").InnerText
                Dim a As Date
                Dim atlist As String()
                ' The stored date is split on '/' and rebuilt as year-month-day from parts 2, 0
                ' and 1, then converted to Date implicitly. Fewer than three parts or an
                ' unparsable result falls back to today, so days held is counted from today.
                atlist = at.Split("/")
                Try
                    a = atlist(2) & "-" & atlist(0) & "-" & atlist(1)
                Catch ex As Exception
                    a = Date.Today.Year & "-" & Date.Today.Month & "-" & Date.Today.Day
                End Try

                Dim price As Object
                Dim price1 As Object = xmlnode("price").InnerText
                ' Row 0 holds the origin (0, 0) for this profile.
                DataArray(0, c) = 0
                DataArray(0, c + 1) = 0
                Dim respcode As Object
                ' When ichart.yahooresponse is set and the buy list has fewer than six entries,
                ' the one-month request is used. Otherwise YahooPartner is asked for "5d" at "1d".
                If ichart.yahooresponse = True And buylist.Count < 6 Then
                    respcode = ichart.Onemonth(symbol)
                Else
                    respcode = ichart.YahooPartner(symbol, "5d", "1d")
                End If

                ' Only a response code of 200 is plotted from quote data; any other code puts the
                ' point at day 1 with 0%.
                If respcode = 200 Then
                    ' The last entry of ichart's lists is taken as the latest quote and its date.
                    Dim lastindex As Object = ichart.countlist(0) - 1
                    Dim quotedate As Date = CDate(ichart.datelst(lastindex))

                    Dim daysheld As Object
                    Dim percent As Object
                    Dim price2 As Object

                    Try
                        ' Days are counted inclusively. A symbol added on the quote date gives 1,
                        ' and one added three days earlier gives 4.
                        daysheld = quotedate.ToOADate - a.ToOADate + 1
                        price = ichart.closelst(lastindex)
                        price2 = ichart.previousopen()
                        ' A previous open of "N/A" becomes Nothing, so the same-day branch reports
                        ' 0% instead of failing on the arithmetic.
                        If Object.Equals(price2, "N/A") Then
                            price2 = Nothing
                        Else
                        End If

                        ' On the day of adding there is no holding period, so the change is
                        ' measured against the previous open rather than the stored price.
                        If daysheld = 1 Then
                            Try
                                If Not price2 Is Nothing Then
                                    percent = Math.Round(((price - price2) / price2), 3) * 100
                                Else
                                    percent = 0
                                End If

                            Catch ex As Exception
                                percent = 0
                            End Try


                        Else
                            ' The stored price text is converted implicitly and rounded to three
                            ' decimals before scaling, so percentages carry one decimal. For
                            ' example, price1 30 and price 31.9 give 0.0633, which rounds to 0.063
                            ' and becomes 6.3. Non-numeric text throws into the Catch below.
                            percent = Math.Round((price - price1) / price1, 3) * 100
                        End If

                        DataArray(1, c) = daysheld
                        DataArray(1, c + 1) = percent
                    Catch ex1 As Exception
                        daysheld = 1
                        DataArray(1, c) = 1
                        DataArray(1, c + 1) = 0
                    End Try
                Else
                    DataArray(1, c) = 1
                    DataArray(1, c + 1) = 0
                End If
                c = c + 2
                x += 1


            Next
            clearselect()

            ListBox2.Items.Clear()
            For Each listitem In buyname
                ListBox2.Items.Add(listitem)

            Next
            ' Items 0 to 3, 5 and 6 of the first context menu are disabled while this graph is
            ' shown; item 4 is left as it is.
            ContextMenuStrip1.Items.Item(0).Enabled = False
            ContextMenuStrip1.Items.Item(1).Enabled = False
            ContextMenuStrip1.Items.Item(2).Enabled = False
            ContextMenuStrip1.Items.Item(3).Enabled = False
            ContextMenuStrip1.Items.Item(5).Enabled = False
            ContextMenuStrip1.Items.Item(6).Enabled = False
            XyChartNETCtl.Enabled = True

            ToolStripProgressBar2.Value = 100
            ToolStripProgressBar2.Visible = False

            ToolStripStatusLabel2.Text = "Last update " & Now.ToLocalTime

            ' The array reaches the chart only after every symbol is processed, so an exception
            ' part-way through never draws a partial result.
            XyChartNETCtl.ChartData = DataArray
            XyChartNETCtl.Refresh()
            Label1.Visible = False
            Label2.Visible = False
            Label4.Visible = False
            FlowLayoutPanel1.Visible = False
            FlowLayoutPanel2.Visible = False
            XyChartNETCtl.BringToFront()
            tabletop = 2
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
            ContextMenuStrip2.Items.Item(6).Enabled = False
        End Try


    End Sub


    Private Sub ToolStripButton10_Click(sender As Object, e As EventArgs) Handles ToolStripButton10.Click
        ToolStripButton48_Click(Me, e)
    End Sub

    Private Sub ToolStripButton11_Click(sender As Object, e As EventArgs) Handles ToolStripButton11.Click
        ' Opens Form2 on tab index 3; ToolStripButton12 and ToolStripButton13 do the same for tabs
        ' 2 and 4.
        Form2.Show()
        Form2.TabControl1.SelectTab(3)
    End Sub

    Private Sub ToolStripButton12_Click(sender As Object, e As EventArgs) Handles ToolStripButton12.Click
        Form2.Show()
        Form2.TabControl1.SelectTab(2)
    End Sub

    Private Sub ViewBuylistToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ViewBuylistToolStripMenuItem.Click
        DataGridView1.Enabled = False
        TableToolStripMenuItem3_Click(Me, e)

    End Sub

    Private Sub ToolStripButton13_Click(sender As Object, e As EventArgs) Handles ToolStripButton13.Click
        Form2.Show()
        Form2.TabControl1.SelectTab(4)
    End Sub

    Private Sub ToolStripButton15_Click(sender As Object, e As EventArgs) Handles ToolStripButton15.Click
        Form3.Show()

    End Sub

    ''' <summary>
    ''' Switches to the browser view and shows the page from ChartPageBuilder.democode, sized to the
    ''' browser less 35 px in width and 75 px in height. Any exception, including one from
    ''' browsersetup, is swallowed.
    ''' </summary>
    Function showdemo()
        Dim sdata As String
        Try
            browsersetup()
            ' about:blank gives the control a Document to write into; the DocumentText assignment
            ' below then replaces it.
            WebBrowser1.Navigate("about:blank")
            If WebBrowser1.Document IsNot Nothing Then WebBrowser1.Document.Write("Hello World")
            sdata = ChartPageBuilder.democode(WebBrowser1.Width - 35, WebBrowser1.Height - 75)
            WebBrowser1.DocumentText = sdata
            WebBrowser1.BringToFront()
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Sets pstop to 1 and rankstocks to False, then asks BackgroundWorker1 to cancel. CancelAsync
    ''' only raises CancellationPending, so the worker stops only where its own code checks that
    ''' flag. The buy and sell list boxes are rebuilt from buyname and sellname. ToolStripButton15
    ''' is then re-enabled and this button disabled.
    ''' </summary>
    Private Sub ToolStripButton14_Click(sender As Object, e As EventArgs) Handles ToolStripButton14.Click

        Try
            pstop = 1

            rankstocks = False

            BackgroundWorker1.CancelAsync()
            ListBox2.Items.Clear()
            ListBox3.Items.Clear()
            For Each listitem In buyname
                ListBox2.Items.Add(listitem)

            Next
            For Each listitem In sellname
                ListBox3.Items.Add(listitem)

            Next
            ToolStripButton15.Enabled = True
            ToolStripButton14.Enabled = False
            ToolStripStatusLabel1.Text = "Process stopped"
        Catch ex As Exception

        End Try

    End Sub

    Private Sub ToolStripButton18_Click(sender As Object, e As EventArgs) Handles ToolStripButton18.Click
        LinkLabel2_Click(Me, e)
    End Sub

    Private Sub ToolStripButton19_Click(sender As Object, e As EventArgs) Handles ToolStripButton19.Click
        ToolStripButton23_Click(Me, e)
    End Sub

    ''' <summary>
    ''' Prepares the browser view by turning timers off, reloading news channels from news.xml,
    ''' emptying the news lists and disabling several toolbar buttons. There is no Try here, so a
    ''' missing or malformed news.xml throws to the caller: showdemo catches it, but the navigation
    ''' handlers below do not.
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
        Dim objnodelist As Xml.XmlNodeList
        objnodelist = _xmlDocument.GetElementsByTagName("channel")

        ' Section names go to ToolStripComboBox2 and links to newschannel in the same order, so
        ' combo index i matches newschannel(i). Both are cleared first so a reload does not
        ' duplicate entries.
        For Each xmlnode As Xml.XmlNode In objnodelist
            ToolStripComboBox2.Items.Add(xmlnode("section").InnerText)
            newschannel.Add(xmlnode("link").InnerText)
        Next

        titlelist.Clear()
        linklist.Clear()
        descrip.Clear()
        newsdate.Clear()
        ToolStripStatusLabel2.Text = ""
        ' ToolStripComboBox1 takes 45% of the toolbar width, for example 360 px of an 800 px
        ' toolbar.
        ToolStripComboBox1.Width = ToolStrip1.Width * 0.45
        ToolStripButton1.Enabled = False
        ToolStripButton2.Enabled = False
        ToolStripButton13.Enabled = False
        ToolStripButton25.Enabled = False
        ToolStripButton29.Enabled = False
        ToolStripButton33.Enabled = False
        ToolStripButton40.Enabled = False
        ToolStripButton41.Enabled = False
        ' Collapsing Panel1 leaves the whole container to Panel2.
        SplitContainer1.Panel1Collapsed = True
        SplitContainer1.BringToFront()
        SplitContainer2.SplitterDistance = 30
        SplitContainer1.BorderStyle = BorderStyle.FixedSingle
        WebBrowser1.ScriptErrorsSuppressed = True
    End Function

    ''' <summary>
    ''' Each navigation handler runs browsersetup first, so timers stop and the browser layout is in
    ''' place before a fixed address loads.
    ''' </summary>
    Private Sub ToolStripButton20_Click(sender As Object, e As EventArgs) Handles ToolStripButton20.Click
        browsersetup()
        WebBrowser1.Navigate("http://www.vendor-home.example")
        WebBrowser1.Focus()
    End Sub

    Private Sub ToolStripButton21_Click(sender As Object, e As EventArgs) Handles ToolStripButton21.Click
        browsersetup()
        WebBrowser1.Navigate("http://www.market-data-site.example")
        WebBrowser1.Focus()
    End Sub

    Private Sub ToolStripButton16_Click(sender As Object, e As EventArgs) Handles ToolStripButton16.Click
        browsersetup()


        WebBrowser1.Navigate("http://www.facebook.com/sampletraderpage")
        WebBrowser1.Focus()
    End Sub

    ''' <summary>
    ''' Forwards to the matching time-frame handler, then sets HScrollBar1 to 100 - _dayCount / 5
    ''' using the _dayCount that handler left. For 250 days this gives 50, and for 21 days 95.8
    ''' rounds to 96. A result outside the bar's range makes the setter throw, and the empty Catch
    ''' leaves the bar where it was.
    ''' </summary>
    Private Sub MonthToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles MonthToolStripMenuItem1.Click
        Try
            MonthToolStripMenuItem_Click(Me, e)

            HScrollBar1.Value = 100 - _dayCount / 5
        Catch ex As Exception

        End Try
    End Sub

    Private Sub MonthsToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles MonthsToolStripMenuItem2.Click
        Try
            MonthsToolStripMenuItem1_Click(Me, e)

            HScrollBar1.Value = 100 - _dayCount / 5
        Catch ex As Exception

        End Try
    End Sub

    Private Sub MonthsToolStripMenuItem3_Click(sender As Object, e As EventArgs) Handles MonthsToolStripMenuItem3.Click
        Try
            MonthsToolStripMenuItem_Click(Me, e)

            HScrollBar1.Value = 100 - _dayCount / 5
        Catch ex As Exception

        End Try

    End Sub

    Private Sub YearToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles YearToolStripMenuItem1.Click
        Try
            YearToolStripMenuItem_Click(Me, e)
            HScrollBar1.Value = 100 - _dayCount / 5
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' This view puts the scroll bar at 0 regardless of _dayCount.
    ''' </summary>
    Private Sub YearsToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles YearsToolStripMenuItem1.Click
        Try
            YearsToolStripMenuItem_Click(Me, e)

            HScrollBar1.Value = 0
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Each indicator handler passes a code to the plot routine: 2 here, then 3 to 9 in the
    ''' handlers below. When intra is 1, plotintraday gets the code with nodintra and the fixed
    ''' arguments 1 and 0; otherwise plotchart redraws the daily chart. Any exception is swallowed,
    ''' so a failed plot leaves the previous chart showing.
    ''' </summary>
    Private Sub FranklinOscillatorToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles FranklinOscillatorToolStripMenuItem1.Click
        Try
            If intra = 1 Then
                plotintraday(2, nodintra, 1, 0)
            Else
                plotchart(2)
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub StochasticOscillatorToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles StochasticOscillatorToolStripMenuItem.Click
        Try
            If intra = 1 Then
                plotintraday(3, nodintra, 1, 0)
            Else
                plotchart(3)
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub RelativeStrengthIndexToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles RelativeStrengthIndexToolStripMenuItem1.Click
        Try
            If intra = 1 Then
                plotintraday(4, nodintra, 1, 0)
            Else
                plotchart(4)
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub AroonOscillatorToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles AroonOscillatorToolStripMenuItem1.Click
        Try
            If intra = 1 Then
                plotintraday(5, nodintra, 1, 0)
            Else
                plotchart(5)
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub MACDToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MACDToolStripMenuItem.Click
        Try
            If intra = 1 Then
                plotintraday(6, nodintra, 1, 0)
            Else
                plotchart(6)
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub MoneyFlowIndexToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles MoneyFlowIndexToolStripMenuItem1.Click
        Try
            If intra = 1 Then
                plotintraday(7, nodintra, 1, 0)
            Else
                plotchart(7)
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub PriceRateOfChangeToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles PriceRateOfChangeToolStripMenuItem1.Click
        Try
            If intra = 1 Then
                plotintraday(8, nodintra, 1, 0)
            Else
                plotchart(8)
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Code 9 ends the run of indicator codes handled here.
    ''' </summary>
    Private Sub ChaikinMoneyFlowToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ChaikinMoneyFlowToolStripMenuItem1.Click
        Try
            If intra = 1 Then
                plotintraday(9, nodintra, 1, 0)
            Else
                plotchart(9)
            End If
        Catch ex As Exception

        End Try

    End Sub

End Class
