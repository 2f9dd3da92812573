' Drives the form's tabbed workspace. tabControl rebuilds the HTML tab strip for the chosen tab,
' resets or redraws the visible browser pages, then hands off to a per-tab handler or background
' worker. The fundamental tab runs through BackgroundWorker10: DoWork fetches statement, quote and
' report data in sequence and reports 10, 40, 70 and 100 percent to a status-bar progress bar, and
' the completion handler either shows the fundamental page or explains why data is missing. View
' mode is shared through form-level integer flags such as compare, fundamental, news, tabletop,
' charttop and demo, which each path sets or clears before switching views. Three owner-draw
' handlers colour list entries by rank or by portfolio membership, and showstrip restyles the
' layout and switches between panel layouts.
Imports System.Text.RegularExpressions

Partial Public Class Form13
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns no value. Every call paints the strips, panels and status bar light gray, then n
    ''' picks a layout: 1 only raises Panel1, 2 leaves compare mode and raises Panel1 with the side
    ''' panels and checklist shown, and 3 hides them and raises Panel12. Any other n only recolours.
    ''' Errors are swallowed.
    ''' </summary>
    Public Function showstrip(ByVal n As Integer)
        Try
            ToolStrip2.BackColor = Color.FromArgb(211, 211, 211)
            ToolStrip13.BackColor = Color.FromArgb(211, 211, 211)
            ToolStrip14.BackColor = Color.FromArgb(211, 211, 211)
            Panel1.BackColor = Color.FromArgb(211, 211, 211)
            Panel13.BackColor = Color.FromArgb(211, 211, 211)
            StatusStrip1.BackColor = Color.FromArgb(211, 211, 211)
            If n = 1 Then
                Panel1.BringToFront()
            ElseIf n = 2 Then
                ' Resetting compare means a later tabControl call no longer runs shownormalchart
                ' or treats COMPARE as a toggle-off.
                compare = 0
                DataGridView1.SendToBack()
                WebBrowser3.SendToBack()
                Panel13.SendToBack()
                Panel14.SendToBack()
                Panel1.BringToFront()
                Panel9.Show()
                Panel10.Show()
                Panel6.Show()
                CheckedListBox1.Show()
            ElseIf n = 3 Then
                Panel9.Hide()
                Panel10.Hide()
                Panel6.Hide()
                Panel12.BringToFront()
                CheckedListBox1.Hide()
            End If

        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Takes a tab index 0–6 (TECHNICAL, FUNDAMENTAL, ALERTS, STATUS, COMPARE, NEWS, DEMO).
    ''' tabsonly = 1 only rebuilds tabcode, and chart picks the status sub-view for tab 3. The outer
    ''' catch swallows any exception, including one thrown by a busy worker.
    ''' </summary>
    Public Function tabControl(ByVal tab As Integer, Optional ByVal tabsonly As Integer = 0, Optional ByVal chart As Integer = 0)
        Try
            ' CancelAsync only requests cancellation, so BackgroundWorker9 stops only if its own
            ' code checks CancellationPending.
            BackgroundWorker9.CancelAsync()
            WebBrowser3.ScrollBarsEnabled = False

            ' A fresh seven-slot array on each call clears the previous selection, and SetValue
            ' then marks only slot tab. A tab outside 0–6 makes SetValue throw. The outer catch
            ' then ends the call, and selectedtab and tabcode keep their old values.
            tabselect = {"", "", "", "", "", "", ""}
            tabselect.SetValue("selected", tab)

            selectedtab = tab

            ' Browsers wider than 800 pixels get seven tabs including DEMO, while narrower ones
            ' get six, so a selected DEMO tab shows no highlight there. Each link passes its index
            ' to window.external.tabControl, while the jQuery handler moves the 'selected' class
            ' on the client side.
            If WebBrowser2.Width > 800 Then
                tabcode = "<ul class='tabrow'>
  <a onclick='tabSelect(0)' href=''><li class='" & tabselect(0) & "'>TECHNICAL</li></a>
  <a onclick='tabSelect(1)' href=''><li class='" & tabselect(1) & "'>FUNDAMENTAL</li></a>
  <a onclick='tabSelect(2)' href=''><li class='" & tabselect(2) & "'>ALERTS</li></a>
  <a onclick='tabSelect(3)' href=''><li class='" & tabselect(3) & "'>STATUS</li></a>
  <a onclick='tabSelect(4)' href=''><li class='" & tabselect(4) & "'>COMPARE</li></a>
  <a onclick='tabSelect(5)' href=''><li class='" & tabselect(5) & "'>NEWS</li></a>
  <a onclick='tabSelect(6)' href=''><li class='" & tabselect(6) & "'>DEMO</li></a>
</ul>
<script>function tabSelect(e){window.external.tabControl(e)}$('li').click(function(e){e.preventDefault(),$('li').removeClass('selected'),$(this).addClass('selected')});
</script>"
            Else
                tabcode = "<ul class='tabrow'>
  <a onclick='tabSelect(0)' href=''><li class='" & tabselect(0) & "'>TECHNICAL</li></a>
  <a onclick='tabSelect(1)' href=''><li class='" & tabselect(1) & "'>FUNDAMENTAL</li></a>
  <a onclick='tabSelect(2)' href=''><li class='" & tabselect(2) & "'>ALERTS</li></a>
  <a onclick='tabSelect(3)' href=''><li class='" & tabselect(3) & "'>STATUS</li></a>
  <a onclick='tabSelect(4)' href=''><li class='" & tabselect(4) & "'>COMPARE</li></a>
  <a onclick='tabSelect(5)' href=''><li class='" & tabselect(5) & "'>NEWS</li></a>
</ul>
<script>function tabSelect(e){window.external.tabControl(e)}$('li').click(function(e){e.preventDefault(),$('li').removeClass('selected'),$(this).addClass('selected')});
</script>"

            End If

            ' Rebuild-only mode returns here, before any loading script, worker start or flag
            ' change.
            If tabsonly = 1 Then
                Exit Function
            Else
                ' This inner Try lets the tab dispatch below still run if a browser document is
                ' not ready and InvokeScript throws.
                Try
                    ' The "loading" script is called only on the first visible browser of
                    ' WebBrowser2 and WebBrowser4.
                    If WebBrowser2.Visible Then
                        WebBrowser2.Document.InvokeScript("loading")
                    ElseIf WebBrowser4.Visible Then
                        WebBrowser4.Document.InvokeScript("loading")
                    End If
                    ' While compare mode is on, every tab switch first redraws the normal chart.
                    ' For tab 4 this happens before the leave-compare branch below.
                    If compare = 1 Then
                        shownormalchart(1)
                    End If

                    If fundamental = 1 Or charttop = 1 Then
                        WebBrowser3.Document.InvokeScript("pageLoading")
                    End If
                    ' Leaving the news view clears the flag and gives WebBrowser1 a blank news
                    ' page 35 pixels narrower and 75 shorter than the browser, so 800×600 becomes
                    ' 765×525.
                    If news = 1 Then
                        news = 0
                        WebBrowser1.DocumentText = ChartPageBuilder.blankNews(WebBrowser1.Width - 35, WebBrowser1.Height - 75)
                        SplitContainer1.SendToBack()
                    End If
                    ' tabletop is not cleared here. WebBrowser3 gets the ChartPageBuilder.newstab
                    ' page and is raised above the grid.
                    If tabletop = 1 Then
                        DataGridView1.SendToBack()
                        WebBrowser3.DocumentText = ChartPageBuilder.newstab(WebBrowser3.Width - 35, WebBrowser3.Height - 75)
                        WebBrowser3.BringToFront()
                    End If

                Catch ex As Exception

                End Try

                ' Every tab disables Button9, and only TECHNICAL (case 0) enables it again.
                Button9.Enabled = False
                Panel16.Height = ListBox7.Height - 30
                Select Case tab
                    Case 0
                        fundamental = 0
                        Button9.Enabled = True
                        ' RunWorkerAsync throws if the worker is still busy, and the outer catch
                        ' swallows that, so a repeated click during a load starts nothing.
                        BackgroundWorker3.RunWorkerAsync()
                    Case 1
                        BackgroundWorker10.RunWorkerAsync()
                    Case 2
                        Button12_Click(Me, System.EventArgs.Empty)
                    Case 3
                        nextset = 0
                        ' chart values 0–3 map to the four status toolbar handlers. Any other
                        ' value leaves STATUS with only nextset reset.
                        Select Case chart
                            Case 0
                                ToolStripButton28_Click(Me, System.EventArgs.Empty)
                            Case 1
                                ToolStripButton32_Click(Me, System.EventArgs.Empty)
                            Case 2
                                ToolStripButton36_Click(Me, System.EventArgs.Empty)
                            Case 3
                                ToolStripButton44_Click(Me, System.EventArgs.Empty)
                        End Select
                    Case 4
                        Try
                            ' COMPARE works as a toggle: compare = 0 enters compare mode, and
                            ' compare = 1 leaves it and reloads the technical view through
                            ' BackgroundWorker3.
                            If compare = 0 Then
                                ' The current chart is redrawn first only when no table, chart
                                ' page or news view is on top. loader is 1 during that draw and 0
                                ' afterwards.
                                If tabletop = 0 And charttop = 0 And news = 0 Then
                                    loader = 1
                                    If splitchart = 1 Then
                                        showmultiplechart()
                                    Else
                                        showchart(0)
                                    End If
                                    loader = 0
                                End If

                                ' The other mode flags are cleared and compare is set, so later
                                ' calls see compare mode. Timers 2–5, 7 and 8 are stopped, and
                                ' comparesymbol keeps the symbol that was current on entry.
                                news = 0

                                compare = 1
                                splitchart = 0
                                demo = 0
                                tabletop = 0
                                charttop = 0
                                fundamental = 0
                                Timer2.Enabled = False
                                Timer3.Enabled = False
                                Timer4.Enabled = False
                                Timer5.Enabled = False
                                Timer7.Enabled = False
                                Timer8.Enabled = False
                                comparesymbol = currentsymbol
                                Panel16.Visible = False
                                Panel15.Visible = False
                                Panel20.SendToBack()
                                ComboBox2.SendToBack()
                                CheckedListBox1.SendToBack()

                                DataGridView1.SendToBack()
                                Panel16.Height = ListBox7.Height - 30

                                ' With no symbols in normalchart.normallist, RadioButton7 is
                                ' checked as the starting choice.
                                If normalchart.normallist.Count = 0 Then
                                    RadioButton7.Checked = True
                                End If

                                Button12.Image = My.Resources.multiplecharts
                                Button13.Image = My.Resources.backtest

                                ' Row 2 opens to 25 pixels in compare mode and collapses to 2 when
                                ' compare mode ends.
                                TableLayoutPanel1.RowStyles(2).Height = 25

                                TextBox1.Text = "Type stock name"
                                TextBox1.ForeColor = Color.Gray

                                ' Passing 1 as tabsonly only rebuilds the tab markup with COMPARE
                                ' selected and returns. Without it the call would see compare = 1,
                                ' run shownormalchart and take the leave-compare branch, undoing
                                ' the mode just entered.
                                tabControl(4, 1)

                                Button1.Image = My.Resources.candlestick
                                Button2.Image = My.Resources.line
                                Button3.Image = My.Resources.ohlc
                                Button5.Image = My.Resources.percentage
                                Button6.Image = My.Resources.percent
                                Button7.Image = My.Resources.trendline
                                Button8.Image = My.Resources.draw
                                Button9.Image = My.Resources.suspstance
                                Button10.Image = My.Resources.buysell
                                Button11.Image = My.Resources.Heikin

                                ' When compare symbols already exist, the accumulated script
                                ' string and the call counter are reset before BackgroundWorker8
                                ' rebuilds from the list. With none, BackgroundWorker7 runs
                                ' instead.
                                If normalchart.normallist.Count > 0 Then

                                    normalchart.ndata = "var data = ["
                                    normalchart.callcount = 0

                                    BackgroundWorker8.RunWorkerAsync()
                                Else
                                    BackgroundWorker7.RunWorkerAsync()
                                End If
                            Else
                                compare = 0
                                Button13.Image = My.Resources.backtest
                                TableLayoutPanel1.RowStyles(2).Height = 2
                                BackgroundWorker3.RunWorkerAsync()
                            End If

                        Catch ex As Exception

                        End Try
                    Case 5
                        ToolStripButton18_Click(Me, System.EventArgs.Empty)
                    Case 6
                        showdemo()
                End Select
            End If

        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Runs on a worker thread and checks cancellation only at entry, so a later CancelAsync does
    ''' not stop the fetch. Each stage gates the next: statementSummary, then quoteSummary, then
    ''' stockReports.
    ''' </summary>
    Private Sub BackgroundWorker10_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker10.DoWork
        Try
            Dim statementstatus As Integer = 0
            Dim quotestatus As Integer = 0
            Dim send2 As Integer = 0
            If BackgroundWorker10.CancellationPending = True Then
                Exit Sub
            End If

            BackgroundWorker9.CancelAsync()

            ' All flags are cleared before fetching, so no other view mode stays active while
            ' fundamental data loads.
            baddata = 0
            loader = 0
            splitchart = 0
            compare = 0
            suplevel = 0
            charttop = 0
            news = 0
            demo = 0

            Timer2.Enabled = False
            Timer3.Enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False
            splitTimeroff()

            If ToolStripComboBox1.Items.Count > 0 Then
                WebBrowser1.Stop()
            End If

            BackgroundWorker10.ReportProgress(10)

            statementstatus = funda.statementSummary(currentsymbol)
            BackgroundWorker10.ReportProgress(40)

            ' Only a status of 200 from statementSummary lets the fetch go on. Any other value
            ' sets baddata, reports 100 and ends early. For example, 200 followed by 404 from
            ' quoteSummary reports 10, 40, 70 and 100 and skips stockReports.
            If statementstatus = 200 Then
                quotestatus = funda.quoteSummary(currentsymbol)
            Else
                Timer4.Enabled = False
                Timer5.Enabled = False
                baddata = 1
                BackgroundWorker10.ReportProgress(100)
                Exit Sub
            End If
            BackgroundWorker10.ReportProgress(70)

            If quotestatus = 200 Then
                send2 = funda.stockReports(currentsymbol)
            End If
            BackgroundWorker10.ReportProgress(100)

        Catch ex As Exception
            ' On an exception, fundamental and loader are cleared and progress jumps to 100.
            ' RunWorkerCompleted still runs afterwards and decides from incomestatement.
            fundamental = 0
            loader = 0
            BackgroundWorker10.ReportProgress(100)
            Timer5.Enabled = False
        End Try
    End Sub

    ''' <summary>
    ''' Runs once for each ReportProgress call and resizes the status label each time. With
    ''' ToolStripProgressBar1 shown, a 1000-pixel client area and a 200-pixel bar give (1000 − 200)
    ''' / 2 + 50 = 450; with the bar hidden, 1000 / 2 + 150 = 650. The Double result is rounded when
    ''' it is stored as the Integer width.
    ''' </summary>
    Private Sub BackgroundWorker10_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker10.ProgressChanged
        Try

            With ToolStripStatusLabel1
                If ToolStripProgressBar1.Visible Then
                    .Width = ((Me.ClientRectangle.Width - ToolStripProgressBar1.Width) / 2) + 50
                Else
                    .Width = (Me.ClientRectangle.Width / 2) + 150
                End If
            End With

            ' The 0–100 range is set on every report, so the percentages 10, 40, 70 and 100 from
            ' DoWork always fit.
            ToolStripProgressBar2.Minimum = 0
            ToolStripProgressBar2.Maximum = 100
            ToolStripProgressBar2.Visible = True
            ToolStripProgressBar2.Value = e.ProgressPercentage
            ToolStripStatusLabel2.Text = ""

        Catch ex As Exception

        End Try
    End Sub

    Private Sub BackgroundWorker10_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker10.RunWorkerCompleted
        Try
            ' An income statement shorter than 50 characters counts as no data, whatever DoWork
            ' returned, yet fundamental is still set to 1. The message depends on the data source:
            ' under YAHOO, a symbol containing "^" is reported as an index, and any other symbol
            ' as missing data.
            If funda.incomestatement.Length < 50 Then
                ToolStripProgressBar2.Value = 100
                ToolStripProgressBar2.Visible = False
                fundamental = 1
                If database(numbase) = "YAHOO" Then

                    If currentsymbol.Contains("^") Then
                        MsgBox("Fundamental analysis is not available for " & currentname & " as it is an index. Please select a stock.", vbInformation)
                    Else
                        MsgBox("Data for fundamental analysis of " & currentname & " is not available. Please try another stock or check your internet connection and then try again.", vbInformation)
                    End If
                Else
                    MsgBox("Fundamental analysis of stocks are only available in Yahoo.", vbInformation)
                End If
            Else
                ' With data, WebBrowser3 shows the funda.whitePage output above the grid. Every
                ' other mode flag is cleared, the timers stop and any trading simulation is asked
                ' to cancel.
                WebBrowser3.DocumentText = funda.whitePage(currentsymbol)
                WebBrowser3.BringToFront()
                fundamental = 1
                news = 0
                baddata = 0
                loader = 0
                splitchart = 0
                demo = 0
                compare = 0
                tabletop = 0
                charttop = 0
                selchart = 0
                DataGridView1.SendToBack()
                Panel14.BringToFront()

                Timer2.Enabled = False
                Timer3.Enabled = False
                Timer4.Enabled = False
                Timer5.Enabled = False
                splitTimeroff()

                If ToolStripComboBox1.Items.Count > 0 Then
                    WebBrowser1.Stop()

                End If

                TradingSimulator.cancelsimulation = True

                ToolStripProgressBar2.Value = 100
                ToolStripProgressBar2.Visible = False

            End If

            ' Timer9 is switched on after either branch. If incomestatement is Nothing, the Length
            ' check throws first and the catch skips this line.
            If Timer9.Enabled = False Then Timer9.Enabled = True


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Owner-draw handler. A selected item uses the highlight text colour. Otherwise, when ranks
    ''' are loaded and scanlist is 0, a rank above zero draws green and zero or below draws red (3
    ''' is green, 0 is red); in all other cases the text is black. Ranks are read by item index, so
    ''' franklinrank must line up with the list, and an index past its end throws, leaving only the
    ''' background drawn.
    ''' </summary>
    Private Sub ListBox1_DrawItem(sender As Object, e As System.Windows.Forms.DrawItemEventArgs) Handles ListBox1.DrawItem
        Try
            e.DrawBackground()
            Dim myBrush As Brush = SystemBrushes.ControlText
            Dim myFont As Font = e.Font
            If (e.State And DrawItemState.Selected) > 0 Then
                myBrush = SystemBrushes.HighlightText
            Else
                If franklinrank.Count > 0 And scanlist = 0 Then
                    If franklinrank.Item(e.Index) > 0 Then
                        myBrush = Brushes.Green
                        myFont = New Font(myFont.FontFamily, myFont.Size, System.Drawing.FontStyle.Regular)
                    ElseIf franklinrank.Item(e.Index) <= 0 Then
                        myBrush = Brushes.Red
                        myFont = New Font(myFont.FontFamily, myFont.Size, System.Drawing.FontStyle.Regular)
                    End If
                Else
                    myBrush = Brushes.Black
                    myFont = New Font(myFont.FontFamily, myFont.Size, System.Drawing.FontStyle.Regular)
                End If
            End If
            e.Graphics.DrawString(ListBox1.Items(e.Index).ToString(), myFont, myBrush, e.Bounds.X, e.Bounds.Y)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same drawing as ListBox1 without ranking: highlight text when selected, black regular text
    ''' otherwise.
    ''' </summary>
    Private Sub ListBox2_DrawItem(sender As Object, e As System.Windows.Forms.DrawItemEventArgs) Handles ListBox2.DrawItem
        Try
            e.DrawBackground()
            Dim myBrush As Brush = SystemBrushes.ControlText
            Dim myFont As Font = e.Font
            If (e.State And DrawItemState.Selected) > 0 Then
                myBrush = SystemBrushes.HighlightText
            Else
                myBrush = Brushes.Black
                myFont = New Font(myFont.FontFamily, myFont.Size, System.Drawing.FontStyle.Regular)
            End If
            e.Graphics.DrawString(ListBox2.Items(e.Index).ToString(), myFont, myBrush, e.Bounds.X, e.Bounds.Y)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The sell entry is read by item index before any count check, so selllist needs an entry for
    ''' every list item. Otherwise the exception leaves only the background drawn.
    ''' </summary>
    Private Sub ListBox3_DrawItem(sender As Object, e As System.Windows.Forms.DrawItemEventArgs) Handles ListBox3.DrawItem
        Try
            e.DrawBackground()
            Dim myBrush As Brush = SystemBrushes.ControlText
            Dim sell As String
            Dim myFont As Font
            sell = selllist.Item(e.Index)
            myFont = e.Font
            If (e.State And DrawItemState.Selected) > 0 Then
                myBrush = SystemBrushes.HighlightText
            ElseIf selllist.Count > 0 Then

                ' An entry found in portsymbol draws red. An entry with no match keeps the default
                ' ControlText brush and the item's own font, not black.
                For Each line In portsymbol
                    ' The sell entry must equal a portfolio line, ignoring case, so characters
                    ' such as "." or "^" match themselves. The first matching line is enough to
                    ' colour the entry red.
                    If String.Equals(CStr(line), sell, StringComparison.OrdinalIgnoreCase) Then

                        myBrush = Brushes.Red
                        myFont = New Font(myFont.FontFamily, myFont.Size, System.Drawing.FontStyle.Regular)

                        Exit For
                    Else

                    End If


                Next

            Else
                myBrush = Brushes.Black
                myFont = New Font(myFont.FontFamily, myFont.Size, System.Drawing.FontStyle.Regular)

            End If
            e.Graphics.DrawString(ListBox3.Items(e.Index).ToString(), myFont, myBrush, e.Bounds.X, e.Bounds.Y)
        Catch ex As Exception

        End Try
    End Sub

End Class
