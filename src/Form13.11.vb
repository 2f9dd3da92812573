' Handles the chart toolbar on the main form: printing a screen capture of the chart area, panning
' and zooming, reloading, and rebuilding the chart pages shown in two embedded browsers. The print
' buttons copy a screen region to printme.png, and the PrintPage handler later draws that file, so
' the capture must be saved before printing starts. Pan and zoom handlers change shared form state
' (splitstart, compareselect, HScrollBar1, brushstart and brushend, pushend, scrolloption) and
' then call showchart or showmultiplechart to redraw. The show methods pick a page from the view
' flags. When loader is 1 they run a "loading" script on the visible browser; otherwise they write
' the new page into the other browser after sending it to the back. GetBrushEnd accepts a
' "start,end" string and stores it as the visible range.
Imports System.Management
Imports System.Drawing.Text
Imports System.Security
Imports Microsoft.VisualBasic.Devices
Imports System.Net.Mail
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Partial Public Class Form13
    Inherits Form

    ''' <summary>
    ''' Captures the chart area of the active window, then opens page setup and print preview. The
    ''' capture starts 134 pixels right of and 65 pixels down from the window's top-left corner, and
    ''' its height is WebBrowser2's height less 25. Any error outside the save step is swallowed
    ''' with no message.
    ''' </summary>
    Private Sub ToolStripButton53_Click(sender As Object, e As EventArgs) Handles ToolStripButton53.Click
        Try
            Dim rcWeb As RECT = New RECT
            ' GetWindowRect fills rcWeb with the active window's screen rectangle, which is the
            ' origin for CopyFromScreen. Because only on-screen pixels are copied, anything
            ' covering that area ends up in the capture.
            GetWindowRect(GetActiveWindow(), rcWeb)
            ' capturewidth is the split container's width when a table, chart, fundamental, news or
            ' demo view is up, and the chart browser's width otherwise.
            Dim capturewidth

            If tabletop = 1 Or charttop = 1 Or fundamental = 1 Or news = 1 Or demo = 1 Then
                capturewidth = SplitContainer6.Width
            Else
                capturewidth = WebBrowser2.Width
            End If
            ' CInt is needed because capturewidth has no declared type. If WebBrowser2 is 25
            ' pixels high or less, the Bitmap height is zero or negative and the constructor
            ' throws into the outer Catch.
            Dim pic As New Bitmap(CInt(capturewidth), WebBrowser2.Height - 25)

            Dim gr As Graphics = Graphics.FromImage(pic)

            gr.CopyFromScreen(New Point((rcWeb.wLeft + 134), (rcWeb.wTop + 65)), Point.Empty, pic.Size)
            Try
                ' The file is saved to a relative path, so it lands in the current working
                ' directory, and PrintPage reads the same name. If saving fails, no dialog opens.
                pic.Save("printme.png")
            Catch ex As Exception
                gr.Dispose()
                pic.Dispose()
                MsgBox(ex.Message, MsgBoxStyle.Exclamation)
                Exit Sub
            End Try

            gr.Dispose()
            pic.Dispose()
            ' The result of page setup is ignored, so the preview opens whether the user presses
            ' OK or Cancel.
            PageSetupDialog1.ShowDialog()
            PrintPreviewDialog1.ShowDialog()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Makes the same capture as ToolStripButton53 but sends it to the printer. PrintDocument1
    ''' prints only when the print dialog returns OK, and PrintPage then draws the saved file.
    ''' </summary>
    Private Sub ToolStripButton52_Click(sender As Object, e As EventArgs) Handles ToolStripButton52.Click
        Try
            Dim rcWeb As RECT = New RECT
            GetWindowRect(GetActiveWindow(), rcWeb)
            Dim capturewidth

            If tabletop = 1 Or charttop = 1 Or fundamental = 1 Or news = 1 Or demo = 1 Then
                capturewidth = SplitContainer6.Width
            Else
                capturewidth = WebBrowser2.Width
            End If
            Dim pic As New Bitmap(CInt(capturewidth), WebBrowser2.Height - 25)

            Dim gr As Graphics = Graphics.FromImage(pic)

            gr.CopyFromScreen(New Point((rcWeb.wLeft + 134), (rcWeb.wTop + 65)), Point.Empty, pic.Size)
            Try
                pic.Save("printme.png")
            Catch ex As Exception
                gr.Dispose()
                pic.Dispose()
                MsgBox(ex.Message, MsgBoxStyle.Exclamation)
                Exit Sub
            End Try

            gr.Dispose()
            pic.Dispose()
            If PrintDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                PrintDocument1.Print()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Draws printme.png at the page's top-left corner at its own size, with no scaling, and
    ''' reports a single page. The Using block releases the file after drawing, so the next capture
    ''' can overwrite it.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Try
            Dim gr As Graphics = e.Graphics()
            Using img As Image = System.Drawing.Bitmap.FromFile("printme.png")
                gr.DrawImage(img, 0, 0)
            End Using
            gr.Dispose()
            e.HasMorePages = False
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The left-arrow action depends on the view. In split view it moves splitstart back by 15,
    ''' with a floor of 0. In compare view it raises compareselect by one within 1..4 and selects
    ''' the matching radio button. Otherwise it scrolls the single chart by -120.
    ''' </summary>
    Private Sub ToolStripButton58_Click(sender As Object, e As EventArgs) Handles ToolStripButton58.Click
        Try
            If splitchart = 1 Then
                splitstart -= 15
                If splitstart < 0 Then splitstart = 0
                alertTimercall = 1
                showmultiplechart()
            ElseIf compare = 1 Then
                ' Out-of-range values are clamped and the handler exits without reselecting. For
                ' example, compareselect 4 becomes 5, is set back to 4, and nothing changes on
                ' screen.
                compareselect += 1
                If compareselect <= 0 Then
                    compareselect = 1
                    Exit Sub
                End If
                If compareselect > 4 Then
                    compareselect = 4
                    Exit Sub
                End If
                ' Setting Checked does not raise Click, so each line also calls the click handler
                ' directly to apply the selection.
                If compareselect = 1 Then RadioButton7.Checked = True : RadioButton7_Click(Me, e)
                If compareselect = 2 Then RadioButton8.Checked = True : RadioButton8_Click(Me, e)
                If compareselect = 3 Then RadioButton9.Checked = True : RadioButton9_Click(Me, e)
                If compareselect = 4 Then RadioButton10.Checked = True : RadioButton10_Click(Me, e)
            Else
                If currentsymbol <> "" Then scrollpage(-120)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Mirrors ToolStripButton58: splitstart grows by 15, compareselect drops by one, and the
    ''' single chart scrolls by +120.
    ''' </summary>
    Private Sub ToolStripButton59_Click(sender As Object, e As EventArgs) Handles ToolStripButton59.Click
        Try
            If splitchart = 1 Then
                splitstart += 15
                ' Values above 100 drop to 90, not 100. For example, 90 + 15 = 105 becomes 90,
                ' while 85 + 15 = 100 is kept.
                If splitstart > 100 Then splitstart = 90
                alertTimercall = 1
                showmultiplechart()
            ElseIf compare = 1 Then
                compareselect -= 1
                If compareselect <= 0 Then
                    compareselect = 1
                    Exit Sub
                End If
                If compareselect > 4 Then
                    compareselect = 4
                    Exit Sub
                End If
                If compareselect = 1 Then RadioButton7.Checked = True : RadioButton7_Click(Me, e)
                If compareselect = 2 Then RadioButton8.Checked = True : RadioButton8_Click(Me, e)
                If compareselect = 3 Then RadioButton9.Checked = True : RadioButton9_Click(Me, e)
                If compareselect = 4 Then RadioButton10.Checked = True : RadioButton10_Click(Me, e)
            Else
                If currentsymbol <> "" Then scrollpage(120)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Moves HScrollBar1 by a fraction of delta and redraws the single chart; it does nothing with
    ''' bad data or in split or compare view. pushend counts pushes past the last point, and
    ''' scrolloption records whether the view is pinned to the end ("last") or free ("next").
    ''' </summary>
    Function scrollpage(delta As Integer)
        Try
            If baddata = 1 Then Exit Function
            If splitchart = 1 Then Exit Function
            If compare = 1 Then Exit Function
            Dim n As Double = 0.5
            ' scrollstep is set before n can drop to 0.05, so it is always half of delta, e.g. -60
            ' for a delta of -120.
            scrollstep = delta * n
            ' With fewer than 90 points the step shrinks tenfold: a delta of 120 moves 6 positions
            ' instead of 60.
            If ichart.countlist(0) < 90 Then n = 0.05
            If HScrollBar1.Value + (delta * n) < ichart.countlist(0) - 1 Then
                ' A step below the bar's Minimum stops at Minimum.
                HScrollBar1.Value = Math.Max(HScrollBar1.Minimum, HScrollBar1.Value + delta * n)
                ' While pushend is above zero, each in-range scroll only lowers pushend by one and
                ' snaps the bar back to the end. With pushend at 3, the first two scrolls snap
                ' back and the third one moves.
                If pushend > 0 Then
                    LinkLabel5.Text = "OK"
                    pushend -= 1
                    scrolloption = "last"
                    If pushend = 0 Then scrolloption = "next" Else HScrollBar1.Value = ichart.countlist(0) - 1
                Else
                    LinkLabel5.Text = "OK1"
                    scrolloption = "next"
                    pushend = 0
                End If
            Else
                LinkLabel5.Text = "OK2"
                HScrollBar1.Value = ichart.countlist(0) - 1
                scrolloption = "last"
                ' Pushing right again when pushend is above 2 adds 2, so 3 becomes 5 and then 7,
                ' and more scrolls back are needed to leave the end.
                If delta > 0 And pushend > 2 Then
                    pushend += 2
                Else
                    pushend += 1
                End If
            End If
            ' With firstscroll set to 1, GetBrushEnd ignores ranges whose start is 0 or less until
            ' a positive start arrives.
            firstscroll = 1
            showchart()
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Zooms in by narrowing the brush range by 10 at each end, e.g. 100..300 becomes 110..290. It
    ''' does nothing in chart, table or news view, and in split or compare view it only shows a
    ''' hint.
    ''' </summary>
    Private Sub ToolStripButton61_Click(sender As Object, e As EventArgs) Handles ToolStripButton61.Click
        Try
            If charttop = 1 Then Exit Sub
            If tabletop = 1 Then Exit Sub
            If news = 1 Then Exit Sub
            If splitchart = 1 Then MsgBox("Move mouse over a chart to pan or zoom", MsgBoxStyle.Information) : Exit Sub
            If compare = 1 Then MsgBox("Use the left and right arrow to pan or zoom.", MsgBoxStyle.Information) : Exit Sub
            brushend = brushend - 10
            brushstart = brushstart + 10
            If trendline = 1 And functions.dragtrendlinedata <> "" Then chartrefresh = True
            showchart()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the current view. Each branch first shows a loading state, then starts a worker:
    ''' BackgroundWorker5 for split view, BackgroundWorker8 for compare view, and BackgroundWorker3
    ''' for the single chart. RunWorkerAsync throws while its worker is busy, and the Catch swallows
    ''' that error.
    ''' </summary>
    Private Sub ToolStripButton62_Click(sender As Object, e As EventArgs) Handles ToolStripButton62.Click
        Try
            If splitchart = 1 Then
                If splitchart1.countlist = 0 Then Exit Sub
                loader = 1
                alertTimercall = 1
                showmultiplechart()
                If WebBrowser2.Visible Then
                    ' ncharts counts how often "splitchart" occurs in the visible browser's page
                    ' text; if neither browser is visible, it keeps its old value.
                    ncharts = countString(WebBrowser2.DocumentText, "splitchart")
                ElseIf WebBrowser4.Visible Then
                    ncharts = countString(WebBrowser4.DocumentText, "splitchart")
                End If
                BackgroundWorker5.RunWorkerAsync()
            ElseIf compare = 1 Then
                shownormalchart(1)
                ' The data text and callcount are reset before the worker starts, so the worker
                ' begins from just the opening of the array literal.
                normalchart.ndata = "var data = ["
                normalchart.callcount = 0
                BackgroundWorker8.RunWorkerAsync()
            Else
                loader = 1
                showchart()
                percent = 1
                If TypeOf e Is myArg Then newsymbolselected(False) Else newsymbolselected(True)
                ' And binds tighter than Or, so this reads "end" Or ("last" And pushend = 1).
                ' "end" is always cleared, but "last" is cleared only when pushend is 1.
                If scrolloption = "end" Or scrolloption = "last" And pushend = 1 Then scrolloption = ""
                If trendline = 1 And functions.dragtrendlinedata <> "" Then chartrefresh = True
                BackgroundWorker3.RunWorkerAsync()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Switches to the demo view: stops six timers, sets the view flags, blanks the news browser
    ''' and brings the demo page in WebBrowser3 to the front. Both size branches load the same page,
    ''' but the smaller one (width up to 990 or height up to 670) also turns on scrollbars, which
    ''' the larger branch leaves unchanged.
    ''' </summary>
    Public Function showdemo()
        Try
            Timer2.Enabled = False
            Timer3.Enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False
            Timer7.Enabled = False
            Timer8.Enabled = False
            news = 0
            demo = 1
            tabletop = 0
            WebBrowser1.DocumentText = ChartPageBuilder.blankNews(WebBrowser1.Width - 35, WebBrowser1.Height - 75)
            SplitContainer1.SendToBack()
            Panel14.BringToFront()
            DataGridView1.SendToBack()
            If WebBrowser3.Width > 990 And WebBrowser3.Height > 670 Then
                WebBrowser3.DocumentText = ChartPageBuilder.democode(WebBrowser3.Width - 35, WebBrowser3.Height - 75)
                WebBrowser3.BringToFront()
            Else
                WebBrowser3.ScrollBarsEnabled = True
                WebBrowser3.DocumentText = ChartPageBuilder.democode(WebBrowser3.Width - 35, WebBrowser3.Height - 75)
                WebBrowser3.BringToFront()
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Builds the compare chart; the loader parameter hides the form field of the same name here.
    ''' With loader 1, only the visible browser's "loading" script runs; otherwise the page goes
    ''' into the browser behind it, so the visible page stays up meanwhile. If neither browser is
    ''' visible, the page goes straight into WebBrowser2 whatever loader is.
    ''' </summary>
    Public Function shownormalchart(loader As Integer)
        Try
            Dim emptylist As Integer = 0
            ' emptylist is passed to the page builder as 1 when normallist has no entries.
            If normalchart.normallist.Count = 0 Then emptylist = 1
            If WebBrowser2.Visible Then
                If loader = 1 Then
                    WebBrowser2.Document.InvokeScript("loading")
                Else
                    WebBrowser4.SendToBack()
                    ' Both branches size the page from WebBrowser2, whichever browser receives it.
                    WebBrowser4.DocumentText = ChartPageBuilder.NormalizedChart(WebBrowser2.Width - 35, WebBrowser2.Height - 75, pdata, loader, emptylist)
                End If
            ElseIf WebBrowser4.Visible Then
                If loader = 1 Then
                    WebBrowser4.Document.InvokeScript("loading")
                Else
                    WebBrowser2.SendToBack()
                    WebBrowser2.DocumentText = ChartPageBuilder.NormalizedChart(WebBrowser2.Width - 35, WebBrowser2.Height - 75, pdata, loader, emptylist)
                End If
            Else
                WebBrowser2.DocumentText = ChartPageBuilder.NormalizedChart(WebBrowser2.Width - 35, WebBrowser2.Height - 75, pdata, loader, emptylist)
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Uses the same two-browser pattern as shownormalchart, but for split view, driven by the
    ''' form's loader field and splitmessage. The percentage image and both panels are shown after
    ''' every call, including the loading-only path.
    ''' </summary>
    Public Function showmultiplechart()
        Try
            If WebBrowser2.Visible Then
                If loader = 1 Then
                    WebBrowser2.Document.InvokeScript("loading")
                Else
                    WebBrowser4.SendToBack()
                    WebBrowser4.DocumentText = ChartPageBuilder.multiplecharts(WebBrowser4.Width - 35, WebBrowser4.Height - 75, splitmessage)
                End If
            ElseIf WebBrowser4.Visible Then
                If loader = 1 Then
                    WebBrowser4.Document.InvokeScript("loading")
                Else
                    WebBrowser2.SendToBack()
                    WebBrowser2.DocumentText = ChartPageBuilder.multiplecharts(WebBrowser2.Width - 35, WebBrowser2.Height - 75, splitmessage)
                End If
            Else
                WebBrowser2.DocumentText = ChartPageBuilder.multiplecharts(WebBrowser2.Width - 35, WebBrowser2.Height - 75, splitmessage)
            End If
            Button5.Image = My.Resources.percentage
            Panel15.Visible = True
            Panel16.Visible = True
            Panel16.BringToFront()
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Redraws the single chart by choosing one of three pages and loading it with the two-browser
    ''' pattern. It does nothing in news, fundamental or demo view, or when baddata is 1.
    ''' </summary>
    Public Function showchart(Optional splitcall As Integer = 0)
        Try
            If news = 1 Or fundamental = 1 Or demo = 1 Then Exit Function
            If baddata = 1 Then Exit Function
            ' A negative indicator2, or fewer than 90 points, gives the plain candle page and
            ' turns support/resistance off; e.g. 60 points with indicator2 = 1 still uses
            ' scrollcandlecode. An indicator2 of 0 uses the one-indicator page, and a positive
            ' value uses the two-indicator page.
            If indicator2 < 0 Or baddata = 1 Or ichart.countlist(0) < 90 Then
                supportresistance = 0
                Button9.Image = My.Resources.suspstance
                Button10.Image = My.Resources.buysell
                If WebBrowser2.Visible Then
                    If loader = 1 Then
                        WebBrowser2.Document.InvokeScript("loading")
                    Else
                        WebBrowser4.SendToBack()
                        WebBrowser4.DocumentText = ChartPageBuilder.gethtml("scrollcandlecode")
                    End If
                ElseIf WebBrowser4.Visible Then
                    If loader = 1 Then
                        WebBrowser4.Document.InvokeScript("loading")
                    Else
                        WebBrowser2.SendToBack()
                        WebBrowser2.DocumentText = ChartPageBuilder.gethtml("scrollcandlecode")
                    End If
                Else
                    WebBrowser2.DocumentText = ChartPageBuilder.gethtml("scrollcandlecode")
                End If
            ElseIf indicator2 = 0 Then
                If WebBrowser2.Visible Then
                    If loader = 1 Then
                        WebBrowser2.Document.InvokeScript("loading")
                    Else
                        WebBrowser4.SendToBack()
                        WebBrowser4.DocumentText = ChartPageBuilder.gethtml("oneindicatorcode")
                    End If
                ElseIf WebBrowser4.Visible Then
                    If loader = 1 Then
                        WebBrowser4.Document.InvokeScript("loading")
                    Else
                        WebBrowser2.SendToBack()
                        WebBrowser2.DocumentText = ChartPageBuilder.gethtml("oneindicatorcode")
                    End If
                Else
                    WebBrowser2.DocumentText = ChartPageBuilder.gethtml("oneindicatorcode")
                End If
            ElseIf indicator2 > 0 Then
                If WebBrowser2.Visible Then
                    If loader = 1 Then
                        WebBrowser2.Document.InvokeScript("loading")
                    Else
                        WebBrowser4.SendToBack()
                        WebBrowser4.DocumentText = ChartPageBuilder.gethtml("twoindicatorcode")
                    End If
                ElseIf WebBrowser4.Visible Then
                    If loader = 1 Then
                        WebBrowser4.Document.InvokeScript("loading")
                    Else
                        WebBrowser2.SendToBack()
                        WebBrowser2.DocumentText = ChartPageBuilder.gethtml("twoindicatorcode")
                    End If
                Else
                    WebBrowser2.DocumentText = ChartPageBuilder.gethtml("twoindicatorcode")
                End If
            End If
            ' The strip is shown unless compare and splitchart are both 1.
            If compare = 0 Or splitchart = 0 Then showstrip(2)
            LinkLabel5.Text = CStr(loader)
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Stores a "start,end" range, e.g. "120,240" sets brushstart to 120 and brushend to 240 and
    ''' clears firstscroll. An empty string changes nothing.
    ''' </summary>
    Public Function GetBrushEnd(str As String)
        Try
            If str <> "" Then
                Dim parts() As String = str.Split(","c)
                If CDbl(parts(0)) <= 0 And firstscroll = 1 Then Exit Function
                ' CInt rounds, so "12.6,40" sets brushstart to 13. A string with no comma sets
                ' brushstart and then fails on parts(1), leaving brushend, firstscroll and the
                ' label as they were.
                brushstart = CInt(parts(0))
                brushend = CInt(parts(1))
                firstscroll = 0
                LinkLabel5.Text = str
            End If
        Catch ex As Exception
        End Try
    End Function

End Class
