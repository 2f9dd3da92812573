' These handlers build a percent-gain chart or a table from the tradebook XML, and redraw the
' price chart from a timer, the scroll bar or the mouse wheel. Both tradebook handlers stop Timer1
' to Timer5 and the split timer, load tradebook.xml, take the nodes tagged database(numbase) and
' parse each trade's dates and prices the same way. The chart path puts a zero point and a (days,
' gain) point per trade into DataArray. The table path builds Stringvalue rows plus blank padding
' rows and writes the totals into them. The scroll and wheel handlers act only while
' ContextMenuStrip1 item 0 is enabled, and branch on intra.
Imports System.Xml

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub GraphToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles GraphToolStripMenuItem2.Click
        Try
            ' Each profile has two samples: the origin and the trade's own point.
            Dim sampn As Integer = 2
            ' An empty tradebook exits before any timer, label or chart state is touched.
            If tbook.Count = 0 Then
                MsgBox("No stocks found in your tradebook")
                Exit Sub
            End If
            news = 0
            Timer1.Enabled = False
            Timer2.Enabled = False
            Timer3.Enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False
            Label3.Visible = False
            Me.splitTimeroff()
            ' The chart stays disabled while it is reconfigured and is enabled again only after
            ' its data is set; if an exception occurs first, the catch leaves it disabled.
            XyChartNETCtl.Enabled = False
            With ToolStripStatusLabel1
                If ToolStripProgressBar1.Visible Then
                    ' The division yields a Double that is converted to the Integer width. For
                    ' example, a client width of 1000 with a 200-wide progress bar gives 450, and
                    ' 650 without the bar.
                    .Width = ((ClientRectangle.Width - ToolStripProgressBar1.Width) / 2) + 50
                Else
                    .Width = ((ClientRectangle.Width) / 2) + 150
                End If
            End With
            ''setting the no of profiles and scales for the xychart ctl
            With XyChartNETCtl
                .NumProfiles = tbook.Count()
                .NumXScales = 1
                .NumYScales = 1
                .YStacking = False
                .Title.Label = "Tradebook Status"
                .XAxis(0).Scale.Label = "Days traded"
                .XAxis(0).Scale.FormatStyle = XYChartNet.XYChartNETCtl.FormatStyles.Standard
                .XAxis(0).Scale.ScaleMode = XYChartNet.XYChartNETCtl.ScaleModes.AutoMaxAutoMin
                .YAxis(0).Scale.ScaleMode = XYChartNet.XYChartNETCtl.ScaleModes.AutoMaxAutoMin
                .YAxis(0).Scale.LabelVertical = "Percentage change [%]"
                ''setting the sample nos for the xychart ctl
                For i = 0 To tbook.Count - 1
                    .Profile(i).NumSamples = sampn
                Next
                ''setting the labels of the profiles for the xychart ctl
                For i = 0 To tbook.Count - 1
                    ' Profile i is labelled with tbook(i), and its data later comes from the i-th
                    ' XML trade node, so both sequences must be in the same order.
                    .Profile(i).Label = tbook(i)
                Next
                ''setting the linewidth of the profiles for the xychart ctl
                For i = 0 To tbook.Count - 1
                    .Profile(i).LineWidth = XYChartNet.XYChartNETCtl.WidthOptions.Option_3
                Next
                ''setting the linecolor of the profiles for the xychart ctl
                Dim c As Integer = 0
                Dim objrand As New Random()
                ' Profiles 0 to 26 take a colour from this list by position. From 27 on, each gets
                ' a random opaque colour whose channels come from Random.Next(0, 255), that is 0
                ' to 254.
                Dim namedcolors() As String = _
                            {"blue", "red", "green", "black", "brown", "deepskyblue", "indigo", "lime", _
                             "magenta", "gray", "cyan", "pink", "tan", "yellow", "orange", "olive", "lavender", "gold", _
                              "purple", "lightgreen", "orchid", "khaki", "turquoise", "darkblue", "darkcyan", _
                           "darkgray", "darkmagenta", "darkorange", "darkred"}

                While c < tbook.Count()
                    If (c < 27) Then
                        .Profile(c).LineColor = Color.FromName(namedcolors(c))
                    Else
                        .Profile(c).LineColor = Color.FromArgb(255, objrand.Next(0, 255), _
                                                                    objrand.Next(0, 255), objrand.Next(0, 255))
                    End If
                    c = c + 1
                End While
                ''sizing the data array for the xychart ctl
                ReDim DataArray(.Profile(0).NumSamples, 2 * .NumProfiles - 1)
            End With

            ''creating array of the data profiles
            Dim d1, d2 As DateTime, percgain_ As Object, sellprice_ As Object, buyprice_ As Object, daystraded_ As Object
            Dim dayslist_ As New ArrayList, gainlist_ As New ArrayList
            ''extracting the xml data
            _xmlDocument.Load("tradebook.xml")
            ' Each matched node must have buydate, selldate, buyprice and sellprice children; a
            ' missing one throws, and the catch shows the error box.
            Dim mainnodelist As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
            For Each Node As XmlNode In mainnodelist
                ''extracting the dates
                Dim o As String() = Node("buydate").InnerText.Split(New [Char]() {"/"c})
                ' The date text is split on "/" and rearranged from month/day/year into
                ' year-month-day before the implicit conversion to DateTime.
                d1 = o(2) & "-" & o(0) & "-" & o(1)
                Dim r As String() = Node("selldate").InnerText.Split(New [Char]() {"/"c})
                d2 = r(2) & "-" & r(0) & "-" & r(1)
                ' The count includes both ends: a sale on the buy day gives 1, and a sale two days
                ' later gives 3.
                daystraded_ = d2.ToOADate - d1.ToOADate + 1
                buyprice_ = Node("buyprice").InnerText
                sellprice_ = Node("sellprice").InnerText
                ' percgain_ is rounded to one decimal: a buy at 50 and a sell at 55 give 10.0. The
                ' prices are text held in Object, so the arithmetic relies on late-bound conversion
                ' to numbers.
                percgain_ = Math.Round(((sellprice_ - buyprice_) / buyprice_) * 100, 1)
                ''adding the values to the list
                dayslist_.Add(daystraded_)
                ' The lists are filled in XML node order, and the plotting loop below indexes them
                ' by tradebook position.
                gainlist_.Add(percgain_)
            Next

            ''-----------------setting the first value to 0-----------------------------
            Dim i_, j_ As Integer
            i_ = 0
            j_ = 0
            While (i_ < tbook.Count)
                ' Row 0 is zero for every profile, so each line starts at the origin.
                DataArray(0, j_) = 0
                DataArray(0, j_ + 1) = 0
                j_ = j_ + 2
                i_ = i_ + 1
            End While
            ''-----------------------------------------------------------

            Dim k_, l_ As Integer
            k_ = 0
            l_ = 0
            ' This loop reads dayslist_ and gainlist_ by tradebook position, so the XML must hold at
            ' least tbook.Count trade nodes. With fewer nodes the lookup throws and the catch
            ' shows the error message.
            While (k_ < tbook.Count)
                ' A trade with fewer than one day (sale date before buy date) or a gain above 200%
                ' is drawn at (0, 0). Or does not short-circuit, so both lookups run.
                If (dayslist_(k_) < 1 Or gainlist_(k_) > 200) Then
                    DataArray(1, l_) = 0
                    DataArray(1, l_ + 1) = 0
                Else
                    DataArray(1, l_) = dayslist_(k_)
                    DataArray(1, l_ + 1) = gainlist_(k_)
                End If
                l_ = l_ + 2
                k_ = k_ + 1
            End While

            clearselect()
            ListBox1.ClearSelected()
            ListBox2.ClearSelected()
            ListBox3.ClearSelected()
            ListBox5.ClearSelected()
            ListBox6.ClearSelected()
            ' Disabling item 0 makes the scroll and wheel handlers and Timer4 do nothing while the
            ' tradebook chart is shown.
            ContextMenuStrip1.Items(0).Enabled = False
            ContextMenuStrip1.Items(1).Enabled = False
            ContextMenuStrip1.Items(2).Enabled = False
            ContextMenuStrip1.Items(3).Enabled = False
            ContextMenuStrip1.Items(5).Enabled = False
            ContextMenuStrip1.Items(6).Enabled = False
            XyChartNETCtl.Enabled = True
            XyChartNETCtl.ChartData = DataArray
            XyChartNETCtl.Refresh()
            Label1.Visible = False
            Label2.Visible = False
            FlowLayoutPanel1.Visible = False
            FlowLayoutPanel2.Visible = False
            Me.XyChartNETCtl.BringToFront()
            ' tabletop is 2 for the tradebook chart view and 1 for the table view.
            tabletop = 2
            showstrip(1)

        Catch ex As Exception
            MsgBox("Unable to create the chart. Please try after some time")
            ' On failure the table-only menu item 6 is disabled; the table handler enables it on
            ' success.
            ContextMenuStrip2.Items(6).Enabled = False
        End Try
    End Sub

    Private Sub TableToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles TableToolStripMenuItem2.Click
        Try
            ' count_ starts at 1 and rises once per trade, so it ends at trades + 1. With 3
            ' trades, rows 0–2 hold trades, row 3 stays blank, and the totals go in rows 4 and 5.
            ' Both sums are Integer, so each addition rounds to a whole number.
            Dim count_ As Integer = 1, total_profit As Integer = 0, investment_short As Integer = 0
            Dim daystraded_ As Double
            Dim buyprice_, sellprice_, percgain_, profit_, buyquant_, sellquant_ As Object
            Dim c1 As New List(Of Stringvalue)
            news = 0
            Timer1.Enabled = False
            Timer2.Enabled = False
            Timer3.Enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False
            Me.splitTimeroff()
            XyChartNETCtl.BringToFront()
            DataGridView1.BringToFront()
            ''extract the data from xml
            _xmlDocument.Load("tradebook.xml")
            Dim mainnodelist As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
            Dim d1, d2 As Date
            For Each Node As XmlNode In mainnodelist

                Dim o As String() = Node("buydate").InnerText.Split(New [Char]() {"/"c})
                d1 = o(2) & "-" & o(0) & "-" & o(1)
                Dim r As String() = Node("selldate").InnerText.Split(New [Char]() {"/"c})
                d2 = r(2) & "-" & r(0) & "-" & r(1)
                daystraded_ = d2.ToOADate - d1.ToOADate + 1
                buyprice_ = Node("buyprice").InnerText
                sellprice_ = Node("sellprice").InnerText
                sellquant_ = Node("sellquantity").InnerText
                buyquant_ = Node("buyquantity").InnerText
                percgain_ = Math.Round(((sellprice_ - buyprice_) / buyprice_) * 100, 1)
                ' Profit uses the sell quantity: buying at 50, selling at 55 and 10 units give 50.
                profit_ = Math.Round(((sellprice_ - buyprice_) * sellquant_), 0)
                total_profit += profit_
                ' The investment uses the buy quantity; it becomes the divisor of the ROI.
                investment_short += (buyprice_ * buyquant_)
                c1.Add(New Stringvalue(Node("symbol").InnerText, Node("name").InnerText, Node("buydate").InnerText, _
                      buyprice_, buyquant_, Node("selldate").InnerText, sellprice_, sellquant_, daystraded_, percgain_ & "%", profit_))
                count_ += 1

            Next

            ''adding spare rows to the datasource
            DataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            Dim totrowc As Integer
            ' Rows are taken as 22 pixels high to pad the grid to about screen height. With a
            ' 1080-pixel screen and count_ = 4, the result is Int(992 / 22) = 45, and the loop
            ' adds 46 blank rows. The minimum of 2 gives at least three blank rows, enough for the
            ' spacer and the two total rows.
            If (count_ * 22) <= Screen.PrimaryScreen.Bounds.Height Then
                totrowc = Math.Max(2, Int((Screen.PrimaryScreen.Bounds.Height - (count_ * 22)) / 22))
            Else
                ' When the trades alone exceed the screen height, 16 blank rows are added.
                totrowc = 15
            End If
            For i As Integer = 0 To totrowc
                c1.Add(New Stringvalue(" ", " ", " ", " ", " ", " ", " ", " ", " ", " ", " "))
            Next
            DataGridView1.DataSource = c1
            DataGridView1.CurrentCell.Selected = False

            DataGridView1.Rows(count_).Cells(9).Value = "Total P/L"
            DataGridView1.Rows(count_).Cells(10).Value = total_profit & ""
            DataGridView1.Rows(count_ + 1).Cells(9).Value = "ROI"
            ' The "/" operator yields a Double, so a zero investment gives Infinity or NaN rather
            ' than an exception. A profit of 50 on 500 shows 10%.
            DataGridView1.Rows(count_ + 1).Cells(10).Value = Math.Round((total_profit / investment_short) * 100, 1) & "%"
            Dim newFontb As New System.Drawing.Font("Microsoft Sans Serif", 8, FontStyle.Bold)
            DataGridView1.Rows(count_).Cells(9).Style.Font = newFontb
            DataGridView1.Rows(count_).Cells(10).Style.Font = newFontb
            DataGridView1.Rows(count_ + 1).Cells(9).Style.Font = newFontb
            DataGridView1.Rows(count_ + 1).Cells(10).Style.Font = newFontb

            DataGridView1.Columns(0).ReadOnly = True
            DataGridView1.Columns(1).ReadOnly = True
            ' Columns 2 to 7 stay editable; columns 0, 1 and 8 to 10 are read-only.
            DataGridView1.Columns(2).ReadOnly = False
            DataGridView1.Columns(3).ReadOnly = False
            DataGridView1.Columns(4).ReadOnly = False
            DataGridView1.Columns(5).ReadOnly = False
            DataGridView1.Columns(6).ReadOnly = False
            DataGridView1.Columns(7).ReadOnly = False
            DataGridView1.Columns(8).ReadOnly = True
            DataGridView1.Columns(9).ReadOnly = True
            DataGridView1.Columns(10).ReadOnly = True
            DataGridView1.Columns(7).DisplayIndex = 7
            DataGridView1.Columns(8).DisplayIndex = 8
            DataGridView1.Columns(9).DisplayIndex = 9
            DataGridView1.Columns(10).DisplayIndex = 10
            Dim i_ As Integer
            i_ = 0
            ' The loop covers only the trade rows, 0 to count_ − 2. Each row is shaded light red
            ' when its profit cell is negative and light green otherwise, using late-bound
            ' comparison of the cell value.
            While (i_ < count_ - 1)
                If DataGridView1.Rows(i_).Cells(10).Value < 0 Then
                    DataGridView1.Rows(i_).DefaultCellStyle.BackColor = Color.FromArgb(255, 215, 215)
                ElseIf DataGridView1.Rows(i_).Cells(10).Value >= 0 Then
                    DataGridView1.Rows(i_).DefaultCellStyle.BackColor = Color.FromArgb(230, 255, 230)
                End If
                i_ += 1
            End While
            filename = "tradebook.xml"
            ContextMenuStrip2.Items(6).Enabled = True
            clearselect()
            showstrip(3)
            tabletop = 1
            Label1.Visible = False
            Label2.Visible = False
        Catch ex As Exception
            ' Even after an error the table strip and tabletop are set, so the view switches with
            ' whatever the grid already holds.
            showstrip(3)
            tabletop = 1
            MsgBox("Error! The data is likely corrupted", MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub Timer4_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) _
Handles Timer4.Tick
        ' The other timers are stopped on every tick so only this one drives updates.
        Try
            Me.Timer1.Enabled = False
            Me.Timer2.Enabled = False
            Me.Timer3.Enabled = False
            Me.Timer5.Enabled = False
            Me.splitTimeroff()

            ' The chart for currentsymbol is rebuilt only while chart item 0 is enabled and the
            ' local hour is before 17; otherwise the timer switches itself off. Errors are
            ' swallowed and the timer keeps ticking.
            If ContextMenuStrip1.Items(0).Enabled And Now.Hour < 17 Then
                createcharts(currentsymbol, currentname)
            Else
                Timer4.Enabled = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub HScrollBar1_Scroll(sender As Object, e As ScrollEventArgs) Handles HScrollBar1.Scroll
        Try
            If Not ContextMenuStrip1.Items(0).Enabled Then Exit Sub
            ' intra > 0 selects the intraday chart, which is redrawn through plotintraday;
            ' otherwise the daily chart is redrawn through plotquick.
            If intra > 0 Then ''Intraday chart
                XyChartNETCtl.Enabled = False
                ''scrolling right for intraday chart
                If nodintra / 3 <= 100 Then
                    ' The bar value is scaled by 3 to get the intraday offset. The bar is then
                    ' moved to nodintra / 3 so it follows the plotted position.
                    plotintraday(nplot, HScrollBar1.Value * 3, 1, 2)
                    HScrollBar1.Value = (nodintra / 3)
                End If
                XyChartNETCtl.Enabled = True
                XyChartNETCtl.Focus()
            Else
                If ContextMenuStrip1.Items(0).Enabled Then ''Daily chart
                    XyChartNETCtl.Enabled = False
                    ''scrolling left for daily chart
                    If _dayCount / 5 < 100 Then
                        plotquick(nplot, 500 - (HScrollBar1.Value * 5), 1)
                        HScrollBar1.Value = 100 - (_dayCount / 5)
                    ElseIf _dayCount >= 500 Then
                        ' At 500 or more days the chart is clamped to 499 days and the bar to 0.
                        plotquick(nplot, 499, 1)
                        HScrollBar1.Value = 0
                    End If
                    XyChartNETCtl.Enabled = True
                    XyChartNETCtl.Focus()
                End If
            End If
        Catch ex As Exception
            XyChartNETCtl.Enabled = True
        End Try
    End Sub

    Private Sub XyChartNETCtl_MouseWheel(sender As Object, e As MouseEventArgs) Handles XyChartNETCtl.MouseWheel
        Try
            If Not ContextMenuStrip1.Items(0).Enabled Then Exit Sub
            If intra > 0 Then ''scrolling for the intraday chart
                XyChartNETCtl.Enabled = False
                ' A wheel notch has a Delta of ±120, so one notch moves 12 points. Upward
                ' scrolling is capped at 300, and downward scrolling below 60 snaps to 0. When
                ' nodintra is exactly 300 with an upward Delta, no branch plots.
                If e.Delta > 0 And nodintra < 300 Then
                    plotintraday(nplot, nodintra + (e.Delta * 0.1), 1, 3)
                ElseIf e.Delta > 0 And nodintra > 300 Then
                    plotintraday(nplot, 300, 1, 3)
                ElseIf e.Delta < 0 And nodintra < 60 Then
                    plotintraday(nplot, 0, 1, 3)
                ElseIf e.Delta < 0 And nodintra >= 60 Then
                    plotintraday(nplot, nodintra + (e.Delta * 0.1), 1, 3)
                End If
                If nodintra / 3 <= 100 Then
                    HScrollBar1.Value = (nodintra / 3)
                End If
                XyChartNETCtl.Enabled = True
                XyChartNETCtl.Focus()
            Else
                If ContextMenuStrip1.Items(0).Enabled Then ''scrolling for the daily chart
                    XyChartNETCtl.Enabled = False
                    ' For the daily chart, an upward notch subtracts 12 days and a downward notch
                    ' adds 12. Upward scrolling needs more than 24 days (0.2 × 120). At 500 or
                    ' more days the chart snaps to 499 and the bar to 0.
                    If _dayCount > e.Delta * 0.2 And _dayCount < 500 Then
                        ''scrolling left for daily chart
                        plotquick(nplot, _dayCount - (e.Delta * 0.1), 1)
                        If _dayCount / 5 < 100 Then
                            HScrollBar1.Value = 100 - (_dayCount / 5)
                        End If
                    ElseIf _dayCount >= 500 Then
                        plotquick(nplot, 499, 1)
                        HScrollBar1.Value = 0
                    End If
                    XyChartNETCtl.Enabled = True
                    XyChartNETCtl.Focus()
                End If
            End If
        Catch ex As Exception
            ' Any error re-enables the chart so it keeps taking input.
            XyChartNETCtl.Enabled = True
        End Try
    End Sub

End Class
