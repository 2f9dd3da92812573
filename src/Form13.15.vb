Imports System.Threading
Imports System.IO
Imports TradingTools
Imports System.Drawing.Imaging
Imports System.Drawing
Imports System.ComponentModel
Partial Public Class Form13
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loads the next chart slot on the worker thread, chosen by ncharts. Slot 1 takes
    ''' currentsymbol/plotsymbol. Slots 2 to 4 take the searched entry
    ''' stocksymbol(splitsearch)/stockname(splitsearch). Slot 5 reloads splitchart1 with the
    ''' searched symbol and sets ncharts back to 2. Results reach RunWorkerCompleted only through
    ''' the shared spliterror, splitmessage, splitchart and ncharts fields.
    ''' </summary>
    Private Sub BackgroundWorker4_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker4.DoWork
        ' Status returned by the chosen load call, where 200 means success. It starts at 0, so an
        ' ncharts outside 1 to 5, or a pdata other than "Daily" or "Intraday", reaches the final
        ' check as a failure.
        Dim x As Integer
        Try
            ' Error and message flags are cleared before each load, so the completion handler only
            ' sees the outcome of this run.
            spliterror = 0
            BackgroundWorker9.CancelAsync()
            splitmessage = 0
            ' The data source decides the path. YAHOO fetches over the network and also requires a
            ' non-empty countlist. Any other source reads local files from eoddir or realdir.
            If database(numbase) = "YAHOO" Then 'yahoo
                If ncharts = 1 Then
                    If pdata = "Daily" Then
                        ' ichart.yahooresponse picks the API-style call (interval plus two zero
                        ' arguments) over the plain download for daily data.
                        If ichart.yahooresponse = True Then
                            x = splitchart1.YahooAPI(currentsymbol, plotsymbol, timeinterval, 0, 0)
                        Else
                            x = splitchart1.download(currentsymbol, plotsymbol)
                        End If
                    ElseIf pdata = "Intraday" Then
                        ' Intraday intervals get an "m" suffix, so a timeinterval of "5" is
                        ' requested as "5m".
                        x = splitchart1.intraday(currentsymbol, plotsymbol, timeinterval & "m")
                    End If
                    ' Failure on slot 1 forces x to 0 rather than raising alertTimercall, and
                    ' ncharts stays 1. The completion handler reads that combination as the view
                    ' never having opened.
                    If x <> 200 Or splitchart1.countlist = 0 Then
                        x = 0
                        MsgBox("Unable to plot data for this symbol.", MsgBoxStyle.Information)
                    Else
                        ' Only a successful load is built with create(50, 25, 3), and ncharts then
                        ' advances so the next run fills the following slot.
                        splitchart1.create(50, 25, 3)
                        ' If the second chart has no symbol yet, splitmessage is set to 1.
                        If splitchart2.currentsymbol = "" Then
                            splitmessage = 1
                        End If
                        ncharts = ncharts + 1
                    End If
                ElseIf ncharts = 2 Then
                    If pdata = "Daily" Then
                        If ichart.yahooresponse = True Then
                            x = splitchart2.DownloadYahooChart(stocksymbol(splitsearch), stockname(splitsearch), timeinterval, 0, 0)
                        Else
                            x = splitchart2.download(stocksymbol(splitsearch), stockname(splitsearch))
                        End If
                    ElseIf pdata = "Intraday" Then
                        x = splitchart2.intraday(stocksymbol(splitsearch), stockname(splitsearch), timeinterval & "m")
                    End If
                    If x <> 200 Or splitchart2.countlist = 0 Then
                        ' Failures on slots 2 to 5 raise alertTimercall and leave ncharts
                        ' unchanged, so the same slot is tried again next time.
                        alertTimercall = 1
                        MsgBox("Unable to plot data for this symbol.", MsgBoxStyle.Information)
                    Else
                        splitchart2.create(50, 25, 3)
                        ncharts = ncharts + 1
                    End If
                ElseIf ncharts = 3 Then
                    If pdata = "Daily" Then
                        If ichart.yahooresponse = True Then
                            x = splitchart3.DownloadChartHistory(stocksymbol(splitsearch), stockname(splitsearch), timeinterval, 0, 0)
                        Else
                            x = splitchart3.download(stocksymbol(splitsearch), stockname(splitsearch))
                        End If
                    ElseIf pdata = "Intraday" Then
                        x = splitchart3.intraday(stocksymbol(splitsearch), stockname(splitsearch), timeinterval & "m")
                    End If
                    If x <> 200 Or splitchart3.countlist = 0 Then
                        alertTimercall = 1
                        MsgBox("Unable to plot data for this symbol.", MsgBoxStyle.Information)
                    Else
                        splitchart3.create(50, 25, 3)
                        ncharts = ncharts + 1
                    End If
                ElseIf ncharts = 4 Then
                    If pdata = "Daily" Then
                        If ichart.yahooresponse = True Then
                            x = splitchart4.FetchYahooChart(stocksymbol(splitsearch), stockname(splitsearch), timeinterval, 0, 0)
                        Else
                            x = splitchart4.download(stocksymbol(splitsearch), stockname(splitsearch))
                        End If
                    ElseIf pdata = "Intraday" Then
                        x = splitchart4.intraday(stocksymbol(splitsearch), stockname(splitsearch), timeinterval & "m")
                    End If
                    If x <> 200 Or splitchart4.countlist = 0 Then
                        alertTimercall = 1
                        MsgBox("Unable to plot data for this symbol.", MsgBoxStyle.Information)
                    Else
                        splitchart4.create(50, 25, 3)
                        ncharts = ncharts + 1
                    End If
                ElseIf ncharts = 5 Then
                    If pdata = "Daily" Then
                        If ichart.yahooresponse = True Then
                            x = splitchart1.YahooAPI(stocksymbol(splitsearch), stockname(splitsearch), timeinterval, 0, 0)
                        Else
                            x = splitchart1.download(stocksymbol(splitsearch), stockname(splitsearch))
                        End If
                    ElseIf pdata = "Intraday" Then
                        x = splitchart1.intraday(stocksymbol(splitsearch), stockname(splitsearch), timeinterval & "m")
                    End If
                    If x <> 200 Or splitchart1.countlist = 0 Then
                        alertTimercall = 1
                        MsgBox("Unable to plot data for this symbol.", MsgBoxStyle.Information)
                    Else
                        splitchart1.create(50, 25, 3)
                        ' After the fourth slot the rotation wraps: slot 1 is replaced and ncharts
                        ' becomes 2, so slots 2 to 4 are overwritten in turn after it.
                        ncharts = 2
                    End If
                End If
            Else
                If ncharts = 1 Then
                    If pdata = "Daily" Then
                        ' Local daily data comes from eoddir. timeperiod is applied only after a
                        ' 200, with mode 0 for daily and 1 for intraday.
                        x = splitchart1.metadaily(currentsymbol, plotsymbol, eoddir)
                        If x = 200 Then
                            Call splitchart1.timeperiod(timeinterval, 0)
                        End If
                    ElseIf pdata = "Intraday" Then
                        x = splitchart1.metaday(currentsymbol, plotsymbol, realdir)
                        If x = 200 Then
                            Call splitchart1.timeperiod(timeinterval, 1)
                        End If
                    End If
                    If x <> 200 Then
                        alertTimercall = 1
                        splitchart1.currentsymbol = ""
                        MsgBox("Unable to plot data for this symbol.", MsgBoxStyle.Information)
                    Else
                        splitchart1.create(50, 25, 3)
                        If splitchart2.currentsymbol = "" Then
                            splitmessage = 1
                        End If
                        ncharts = ncharts + 1
                    End If
                ElseIf ncharts = 2 Then
                    If pdata = "Daily" Then
                        x = splitchart2.metadaily(stocksymbol(splitsearch), stockname(splitsearch), eoddir)
                        If x = 200 Then Call splitchart2.timeperiod(timeinterval, 0)
                    ElseIf pdata = "Intraday" Then
                        x = splitchart2.metaday(stocksymbol(splitsearch), stockname(splitsearch), realdir)
                        If x = 200 Then Call splitchart2.timeperiod(timeinterval, 1)
                    End If
                    If x <> 200 Then
                        alertTimercall = 1
                        splitchart2.currentsymbol = ""
                        MsgBox("Unable to plot data for this symbol.", MsgBoxStyle.Information)
                    Else
                        splitchart2.create(50, 25, 3)
                        ncharts = ncharts + 1
                    End If
                ElseIf ncharts = 3 Then
                    If pdata = "Daily" Then
                        x = splitchart3.metadaily(stocksymbol(splitsearch), stockname(splitsearch), eoddir)
                        If x = 200 Then Call splitchart3.timeperiod(timeinterval, 0)
                    ElseIf pdata = "Intraday" Then
                        x = splitchart3.metaday(stocksymbol(splitsearch), stockname(splitsearch), realdir)
                        If x = 200 Then Call splitchart3.timeperiod(timeinterval, 1)
                    End If
                    If x <> 200 Then
                        alertTimercall = 1
                        splitchart3.currentsymbol = ""
                        MsgBox("Unable to plot data for this symbol.", MsgBoxStyle.Information)
                    Else
                        splitchart3.create(50, 25, 3)
                        ncharts = ncharts + 1
                    End If
                ElseIf ncharts = 4 Then
                    If pdata = "Daily" Then
                        x = splitchart4.metadaily(stocksymbol(splitsearch), stockname(splitsearch), eoddir)
                        If x = 200 Then Call splitchart4.timeperiod(timeinterval, 0)
                    ElseIf pdata = "Intraday" Then
                        x = splitchart4.metaday(stocksymbol(splitsearch), stockname(splitsearch), realdir)
                        If x = 200 Then Call splitchart4.timeperiod(timeinterval, 1)
                    End If
                    If x <> 200 Then
                        alertTimercall = 1
                        splitchart4.currentsymbol = ""
                        MsgBox("Unable to plot data for this symbol.", MsgBoxStyle.Information)
                    Else
                        splitchart4.create(50, 25, 3)
                        ncharts = ncharts + 1
                    End If
                ElseIf ncharts = 5 Then
                    If pdata = "Daily" Then
                        x = splitchart1.metadaily(stocksymbol(splitsearch), stockname(splitsearch), eoddir)
                        If x = 200 Then Call splitchart1.timeperiod(timeinterval, 0)
                    ElseIf pdata = "Intraday" Then
                        x = splitchart1.metaday(stocksymbol(splitsearch), stockname(splitsearch), realdir)
                        If x = 200 Then Call splitchart1.timeperiod(timeinterval, 1)
                    End If
                    If x <> 200 Then
                        alertTimercall = 1
                        splitchart1.currentsymbol = ""
                        MsgBox("Unable to plot data for this symbol.", MsgBoxStyle.Information)
                    Else
                        splitchart1.create(50, 25, 3)
                        ncharts = 2
                    End If
                End If

            End If
            ' Any non-200 result, including an unmatched branch, is reported as spliterror = 1 and
            ' splitchart = 0.
            If x <> 200 Then
                spliterror = 1
                splitchart = 0
            End If
        Catch ex As Exception
            ' An exception from any download or create call is reported the same way as a failed
            ' status.
            spliterror = 1
            splitchart = 0
        End Try
    End Sub
    ''' <summary>
    ''' Runs on the UI thread after the load. It clears the loader, charttop, news, tabletop and
    ''' demo flags, then either leaves the view or draws the charts and shows the split-chart
    ''' panels.
    ''' </summary>
    Private Sub BackgroundWorker4_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker4.RunWorkerCompleted
        Try
            loader = 0
            charttop = 0
            news = 0
            tabletop = 0
            demo = 0
            ' With ncharts still 1 after an error, even the first chart failed. ncharts is reset
            ' to 0 and tabControl(0, 0, 0) is called before returning.
            If spliterror = 1 And ncharts = 1 Then
                ncharts = 0
                tabControl(0, 0, 0)
                Exit Sub
            End If
            ' countString + 1 = 1 holds only when the page contains no "splitchart" text. That
            ' first successful load builds a fresh page sized to the browser minus 35 by 75. Every
            ' other case, including an error on a later slot, refreshes through showmultiplechart.
            If countString(WebBrowser2.DocumentText, "splitchart") + 1 = 1 And spliterror = 0 Then
                WebBrowser2.DocumentText = ChartPageBuilder.multiplecharts(WebBrowser2.Width - 35, WebBrowser2.Height - 75, 1)
            Else
                Call showmultiplechart()
            End If

            compare = 0

            ' splitchart is set to 1 here even when a later slot failed, because the charts
            ' already on the page are still shown.
            splitchart = 1

            ' Timer8 is stopped once the split view is up.
            Timer8.Enabled = False 'stop timer

            Panel15.Visible = True
            Panel16.Visible = True
            Panel16.BringToFront()
            Panel15.BringToFront()
            Button15.Enabled = False
            ' Panel16 and GroupBox1 take Panel7's background colour.
            Panel16.BackColor = Panel7.BackColor
            GroupBox1.BackColor = Panel16.BackColor
            ToolStripStatusLabel2.Text = "Last update " & Now.ToLocalTime

            Button13.Image = My.Resources.backtest
            ' The search box goes back to its grey placeholder text after each load.
            TextBox1.Text = "Type stock name"
            TextBox1.ForeColor = Color.Gray
            ' Only intraday charts get periodic refresh through Timer7. Daily charts are drawn
            ' once.
            If pdata = "Intraday" Then Timer7.Enabled = True
            Call showstrip(3)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Periodic refresh for intraday split charts. It skips a tick while a load is running or while
    ''' the charttop, tabletop or news flags are set.
    ''' </summary>
    Private Sub Timer7_Tick(sender As System.Object, e As System.EventArgs) Handles Timer7.Tick
        Try
            If BackgroundWorker4.IsBusy = True Then Exit Sub
            If charttop = 1 Then Exit Sub
            If tabletop = 1 Then Exit Sub

            If news = 1 Then Exit Sub
            ' splitchart is set to 1 before the refresh runs.
            splitchart = 1
            ' Now.Hour > 8 And < 24 allows hours 9 through 23. A tick at 23:30 refreshes; a tick
            ' at 07:00 disables Timer7, which stays off until RunWorkerCompleted enables it again
            ' for intraday data.
            If Now.Hour > 8 And Now.Hour < 24 Then
                loader = 1
                If WebBrowser2.Visible = True Then
                    ' ncharts is recounted from the "splitchart" occurrences in whichever browser
                    ' is visible, so the refresh matches the page as drawn rather than the load
                    ' rotation.
                    ncharts = countString(WebBrowser2.DocumentText, "splitchart")
                ElseIf WebBrowser4.Visible = True Then
                    ncharts = countString(WebBrowser4.DocumentText, "splitchart")
                End If
                ' alertTimercall is raised, showmultiplechart runs, and BackgroundWorker5 is
                ' started.
                alertTimercall = 1
                Call showmultiplechart()
                BackgroundWorker5.RunWorkerAsync()

            Else
                Timer7.Enabled = False
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Opens the multiple-charts view with the current symbol in the first slot (ncharts = 1);
    ''' BackgroundWorker4 loads it and its completion handler draws the page. Reached from the
    ''' ALERTS tab and ToolStripButton39.
    ''' </summary>
    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click
        Try
            ' A second click while BackgroundWorker4 is still loading is ignored, which prevents
            ' RunWorkerAsync from being called on a busy worker.
            If BackgroundWorker4.IsBusy Then Exit Sub
            ' Timers 2, 3, 4, 5 and 8 and the split timers are turned off before the tab switch.
            Timer2.Enabled = False
            Timer3.Enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False
            Timer8.Enabled = False
            splitTimeroff()
            tabControl(2, 1)
            Button12.Image = My.Resources.multiplecharts_outline
            ' ncharts = 1 selects the first-slot branch in DoWork, which loads currentsymbol into
            ' splitchart1. The rotation for the following slots starts from there.
            ncharts = 1
            BackgroundWorker4.RunWorkerAsync()
        Catch ex As Exception
        End Try
    End Sub

End Class
