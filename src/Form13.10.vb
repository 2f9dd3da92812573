' Handles selection in the symbol list boxes and the database list box, keeps the side panels laid
' out as the splitter or form size changes, scrolls the chart with the mouse wheel and saves a
' screen capture of the chart as a PNG file. Each symbol list handler clears the other lists,
' resets shared mode flags, sets currentsymbol and currentname, then starts BackgroundWorker10
' when fundamental = 1 or BackgroundWorker3 otherwise. The database handler stops all the timers
' and then either rebuilds the default list or opens Form15 with the chosen database. Resize
' reuses the splitter handler so the layout rules live in one place.
Imports System.Drawing.Drawing2D
Imports System.Xml
Imports XYChartNet
Partial Public Class Form13
    Inherits System.Windows.Forms.Form
#Region "TREEVIEW AND DB LISTBOXES"
    ''' <summary>
    ''' ListBox1 maps its selected index into stocksymbol, so the box and that array must stay in
    ''' the same order; the other list handlers follow the same pattern with their own arrays.
    ''' </summary>
    Private Sub ListBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox1.SelectedIndexChanged
        Try
            ' This guard matters because ClearSelected on a sibling list raises that list's
            ' SelectedIndexChanged with index -1; without it each clear would start another load.
            If ListBox1.SelectedIndex >= 0 Then
                ListBox2.ClearSelected()
                ListBox3.ClearSelected()
                ListBox5.ClearSelected()
                ListBox6.ClearSelected()
                ListBox7.ClearSelected()
                ' Only this handler sends Panel9 and Panel10 to the back; the other symbol lists
                ' leave the panel order as it is.
                Panel9.SendToBack()
                Panel10.SendToBack()
                ' Resetting these three flags stops a previous CSV import or custom indicator mode
                ' from carrying over to the newly chosen symbol.
                suplevel = 0
                importcsv = 0
                customindicator = 0

                If fundamental = 1 Then
                    ' While the worker is busy the click is ignored: the list shows the new
                    ' selection but currentsymbol still holds the previous symbol.
                    If BackgroundWorker10.IsBusy <> True Then
                        ' A missing Document or script raises an exception that the empty Catch
                        ' swallows, so the load is then not started.
                        WebBrowser3.Document.InvokeScript("pageLoading")
                        ' The symbol and name are set before RunWorkerAsync so they are already in
                        ' place when the worker starts.
                        currentsymbol = stocksymbol(ListBox1.SelectedIndex)
                        currentname = ListBox1.SelectedItem
                        ' plotsymbol is set only by this list, so after a fundamentals load from
                        ' another list it still holds the last ListBox1 name.
                        plotsymbol = ListBox1.SelectedItem
                        BackgroundWorker10.RunWorkerAsync()
                    End If
                Else
                    ' Unlike the other lists, ListBox1 redraws only while loader = 0 and then sets
                    ' it to 1, so further ListBox1 picks skip this redraw until loader is set back
                    ' to 0; And evaluates both sides.
                    If ichart.countlist(0) > 0 And loader = 0 Then
                        loader = 1
                        showchart(0)
                    End If
                    If BackgroundWorker3.IsBusy <> True Then
                        ' Clearing dragtrendlinedata here keeps a trendline being dragged on the
                        ' old symbol from being applied to the new one.
                        newsymbolselected(False)
                        chartrefresh = False
                        dragtrendlinedata = ""
                        currentsymbol = stocksymbol(ListBox1.SelectedIndex)
                        currentname = ListBox1.SelectedItem
                        BackgroundWorker3.RunWorkerAsync()
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as ListBox1 using buylist, except that the redraw is not gated on loader and
    ''' plotsymbol is left alone.
    ''' </summary>
    Private Sub ListBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox2.SelectedIndexChanged
        Try
            If ListBox2.SelectedIndex >= 0 Then
                ListBox1.ClearSelected()
                ListBox3.ClearSelected()
                ListBox5.ClearSelected()
                ListBox6.ClearSelected()
                ListBox7.ClearSelected()
                suplevel = 0
                importcsv = 0
                customindicator = 0

                If fundamental = 1 Then
                    If BackgroundWorker10.IsBusy <> True Then
                        WebBrowser3.Document.InvokeScript("pageLoading")
                        currentsymbol = buylist(ListBox2.SelectedIndex)
                        currentname = ListBox2.SelectedItem
                        BackgroundWorker10.RunWorkerAsync()
                    End If
                Else
                    If ichart.countlist(0) > 0 Then
                        loader = 1
                        showchart(0)
                    End If
                    If BackgroundWorker3.IsBusy <> True Then
                        newsymbolselected(False)
                        chartrefresh = False
                        dragtrendlinedata = ""
                        currentsymbol = buylist(ListBox2.SelectedIndex)
                        currentname = ListBox2.SelectedItem
                        BackgroundWorker3.RunWorkerAsync()
                    End If
                End If
            End If
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Same flow using selllist, with the redraw not gated on loader.
    ''' </summary>
    Private Sub ListBox3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox3.SelectedIndexChanged
        Try
            If ListBox3.SelectedIndex >= 0 Then
                ListBox1.ClearSelected()
                ListBox2.ClearSelected()
                ListBox5.ClearSelected()
                ListBox6.ClearSelected()
                ListBox7.ClearSelected()
                suplevel = 0
                importcsv = 0
                customindicator = 0

                If fundamental = 1 Then
                    If BackgroundWorker10.IsBusy <> True Then
                        WebBrowser3.Document.InvokeScript("pageLoading")
                        currentsymbol = selllist(ListBox3.SelectedIndex)
                        currentname = ListBox3.SelectedItem
                        BackgroundWorker10.RunWorkerAsync()
                    End If
                Else
                    If ichart.countlist(0) > 0 Then
                        loader = 1
                        showchart(0)
                    End If
                    If BackgroundWorker3.IsBusy <> True Then
                        newsymbolselected(False)
                        chartrefresh = False
                        dragtrendlinedata = ""
                        currentsymbol = selllist(ListBox3.SelectedIndex)
                        currentname = ListBox3.SelectedItem
                        BackgroundWorker3.RunWorkerAsync()
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Switches the active database: index 0 restores the default list in place, and any other
    ''' index opens Form15 with that database after timers and state are reset.
    ''' </summary>
    Private Sub ListBox4_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox4.SelectedIndexChanged
        Try
            ' Choosing index 0 while numbase is already 0 does nothing; e.g. numbase = 0 and a
            ' click on entry 0 exits here.
            If ListBox4.SelectedIndex = numbase And numbase = 0 Then
                LB4cancel = False
                Exit Sub
            End If

            ' LB4cancel lets one reselection of the current numbase entry pass without effect;
            ' e.g. numbase = 3, LB4cancel = True and index set to 3 exits and clears the flag.
            If LB4cancel = True And ListBox4.SelectedIndex = numbase Then
                LB4cancel = False
                Exit Sub
            End If

            ' All polling timers are stopped before state is reset; this handler only changes
            ' their intervals afterwards and never enables them again.
            Timer2.Enabled = False
            Timer3.Enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False
            Timer6.Enabled = False
            Timer7.Enabled = False
            Timer8.Enabled = False
            Timer9.Enabled = False
            Form18.Close()

            scrolloption = "end"
            alertTimercall = 1
            ncharts = -1
            chartrefresh = False
            dragtrendlinedata = ""
            ' The default database path uses slower intervals: 180000 ms (3 minutes) for Timer2
            ' and Timer3 and 60000 ms for Timer5.
            If ListBox4.SelectedIndex = 0 Then
                importcsv = 0
                customindicator = 0
                customindicatorname = "Custom Indicator"
                ListBox1.ClearSelected()
                ListBox2.ClearSelected()
                ListBox3.ClearSelected()
                ListBox5.ClearSelected()
                ListBox6.ClearSelected()
                ListBox7.ClearSelected()
                Timer2.Interval = 180000
                Timer3.Interval = 180000
                Timer5.Interval = 60000
                callcount = 0
                normallist.Clear()
                numbase = 0
                createlist()
                clearAlerts()
                ' The script is invoked only when countString finds its name in the page text, so
                ' a page without pageLoading is not asked to run it.
                If WebBrowser3.Visible And countString(WebBrowser3.DocumentText, "pageLoading") Then
                    WebBrowser3.Document.InvokeScript("pageLoading")
                End If

                ' Setting the index raises ListBox1's handler, which loads the first symbol of the
                ' rebuilt list; the exit skips the Form15 path below.
                ListBox1.SelectedIndex = 0
                Exit Sub
            End If

            ' Reverting to index 0 re-enters this handler, which takes the default path above, or
            ' exits at the first guard if numbase is already 0.
            If ToolStripProgressBar1.Value > 0 Then
                MsgBox("The stock filter is running. Please stop the stock filter or wait for it to complete before changing the database.", MsgBoxStyle.Exclamation)
                ListBox4.SelectedIndex = 0
                Exit Sub
            End If
            ' These 30000 ms defaults stand whenever settings.xml is missing, unreadable or lacks
            ' exactly one TIMER node.
            Timer2.Interval = 30000
            Timer3.Interval = 30000
            Timer5.Interval = 30000
            Timer8.Interval = 30000
            Timer7.Interval = 30000
            Timer9.Interval = 30000
            Try
                ' settings.xml is resolved against the current working directory, not the
                ' executable's folder.
                _xmlDocument.Load("settings.xml")
                Dim xmlnode1 As XmlNodeList = _xmlDocument.SelectNodes("settings/TIMER")
                Dim nodecount1 As Integer = xmlnode1.Count
                ' Values are applied only with exactly one TIMER node; two or more nodes leave
                ' every timer at 30000 ms.
                If nodecount1 = 1 Then
                    For Each node As XmlNode In xmlnode1
                        ' Setting values are seconds: timer5 drives Timer9, Timer7, Timer5 and
                        ' Timer8, timer3 drives Timer3 and timer1 drives Timer2; e.g. "15" gives
                        ' 15000 ms. Non-numeric text, a missing element or a value of 0 or less
                        ' throws, the Catch leaves the intervals set so far and the rest keep
                        ' 30000, and the clamp below is skipped.
                        Timer9.Interval = CDbl(node.Item("timer5").InnerText) * 1000
                        Timer7.Interval = CDbl(node.Item("timer5").InnerText) * 1000
                        Timer5.Interval = CDbl(node.Item("timer5").InnerText) * 1000
                        Timer8.Interval = CDbl(node.Item("timer5").InnerText) * 1000
                        Timer3.Interval = CDbl(node.Item("timer3").InnerText) * 1000
                        Timer2.Interval = CDbl(node.Item("timer1").InnerText) * 1000
                    Next
                    ' Anything under 10 seconds falls back to 30 seconds; e.g. "5" gives 5000 ms,
                    ' which becomes 30000.
                    If Timer2.Interval < 10000 Then
                        Timer2.Interval = 30000
                    End If
                    If Timer3.Interval < 10000 Then
                        Timer3.Interval = 30000
                    End If
                    If Timer5.Interval < 10000 Then
                        Timer5.Interval = 30000
                    End If
                    If Timer7.Interval < 10000 Then
                        Timer7.Interval = 30000
                    End If
                    If Timer9.Interval < 10000 Then
                        Timer9.Interval = 30000
                    End If
                    If Timer8.Interval < 10000 Then
                        Timer8.Interval = 30000
                    End If
                End If
            Catch ex As Exception

            End Try
            ' The cancel flag is cleared so the next reselection of the current entry is handled
            ' normally.
            LB4cancel = False
            newsymbolselected(False)
            ' The database entry and its list index are passed to Form15 before it is shown.
            Form15.dbase = database(ListBox4.SelectedIndex)
            Form15.ndbase = ListBox4.SelectedIndex
            Form15.Show()
            ' customindicator and importcsv are not reset on this path, so the tab chosen reflects
            ' the mode active before the switch; with neither set, Form15 keeps its current tab.
            If customindicator > 0 Then
                Form15.TabControl1.SelectTab(2)
            ElseIf customindicator = 0 And importcsv = 1 Then
                Form15.TabControl1.SelectTab(1)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' A click clears the flag that lets a reselection of the numbase entry be skipped, so a
    ''' clicked entry goes through the full handler.
    ''' </summary>
    Private Sub ListBox4_Click(sender As Object, e As EventArgs) Handles ListBox4.Click
        LB4cancel = False
    End Sub

    ''' <summary>
    ''' Same flow using portsymbol, with the redraw not gated on loader.
    ''' </summary>
    Private Sub ListBox5_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox5.SelectedIndexChanged
        Try
            If ListBox5.SelectedIndex >= 0 Then
                ListBox1.ClearSelected()
                ListBox2.ClearSelected()
                ListBox3.ClearSelected()
                ListBox6.ClearSelected()
                ListBox7.ClearSelected()
                suplevel = 0
                importcsv = 0
                customindicator = 0

                If fundamental = 1 Then
                    If BackgroundWorker10.IsBusy <> True Then
                        WebBrowser3.Document.InvokeScript("pageLoading")
                        currentsymbol = portsymbol(ListBox5.SelectedIndex)
                        currentname = ListBox5.SelectedItem
                        BackgroundWorker10.RunWorkerAsync()
                    End If
                Else
                    If ichart.countlist(0) > 0 Then
                        loader = 1
                        showchart(0)
                    End If
                    If BackgroundWorker3.IsBusy <> True Then
                        newsymbolselected(False)
                        chartrefresh = False
                        dragtrendlinedata = ""
                        currentsymbol = portsymbol(ListBox5.SelectedIndex)
                        currentname = ListBox5.SelectedItem
                        BackgroundWorker3.RunWorkerAsync()
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same flow using watchsymbol, with the redraw not gated on loader.
    ''' </summary>
    Private Sub ListBox6_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox6.SelectedIndexChanged
        Try
            If ListBox6.SelectedIndex >= 0 Then
                ListBox1.ClearSelected()
                ListBox2.ClearSelected()
                ListBox3.ClearSelected()
                ListBox5.ClearSelected()
                ListBox7.ClearSelected()
                suplevel = 0
                importcsv = 0
                customindicator = 0

                If fundamental = 1 Then
                    If BackgroundWorker10.IsBusy <> True Then
                        WebBrowser3.Document.InvokeScript("pageLoading")
                        currentsymbol = watchsymbol(ListBox6.SelectedIndex)
                        currentname = ListBox6.SelectedItem
                        BackgroundWorker10.RunWorkerAsync()
                    End If
                Else
                    If ichart.countlist(0) > 0 Then
                        loader = 1
                        showchart(0)
                    End If
                    If BackgroundWorker3.IsBusy <> True Then
                        newsymbolselected(False)
                        chartrefresh = False
                        dragtrendlinedata = ""
                        currentsymbol = watchsymbol(ListBox6.SelectedIndex)
                        currentname = ListBox6.SelectedItem
                        BackgroundWorker3.RunWorkerAsync()
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same flow using tbook, with the redraw not gated on loader.
    ''' </summary>
    Private Sub ListBox7_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox7.SelectedIndexChanged
        Try
            If ListBox7.SelectedIndex >= 0 Then
                ListBox1.ClearSelected()
                ListBox2.ClearSelected()
                ListBox3.ClearSelected()
                ListBox5.ClearSelected()
                ListBox6.ClearSelected()
                suplevel = 0
                importcsv = 0
                customindicator = 0

                If fundamental = 1 Then
                    If BackgroundWorker10.IsBusy <> True Then
                        WebBrowser3.Document.InvokeScript("pageLoading")
                        currentsymbol = tbook(ListBox7.SelectedIndex)
                        currentname = ListBox7.SelectedItem
                        BackgroundWorker10.RunWorkerAsync()
                    End If
                Else
                    If ichart.countlist(0) > 0 Then
                        loader = 1
                        showchart(0)
                    End If
                    If BackgroundWorker3.IsBusy <> True Then
                        newsymbolselected(False)
                        chartrefresh = False
                        dragtrendlinedata = ""
                        currentsymbol = tbook(ListBox7.SelectedIndex)
                        currentname = ListBox7.SelectedItem
                        BackgroundWorker3.RunWorkerAsync()
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "MAKE RESIZABLE PANELS"

    ''' <summary>
    ''' Lays out the right-hand controls from the splitter and redraws the chart for the current
    ''' mode; it reads neither argument, so it can be called with Nothing.
    ''' </summary>
    Private Sub SplitContainer6_SplitterMoved(sender As Object, e As SplitterEventArgs) Handles SplitContainer6.SplitterMoved
        Try
            With CheckedListBox1
                ' CheckedListBox1 sits 10 px right of the splitter and takes 92% of Panel2; e.g. a
                ' 500 px Panel2 gives a width of 460.
                .Left = SplitContainer6.Left + SplitContainer6.SplitterDistance + 10
                .Width = SplitContainer6.Panel2.Width * 0.92
            End With
            ' Every overlay panel shares CheckedListBox1's width and starts 2 px to its left, so
            ' whichever panel is in front lines up with the list.
            Panel6.Left = CheckedListBox1.Left - 2
            Panel7.Left = CheckedListBox1.Left - 2
            Panel8.Left = CheckedListBox1.Left - 2
            Panel9.Left = CheckedListBox1.Left - 2
            Panel10.Left = CheckedListBox1.Left - 2
            Panel11.Left = CheckedListBox1.Left - 2
            Panel15.Left = CheckedListBox1.Left - 2
            Panel16.Left = CheckedListBox1.Left - 2
            Panel18.Left = CheckedListBox1.Left - 2
            Panel19.Left = CheckedListBox1.Left - 2
            Panel20.Left = CheckedListBox1.Left - 2
            ComboBox2.Left = CheckedListBox1.Left
            Panel1.Width = SplitContainer6.Panel1.Width
            Panel6.Width = CheckedListBox1.Width
            Panel7.Width = CheckedListBox1.Width
            Panel8.Width = CheckedListBox1.Width
            Panel9.Width = CheckedListBox1.Width
            Panel10.Width = CheckedListBox1.Width
            Panel11.Width = CheckedListBox1.Width
            Panel15.Width = CheckedListBox1.Width
            Panel16.Width = CheckedListBox1.Width
            Panel18.Width = CheckedListBox1.Width
            Panel19.Width = CheckedListBox1.Width
            Panel20.Width = CheckedListBox1.Width
            Panel9.SendToBack()
            Panel10.SendToBack()

            ' The chart is redrawn only when no table, status chart or comparison view is in
            ' front; a single chart needs totalrecords > 0, and split mode draws all its charts.
            If tabletop = 0 And charttop = 0 And compare = 0 Then
                If splitchart = 0 Then
                    If totalrecords > 0 Then
                        showchart(0)
                    End If
                Else
                    showmultiplechart()
                End If
            ElseIf compare = 1 Then
                shownormalchart(3)
            End If

            ' The scroll bar is kept 110 px narrower than the chart browser; ComboBox2 is 30 px
            ' and TextBox1 10 px narrower than FlowLayoutPanel2.
            HScrollBar1.Width = WebBrowser2.Width - 110
            ComboBox2.Width = FlowLayoutPanel2.Width - 10 - 20
            TextBox1.Width = FlowLayoutPanel2.Width - 10
            ' Since ComboBox2.Left equals Panel7.Left + 2, this puts Button15 at ComboBox2's right
            ' edge when both share a parent.
            Button15.Left = Panel7.Left + ComboBox2.Width + 2
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Re-lays the side panels and redraws the chart as a moved splitter does; an open status
    ''' chart is rebuilt at the new size from the data already read.
    ''' </summary>
    Private Sub Form13_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Try
            ' Resizes while InitializeComponent scales the form come before the panels are laid out.
            If Not IsHandleCreated Then Exit Sub
            ' Running the splitter handler first lays out the panels at the new size before the
            ' status chart is rebuilt.
            SplitContainer6_SplitterMoved(Me, Nothing)
            If charttop = 1 Then
                ' Trade data must be read before the page is built; the chart is made 35 px
                ' narrower and 75 px shorter than the browser.
                GetTradeData(1)
                WebBrowser3.DocumentText = ChartPageBuilder.statuschart(WebBrowser3.Width - 35, WebBrowser3.Height - 75, 0, 1)
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Scroll Charts"
    ''' <summary>
    ''' Scrolls the single chart by the wheel, but does nothing on bad data, in split mode or in
    ''' compare mode.
    ''' </summary>
    Private Sub SplitContainer6_MouseWheel(sender As Object, e As MouseEventArgs) Handles SplitContainer6.MouseWheel
        Try
            If baddata = 1 Then
                Exit Sub
            End If
            If splitchart = 1 Then
                Exit Sub
            End If
            If compare = 1 Then
                Exit Sub
            End If
            Dim mouseresolution As Double = 0.5
            ' scrollstep is taken before the resolution can drop, so it always uses 0.5; e.g. a
            ' 120 notch gives 60.
            scrollstep = e.Delta * mouseresolution
            ' Charts with fewer than 90 bars move a tenth as fast: a 120 notch moves 6 bars
            ' instead of 60.
            If ichart.countlist(0) < 90 Then
                mouseresolution = 0.05
            End If
            ' A step that stays below the last bar index is applied, held at the bar's Minimum; a
            ' step that reaches or passes the last bar pins the view to the end below.
            If HScrollBar1.Value + e.Delta * mouseresolution < ichart.countlist(0) - 1 Then
                HScrollBar1.Value = Math.Max(HScrollBar1.Minimum, HScrollBar1.Value + e.Delta * mouseresolution)
                ' pushend counts wheel pushes past the end. While it is above 0, each notch that
                ' lands inside the range lowers it by one and pins the view back to the last bar,
                ' so leaving the end takes pushend notches.
                If pushend > 0 Then
                    LinkLabel5.Text = "OK"
                    pushend -= 1
                    scrolloption = "last"
                    ' Once the count reaches 0, the step just applied is kept and scrolling
                    ' resumes with "next".
                    If pushend = 0 Then
                        scrolloption = "next"
                    Else
                        HScrollBar1.Value = ichart.countlist(0) - 1
                    End If
                Else
                    ' The three LinkLabel5 texts record which branch the last notch took.
                    LinkLabel5.Text = "OK1"
                    scrolloption = "next"
                    pushend = 0
                End If
            Else
                LinkLabel5.Text = "OK2"
                HScrollBar1.Value = ichart.countlist(0) - 1
                scrolloption = "last"

                ' Pushing forward past the end after more than two pushes adds 2 instead of 1;
                ' e.g. pushend = 3 becomes 5, so five backward notches are needed to leave the
                ' end.
                If e.Delta > 0 And pushend > 2 Then
                    pushend += 2
                Else
                    pushend += 1
                End If
            End If
            ' Every accepted notch, including those pinned at the end, redraws the chart.
            firstscroll = 1
            showchart(0)
        Catch ex As Exception
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Saves part of the screen around the active window to a PNG file chosen by the user.
    ''' </summary>
    Private Sub ToolStripButton24_Click(sender As Object, e As EventArgs) Handles ToolStripButton24.Click
        Try
            Dim R As New RECT
            GetWindowRect(GetActiveWindow(), R)
            Dim capturewidth
            ' The full split container is captured when a table, status chart, fundamentals, news
            ' or demo view is shown; otherwise only the chart browser's width is captured.
            If tabletop = 1 Or charttop = 1 Or fundamental = 1 Or news = 1 Or demo = 1 Then
                capturewidth = SplitContainer6.Width
            Else
                capturewidth = WebBrowser2.Width
            End If


            ' A width or height of 0 or less makes the Bitmap constructor throw, which the Catch
            ' reports to the user.
            Dim resultBMP As Bitmap = New Bitmap(capturewidth, WebBrowser2.Height - 25)

            ' create a graphics object from the image
            Dim gr As Graphics = Graphics.FromImage(resultBMP)

            ' take a screenshot of the screen area just around
            ' the form, and save it to the graphics object
            gr.CopyFromScreen(New Point(R.wLeft + 134, R.wTop + 65), Point.Empty, resultBMP.Size)
            gr.Dispose()

            ' show the SaveFileDialog
            SaveFileDialog1.Filter = "PNG Files (*.png*)|*.png"
            ' Cancelling the dialog discards the capture without writing any file.
            If SaveFileDialog1.ShowDialog = DialogResult.OK Then
                If SaveFileDialog1.FileName <> "" Then
                    resultBMP.Save(SaveFileDialog1.FileName)
                End If
            End If
            resultBMP.Dispose()
        Catch ex As Exception
            ' Unlike the list handlers, which swallow errors, this handler tells the user why the
            ' save failed.
            MsgBox("The chart image could not be saved: " & ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub


End Class
