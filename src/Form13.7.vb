' Loads price data for the current symbol on a background worker, builds the indicator bases, and
' then rearranges the chart form on the UI thread. BackgroundWorker3_DoWork resets shared form
' fields and stops timers. It then picks a source: Yahoo daily or intraday, a CSV import, or local
' daily or intraday directories. When the load returns 200 with at least 90 rows, it builds the
' EMA/SMA lists and other indicators, reporting progress at 10, 25, 50, 70, 90 and 100.
' RunWorkerCompleted reads the baddata and countlist results left by DoWork and either resets the
' panels and reports a failure, or sets up the scroll bar and then starts BackgroundWorker9 or
' shows the chart. Helper functions clear pending signals when price drifts, relabel the period
' buttons and switch timers off.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.DirectoryServices
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Security.Permissions
Imports System.Xml
Imports Microsoft.Win32

Partial Public Class Form13
    Inherits Form

    ''' <summary>
    ''' Runs on a worker thread; everything it leaves in shared fields (baddata, loader, steptime,
    ''' the indicator lists) is read afterwards by RunWorkerCompleted on the UI thread.
    ''' </summary>
    Private Sub BackgroundWorker3_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker3.DoWork
        Try
            ChartScriptBuilder.message = ""

            ' Leaving here still raises RunWorkerCompleted, which then acts on whatever state the
            ' previous load left.
            If BackgroundWorker3.CancellationPending = True Then
                Exit Sub
            End If

            ' CancelAsync only sets CancellationPending on BackgroundWorker9; that worker stops
            ' only if it checks the flag.
            BackgroundWorker9.CancelAsync()

            ' countlist(0) is the number of loaded rows, as the indexing below shows; zero means
            ' nothing is loaded yet, so a loading page is shown instead.
            If ichart.countlist(0) = 0 Then

                ' The lambda touches WebBrowser controls, so it is marshalled to the UI thread;
                ' Invoke blocks this worker until the page text is set.
                Dim showLoading As New MethodInvoker(Sub()
                                                         If chartcolor = 1 Then
                                                             WebBrowser4.DocumentText = "<html><body bgcolor='#292929'></body></html>"
                                                         End If

                                                         ' The loading page is 35 px narrower and 75 px
                                                         ' shorter than the browser, e.g. 765 x 525 for an
                                                         ' 800 x 600 browser.
                                                         WebBrowser2.DocumentText = ChartPageBuilder.loading(WebBrowser2.Width - 35, WebBrowser2.Height - 75, chartcolor)
                                                     End Sub)
                If InvokeRequired Then Invoke(showLoading) Else showLoading()

            End If

            ' Takes one copy of the symbol so every source call below uses the same value.
            Dim symbol = currentsymbol
            ' Per-load state reset; baddata is later 0 for good data, 1 for a failed load and 2
            ' for fewer than 90 rows.
            news = 0
            baddata = 0
            loader = 0
            backtips = 0
            MessageNumber = 0
            splitchart = 0
            demo = 0
            alertTimercall = 1
            stepback = 0
            offsetrecords = 0
            nextsignal = 0
            stop_loss = 0
            tarlevel = 0

            ' Timers stay off during the load; RunWorkerCompleted re-enables Timer9 and, for good
            ' intraday data, Timer5.
            Timer2.Enabled = False
            Timer3.Enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False
            Timer7.Enabled = False
            Timer8.Enabled = False

            splitTimeroff()

            If ToolStripComboBox1.Items.Count > 0 Then
                WebBrowser1.Stop()
            End If


            ' Progress values go straight into ToolStripProgressBar2, so they must stay within 0
            ' to 100.
            BackgroundWorker3.ReportProgress(10)
            'load the data for the intended symbol
            Dim loadstatus As Object

            'data source
            If database(numbase) = "YAHOO" Then

                If pdata = "Daily" Then
                    ' When yahooresponse is false, the fallback always asks for a fixed two-year
                    ' range of daily bars.
                    If ichart.yahooresponse Then
                        loadstatus = ichart.YahooAPI(symbol, emax, timeinterval)
                    Else
                        loadstatus = ichart.YahooPartner(symbol, "2y", "1d")
                    End If
                ElseIf pdata = "Intraday" Then
                    loadstatus = ichart.intraday(symbol, timeinterval)
                End If


            ElseIf importcsv = 1 Then
                ' A CSV import ignores both the symbol and pdata.
                loadstatus = ichart.ImportCSV(customindicator)
            Else
                'RTS
                If pdata = "Daily" Then
                    ' Local data: daily bars come from eoddir, intraday bars from realdir.
                    loadstatus = ichart.getarray(symbol, eoddir)
                ElseIf pdata = "Intraday" Then
                    loadstatus = ichart.getfullarray(symbol, realdir)
                End If

            End If
            'end data fetching


            If loadstatus = 200 Then
                ' Only non-Yahoo data is passed through timeperiod: intraday with 1, and daily
                ' only when ChartId is above 1 with 0.
                If pdata = "Intraday" Then


                    If database(numbase) <> "YAHOO" Then
                        ichart.timeperiod(timeinterval, 1)
                    End If
                ElseIf ChartId > 1 Then
                    If database(numbase) <> "YAHOO" Then
                        ichart.timeperiod(timeinterval, 0)
                    End If
                End If


                'check the steptime is correct
                BackgroundWorker3.ReportProgress(25)

                ' If steptime lies before the timestamp five rows from the end, it moves to the
                ' second-to-last row; with 200 rows it is compared with steptimelst(195) and reset
                ' to steptimelst(198). Fewer than five rows gives a negative index, which the
                ' outer Catch turns into baddata = 1.
                If steptime < ichart.steptimelst(ichart.countlist(0) - 5) Then
                    steptime = ichart.steptimelst(ichart.countlist(0) - 2)
                End If

                ' Short data stops before any indicator is built; RunWorkerCompleted treats
                ' countlist below 90 like a failed load.
                If ichart.countlist(0) < 90 Then
                    Timer4.Enabled = False
                    baddata = 2
                    plotsymbol = currentname.Replace("'", "")

                    ' chartcolor 1 selects the dark colours elsewhere; any non-numeric value falls
                    ' back to 0.
                    If Not IsNumeric(chartcolor) Then
                        chartcolor = 0
                    End If

                    BackgroundWorker3.ReportProgress(100)
                    ' CancelAsync only sets CancellationPending; the Exit Sub is what actually
                    ' ends the work.
                    BackgroundWorker3.CancelAsync()
                    Exit Sub
                End If

                'check creation of base ema
                MovingAverage.Ema12Values.Clear()
                ' The list is cleared first so repeated loads do not append to the previous
                ' symbol's values.
                MovingAverage.create(12)

                ' Exactly one EODcharts node for the active source supplies ema1, ema2, sma1 and
                ' sma2. Zero or several nodes, a missing file, or a missing child element
                ' (xNode("ema1") is Nothing, so InnerText throws) all fall back to emap1, emap2,
                ' smap1 and smap2.
                Try
                    'work out the smalist and emalist, sma and ema become a list of join lines
                    _xmlDocument.Load("settings.xml")
                    Dim xNodelst As XmlNodeList = _xmlDocument.SelectNodes("settings/" & database(numbase) & "/EODcharts")
                    Dim xNodecnt As Integer = xNodelst.Count
                    If xNodecnt = 1 Then
                        Dim xNode As XmlNode = xNodelst(0)
                        MovingAverage.emalist.Clear()
                        MovingAverage.createall(xNode("ema1").InnerText, 0)
                        MovingAverage.createall(xNode("ema2").InnerText, ichart.countlist(0))
                        MovingAverage2.smalist.Clear()
                        MovingAverage2.createall(xNode("sma1").InnerText)
                        MovingAverage2.createall(xNode("sma2").InnerText)
                    Else
                        MovingAverage.emalist.Clear()
                        MovingAverage.createall(emap1, 0)
                        MovingAverage.createall(emap2, ichart.countlist(0))
                        MovingAverage2.smalist.Clear()
                        MovingAverage2.createall(smap1)
                        MovingAverage2.createall(smap2)
                    End If

                Catch ex As Exception
                    MovingAverage.emalist.Clear()
                    MovingAverage.createall(emap1, 0)
                    MovingAverage.createall(emap2, ichart.countlist(0))
                    MovingAverage2.smalist.Clear()
                    MovingAverage2.createall(smap1)
                    MovingAverage2.createall(smap2)
                End Try

                BackgroundWorker3.ReportProgress(50)

                'setup the meter(1-26), base chart needs to be (26)
                MovingAverage.create(26)

                'setup aroon
                aroon.create(25)

                TradingSimulator.create(50, 25, 3)

                BackgroundWorker3.ReportProgress(70)
                'creation of money flow base
                MoneyFlowIndex.create(14)

                'rate of change
                RocCalculator.create(12)
                'end of meter setup

                'move after the ema loops - create accumlation distribution
                chaikin.create(21)

                BackgroundWorker3.ReportProgress(90)
                ' Apostrophes are removed from the display name before it is stored in plotsymbol.
                plotsymbol = currentname.Replace("'", "")

                If Not IsNumeric(chartcolor) Then
                    chartcolor = 0
                End If

                BackgroundWorker3.ReportProgress(100)

            Else
                ' Any status other than 200 marks a failed load and stops Timer4 and Timer5.
                Timer4.Enabled = False
                Timer5.Enabled = False
                baddata = 1
                BackgroundWorker3.ReportProgress(100)

            End If


        Catch ex As Exception
            ' Any exception during loading is reported the same way as a failed load.
            loader = 0
            baddata = 1
            BackgroundWorker3.ReportProgress(100)
            Timer5.Enabled = False
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the UI thread. With the progress bar shown, the label is (client width - bar width)
    ''' / 2 + 50, e.g. (1000 - 100) / 2 + 50 = 500; without it, 1000 / 2 + 150 = 650.
    ''' </summary>
    Private Sub BackgroundWorker3_ProgressChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker3.ProgressChanged
        Try
            With ToolStripStatusLabel1
                If ToolStripProgressBar1.Visible Then
                    .Width = (Me.ClientRectangle.Width - ToolStripProgressBar1.Width) / 2 + 50
                Else
                    .Width = (Me.ClientRectangle.Width) / 2 + 150
                End If
            End With
            ToolStripProgressBar2.Minimum = 0
            ToolStripProgressBar2.Maximum = 100
            ToolStripProgressBar2.Visible = True
            ToolStripProgressBar2.Value = e.ProgressPercentage
            ToolStripStatusLabel2.Text = ""
            Panel10.SendToBack()

        Catch ex As Exception

        End Try

    End Sub

    Private Sub BackgroundWorker3_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker3.RunWorkerCompleted
        Try
            ' Or evaluates both sides, so countlist(0) is read even when baddata is already 1.
            If ichart.countlist(0) < 90 Or baddata = 1 Then

                Try
                    'load ema count for converting
                    If emacount > 0 Then
                        MovingAverage.emalist.Clear()
                        MovingAverage.createall(emap1, 0)
                        MovingAverage.createall(emap2, ichart.countlist(0))
                    ElseIf smacount > 0 Then
                        MovingAverage2.smalist.Clear()
                        MovingAverage2.createall(smap1)
                        MovingAverage2.createall(smap2)
                    End If

                    ' Maximum is set before Value so Value stays in range; with zero rows Value
                    ' becomes -1, throws, and the empty Catch skips the rest.
                    HScrollBar1.Minimum = 0
                    HScrollBar1.Maximum = ichart.countlist(0) 'source of error
                    HScrollBar1.Value = ichart.countlist(0) - 1
                Catch ex As Exception

                End Try

                scrolloption = "last"
                pushend = 1
                loader = 0
                buysell = 1
                percent = 1
                Panel18.Visible = False 'auto find
                Panel19.Visible = False
                WebBrowser3.SendToBack()
                CheckedListBox1.BringToFront()
                Panel8.BringToFront()
                Panel7.BringToFront()

                ' The simulation only stops when it reads this flag.
                TradingSimulator.cancelsimulation = True

                Panel16.Visible = False
                Panel15.Visible = False
                Panel11.Visible = True
                Panel6.Visible = True

                Panel20.BringToFront()
                ComboBox2.BringToFront()
                ComboBox2.Visible = True
                ComboBox2.SelectionLength = 0
                DataGridView1.SendToBack()

                CheckedListBox1.Visible = True
                FlowLayoutPanel1.BringToFront()


                Label18.Text = "Select indicator below"
                Panel16.Visible = True
                Panel6.BringToFront()
                Panel14.SendToBack()

                compare = 0
                tabControl(0, 1, 0)
                Button5.Image = My.Resources.percentage_outline
                Button13.Image = My.Resources.backtest
                TableLayoutPanel1.RowStyles(2).Height = 2

                If chartcolor = 1 Then
                    Label18.BackColor = Color.FromArgb(64, 64, 64)
                    Label18.ForeColor = Color.White
                Else
                    Label18.BackColor = Color.FromKnownColor(KnownColor.Control)
                    Label18.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
                End If

                ToolStripProgressBar2.Value = 100
                ToolStripProgressBar2.Visible = False
                ToolStripStatusLabel2.Text = "Last update " & DateAndTime.Now.ToLocalTime
                rename()

                ' Source 0 is a download, so its message points to the symbol and the connection;
                ' other sources read local directories, so theirs points to the data directory.
                If baddata = 1 And numbase = 0 Then
                    scrolloption = ""
                    Panel13.SendToBack()
                    MsgBox("Unable to download the data for " & currentname & ". Please check the stock symbol and check your internet connection and then try again.", MsgBoxStyle.Information)
                ElseIf baddata = 1 And numbase > 0 Then
                    scrolloption = ""
                    Panel13.SendToBack()
                    If tabletop = 1 Or charttop = 1 Then
                        showstrip(2)
                    End If
                    MsgBox("Unable to create chart for " & currentname & ". Data maybe corrupted or this symbol is not listed in " & pdata & " data directory. Please select another stock symbol.", MsgBoxStyle.Information)
                Else
                    ' Reached with baddata 0 or 2, so short data still goes through showchart(0).
                    showchart(0)
                End If

                Panel9.SendToBack()
                Panel10.SendToBack()
                ' Timer9 ends up enabled on both the failure and the success path.
                If Timer9.Enabled = False Then
                    Timer9.Enabled = True
                End If

                Exit Sub
            End If


            ' Success path: at least 90 rows and baddata not 1.
            SplitContainer1.SendToBack()
            firstscroll = 0
            HScrollBar1.Minimum = 0
            HScrollBar1.Maximum = ichart.countlist(0)
            ' An empty scrolloption, set after a failure message, means jump to the newest bar;
            ' Value equals Maximum here.
            If scrolloption = "" Then
                scrolloption = "end"
                pushend = 0
                HScrollBar1.Value = ichart.countlist(0)

            End If

            ' When indicator1 is 0 and indicator2 is 0 or more, the first list item is checked.
            If indicator1 = 0 And indicator2 >= 0 Then
                indicator1 = 1
                CheckedListBox1.SetItemChecked(0, True)
            End If

            If ChartId = 1 Then
                buysell = 1
                percent = 1
            End If

            If percent = 1 Then
                Button5.Image = My.Resources.percentage_outline
            End If

            ' Intraday data whose last close is below 10, e.g. 9.5, is marked bad and the
            ' scroll-candle page is shown instead.
            If ichart.closelst(ichart.countlist(0) - 1) < 10 And pdata = "Intraday" Then
                baddata = 1
            End If

            tabControl(0, 1, 0)
            loader = 0
            rename()
            switch = 0
            Panel16.Visible = True
            Panel18.Visible = False
            Panel19.Visible = False
            WebBrowser3.SendToBack()
            CheckedListBox1.BringToFront()
            Panel7.BringToFront()
            Panel8.BringToFront()
            Panel11.BringToFront()


            Panel9.SendToBack()
            Panel10.SendToBack()
            Panel9.Visible = False
            Panel10.Visible = False

            Panel11.Visible = True
            Panel6.Visible = True
            Panel16.Visible = False

            Panel15.Visible = False
            Button9.Enabled = True
            CheckedListBox1.Visible = True
            Panel20.BringToFront()
            ComboBox2.BringToFront()
            Button15.BringToFront()
            Button15.Visible = True
            Button15.Enabled = True
            ComboBox2.Visible = True

            compare = 0
            Panel16.Height = ListBox7.Height - 30

            Button13.Image = My.Resources.backtest
            TableLayoutPanel1.RowStyles(2).Height = 2
            Label18.Text = "Select indicator below"
            Panel6.BringToFront()

            If chartcolor = 1 Then
                Label18.BackColor = Color.FromArgb(64, 64, 64)
                Label18.ForeColor = Color.White
                If indicatorselect > 0 Then
                    ' Moving the splitter by one pixel and back leaves its position unchanged but
                    ' makes both panels lay out again.
                    SplitContainer6.SplitterDistance += 1
                    SplitContainer6.SplitterDistance -= 1
                End If
            Else
                Label18.BackColor = Color.FromKnownColor(KnownColor.Control)
                Label18.ForeColor = Color.FromKnownColor(KnownColor.ControlText)

            End If
            indicatorselect = 0

            ToolStripProgressBar2.Value = 100
            ToolStripProgressBar2.Visible = False
            ToolStripStatusLabel2.Text = "Last update " & DateAndTime.Now.ToLocalTime

            If baddata = 1 Then
                WebBrowser2.DocumentText = ChartPageBuilder.gethtml("scrollcandlecode")
                WebBrowser2.Visible = True
                WebBrowser2.BringToFront()
                baddata = 1
            End If

            If tabletop = 1 Then
                DataGridView1.SendToBack()
                tabletop = 0
            End If
            If charttop = 1 Then
                charttop = 0
                WebBrowser3.SendToBack()
            End If
            Panel13.SendToBack()
            Panel14.SendToBack()
            ComboBox2.SelectionLength = 0

            If Timer9.Enabled = False Then
                Timer9.Enabled = True
            End If

            ' The last step time is indexed by lasttimestamp.Count - 1, not by countlist(0).
            Dim steptime_check As Double = ichart.steptimelst(ichart.lasttimestamp.Count - 1)

            ' A simulation starts only when BackgroundWorker9 is idle, runsim is positive,
            ' tradetype is 1, the data is good and steptime is not past the last step; And
            ' evaluates every condition.
            If BackgroundWorker9.IsBusy = False And runsim > 0 And tradetype = 1 And baddata = 0 And steptime <= steptime_check Then
                simrun = 0
                overclocking = 0
                targets.Clear()


                Panel9.Visible = False
                Panel9.SendToBack()
                PictureBox1.Visible = True
                ' The busy image sits 12 px left of Panel9's centre, e.g. left 100 and width 200
                ' give 188.
                PictureBox1.Left = Panel9.Left + Panel9.Width / 2 - 12
                PictureBox1.BringToFront()
                Label2.Text = ""
                Label4.Text = ""
                Label15.Text = ""
                Label16.Text = ""
                Label17.Text = ""
                Label20.Text = "           What is this?"

                If chartcolor = 1 Then
                    Label20.ForeColor = Color.White
                Else
                    Label20.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
                End If

                BackgroundWorker9.RunWorkerAsync()
            Else
                ' Without a simulation, the flag stops any running one, and Timer5 refreshes only
                ' good intraday data.
                TradingSimulator.cancelsimulation = True
                Panel9.Visible = False
                Panel10.Visible = False

                If baddata = 0 And pdata = "Intraday" Then
                    Timer5.Enabled = True
                End If

                showchart(0)
            End If

        Catch ex As Exception
            ' A failure while laying out clears loader and stops the intraday refresh.
            loader = 0
            Timer5.Enabled = False

        End Try
    End Sub

    ''' <summary>
    ''' With check on, the last close is compared with the last entry of nextsignalarray. A move of
    ''' more than 2 % clears the pending signals: limit 50 and close 51.5 is 3 % and clears them,
    ''' while 50.9 is 1.8 % and keeps them. With check off they are always cleared. steptime is
    ''' reset to the second-to-last row only when stepback is 0, and errors are swallowed.
    ''' </summary>
    Function newsymbolselected(Optional check As Boolean = True)
        Try
            If nextsignalarray.Count > 0 And check Then
                Dim limit As Double = nextsignalarray.Item(nextsignalarray.Count - 1)
                Dim lastprice As Double = ichart.closelst(ichart.countlist(0) - 1)
                If Math.Abs((lastprice - limit) / limit * 100) > 2 Then
                    nextsignalarray.Clear()
                    stoplossarray.Clear()
                    targetarray.Clear()
                    nextstartID = 0
                    If stepback = 0 Then
                        steptime = ichart.steptimelst(ichart.countlist(0) - 2)
                    End If
                End If

            ElseIf Not check Then

                nextsignalarray.Clear()
                stoplossarray.Clear()
                targetarray.Clear()
                nextstartID = 0

                If stepback = 0 Then
                    steptime = ichart.steptimelst(ichart.countlist(0) - 2)
                End If
            End If

        Catch
        End Try
    End Function

    ''' <summary>
    ''' Relabels the ten radio buttons for daily or intraday periods; daily mode also stops Timer5,
    ''' the intraday refresh, and timeinterval 1 checks RadioButton1.
    ''' </summary>
    Function rename()
        Try

            If pdata = "Daily" Then
                RadioButton1.Text = "Daily"
                RadioButton2.Text = "Five days"
                RadioButton3.Text = "Weekly"
                RadioButton4.Text = "Monthly"
                RadioButton5.Text = "Quarterly"
                RadioButton6.Text = "Intraday"
                Timer5.Enabled = False

                'account period

                RadioButton7.Text = "Six months"
                RadioButton8.Text = "One year"
                RadioButton9.Text = "Two years"
                RadioButton10.Text = "Five years"
            Else
                RadioButton1.Text = "1 minute"
                RadioButton2.Text = "2 minute"
                RadioButton3.Text = "5 minute"
                RadioButton4.Text = "15 minute"
                RadioButton5.Text = "1 hour"
                RadioButton6.Text = "End-of-Day"
                RadioButton7.Text = "1 day"
                RadioButton8.Text = "2 days"
                RadioButton9.Text = "3 days"
                RadioButton10.Text = "4 days"

            End If
            If timeinterval = 1 Then
                RadioButton1.Checked = True
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Stops only Timer7.
    ''' </summary>
    Function splitTimeroff()
        Timer7.Enabled = False
    End Function

    ''' <summary>
    ''' Stops Timer1 through Timer9.
    ''' </summary>
    Function TimersOff()
        Timer1.Enabled = False

        Timer2.Enabled = False
        Timer3.Enabled = False
        Timer4.Enabled = False
        Timer5.Enabled = False
        Timer6.Enabled = False
        Timer7.Enabled = False
        Timer8.Enabled = False
        Timer9.Enabled = False

    End Function

End Class
