' Shows the trades stored in tradebook.xml in two ways: as a chart of percentage gain against days
' held, or as an editable grid with total profit/loss and ROI rows. It also handles horizontal
' scrolling, wheel zooming and Timer4 refreshes of the stock charts. Both tradebook views first
' stop Timer1–Timer5 and the split timers. They then reload the XML and read every element whose
' tag is database(numbase). The chart view disables ContextMenuStrip1 items 0–3, 5 and 6. Because
' the scroll, wheel and Timer4 handlers all check item 0, they stop acting while the tradebook
' chart is shown.
Imports System.Xml

Partial Public Class Form4
    Inherits System.Windows.Forms.Form

    'Declare chart variables
    'Declare datagridview variables
    'Declare scrollbar variables
    Dim nodintra As Integer
    ''' <summary>
    ''' Scale for the scroll bar in intraday mode: HScrollBar1.Value, treated as a percentage, times
    ''' hbar/100 gives the offset passed to plotintraday. nodintra is the intraday span that the
    ''' scroll and wheel handlers compare against their limits.
    ''' </summary>
    Dim hbar As Integer
    'Declare numbase

#Region "Tradebook in charts"
    'Plot tradebook data on chart
    Private Sub GraphToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles GraphToolStripMenuItem2.Click
        ' Builds one two-sample line per tradebook entry, running from the origin to (days held, %
        ' gain). Any failure lands in the catch, which disables ContextMenuStrip2 item 6. Failures
        ' include a malformed date or price, a missing child element, or fewer XML entries than
        ' tbook items.
        Try
            ' An empty tbook only shows the message and leaves the current view and timers
            ' untouched.
            If tbook.Count = 0 Then
                MsgBox("No stocks found in your tradebook")
            Else
                ' Stopping every timer keeps periodic redraws, such as Timer4's createcharts call,
                ' from replacing this chart.
                Timer1.Enabled = False
                Timer2.Enabled = False
                Timer3.Enabled = False
                Timer4.Enabled = False
                Timer5.Enabled = False
                splitTimeroff()
                news = 0
                Label3.Visible = False
                XyChartNETCtl.Enabled = False
                If ToolStripProgressBar1.Visible = True Then
                    ' With the progress bar showing, the label takes half the remaining width plus
                    ' 50. For example, a client width of 1000 and a bar of 200 give 450.
                    ToolStripStatusLabel1.Width = (ClientRectangle.Width - ToolStripProgressBar1.Width) / 2 + 50
                Else
                    ToolStripStatusLabel1.Width = ClientRectangle.Width / 2 + 150
                End If
                'Set up the chart
                With XyChartNETCtl
                    .NumProfiles = tbook.Count
                    .NumXScales = 1
                    .NumYScales = 1
                    .YStacking = False
                    .Title.Label = "Tradebook Status"
                    .XAxis(0).Scale.Label = "Days traded"
                    .XAxis(0).Scale.FormatStyle = 0 'y
                    .XAxis(0).Scale.ScaleMode = XYChartNet.XYChartNETCtl.ScaleModes.Auto
                    .YAxis(0).Scale.ScaleMode = XYChartNet.XYChartNETCtl.ScaleModes.Auto
                    .YAxis(0).Scale.LabelVertical = "Percentage change [%]"
                    For i = 0 To tbook.Count - 1
                        ' Two samples per profile: the origin and the trade's end point.
                        .Profile(i).NumSamples = 2
                    Next
                    For i = 0 To tbook.Count - 1
                        .Profile(i).Label = tbook(i)
                    Next
                    For i = 0 To tbook.Count - 1
                        .Profile(i).LineWidth = 3
                    Next
                    'Total 27 colors
                    Dim crValues As String()
                    Dim rnd As New Random()
                    crValues = {"blue", "red", "green", "black", "brown", "deepskyblue", "indigo", "lime", "magenta", "gray", "cyan", "pink",
                                "tan", "yellow", "orange", "olive", "lavender", "gold", "purple", "lightgreen", "orchid", "khaki", "turquoise", "darkblue", "darkcyan", "darkgray", "darkmagenta", "darkorange", "darkred"}
                    For i = 0 To tbook.Count - 1
                        ' Only the first 27 names in crValues are used. Profiles beyond that get
                        ' random opaque colours, so their colours change between runs. rnd.Next(0,
                        ' 255) yields 0–254.
                        If i < 27 Then .Profile(i).LineColor = Color.FromName(crValues(i)) Else .Profile(i).LineColor = Color.FromArgb(255, rnd.Next(0, 255), rnd.Next(0, 255), rnd.Next(0, 255))
                    Next
                    ' Rows are samples and columns come in x/y pairs, two per profile. For
                    ' example, three trades give a 2 x 6 array.
                    ReDim DataArray(.Profile(0).NumSamples - 1, 2 * .NumProfiles - 1)
                End With
                'Buy and sell data
                'Get buy and sell dates as ordinal dates from the xml file
                'Load xml file
                Dim nday As New ArrayList
                Dim dgain As New ArrayList
                _xmlDocument.Load("tradebook.xml")
                Dim xn As XmlNodeList
                xn = _xmlDocument.GetElementsByTagName(database(numbase))
                For Each xnd As XmlNode In xn
                    Dim buydates() As String = xnd.Item("buydate").InnerText.Split("/")
                    ' Dates are stored as month/day/year and reordered to year-month-day before
                    ' the implicit conversion to Date.
                    Dim buydate As Date = buydates(2) & "-" & buydates(0) & "-" & buydates(1)
                    Dim selldates() As String = xnd.Item("selldate").InnerText.Split("/")
                    Dim selldate As Date = selldates(2) & "-" & selldates(0) & "-" & selldates(1)
                    ' Counts buy and sell days inclusively, so selling on the buy day gives 1 and
                    ' selling the next day gives 2.
                    Dim nd = selldate.ToOADate - buydate.ToOADate + 1
                    Dim buyprice = xnd.Item("buyprice").InnerText
                    Dim sellprice = xnd.Item("sellprice").InnerText
                    ' The price strings are converted by late-bound arithmetic. For example, buy
                    ' 50 and sell 55 give 10.0.
                    Dim gain = Math.Round((sellprice - buyprice) / buyprice * 100, 1)
                    nday.Add(nd)
                    dgain.Add(gain)
                Next
                'Fit the buy and sell data in the chart data array
                Dim i1 = 0
                For i = 0 To tbook.Count - 1
                    ' Row 0 is the first sample, set to (0, 0) so every line starts at the origin.
                    DataArray(0, i1) = 0 'datadaybuy
                    DataArray(0, i1 + 1) = 0 'datadaysell
                    i1 += 2
                Next
                Dim i2 = 0
                For i = 0 To tbook.Count - 1
                    ' Labels come from tbook(i), while values come from the i-th XML element, so
                    ' the two are matched by position. A trade with a sell date before its buy
                    ' date, or a gain over 200%, is collapsed onto the origin instead of being
                    ' plotted.
                    If (nday(i) < 1) Or (dgain(i) > 200) Then
                        DataArray(1, i2) = 0 'datadaybuy
                        DataArray(1, i2 + 1) = 0 'datadaysell
                    Else
                        DataArray(1, i2) = nday(i) 'datadaybuy
                        DataArray(1, i2 + 1) = dgain(i) 'datadaysell
                    End If
                    i2 += 2
                Next
                'deselect everything in listbox to avoid problem with plotting
                ListBox1.ClearSelected()
                ListBox2.ClearSelected()
                ListBox3.ClearSelected()
                ListBox5.ClearSelected()
                ListBox6.ClearSelected()
                ' Disabling item 0 makes the scroll and wheel handlers exit at once and makes
                ' Timer4 switch itself off.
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
                XyChartNETCtl.BringToFront()
                ' tabletop is 0 while the chart is on top and 1 while the grid is.
                tabletop = 0
                showstrip(1)
                clearselect()
            End If
        Catch ex As Exception
            MsgBox("Unable to create the chart. There is some error in the tradebook data.")
            ContextMenuStrip2.Items(6).Enabled = False
        End Try
    End Sub
#End Region

#Region "Tradebook in datagridview"
    'Fill datagridview with tradebook data
    Private Sub TableToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles TableToolStripMenuItem2.Click
        ' ns starts at 1 and gains one per trade, so with n trades the trades fill rows 0..n-1,
        ' row n stays blank, and the totals go in rows n+1 and n+2.
        Dim ns As Integer = 1
        ' net and neti are Integer, so each amount added to them is rounded to a whole number.
        Dim net As Integer = 0
        Dim neti As Integer = 0
        Dim bs As New List(Of Stringvalue)
        Try
            news = 0
            Timer1.Enabled = False
            Timer2.Enabled = False
            Timer3.Enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False
            splitTimeroff()
            DataGridView1.BringToFront()
            _xmlDocument.Load("tradebook.xml")
            Dim xn As XmlNodeList
            xn = _xmlDocument.GetElementsByTagName(database(numbase))
            For Each xnd As XmlNode In xn
                Dim buydates() As String = xnd.Item("buydate").InnerText.Split("/")
                Dim buydate As Date = buydates(2) & "-" & buydates(0) & "-" & buydates(1)
                Dim selldates() As String = xnd.Item("selldate").InnerText.Split("/")
                Dim selldate As Date = selldates(2) & "-" & selldates(0) & "-" & selldates(1)
                Dim nd = selldate.ToOADate - buydate.ToOADate + 1
                Dim buyprice = xnd.Item("buyprice").InnerText
                Dim sellprice = xnd.Item("sellprice").InnerText
                Dim sold = xnd.Item("sellquantity").InnerText
                Dim bought = xnd.Item("buyquantity").InnerText
                Dim gain = Math.Round((sellprice - buyprice) / buyprice * 100, 1)
                ' Profit/loss uses the sold quantity. For example, buy 50, sell 55 and 10 sold
                ' give 50.
                Dim totalgain = Math.Round((sellprice - buyprice) * sold, 0)
                net += totalgain
                ' neti sums the money invested, buy price times bought quantity, and serves as the
                ' ROI denominator.
                neti += buyprice * bought
                ' Arguments are symbol, name, buy date, buy price, bought, sell date, sell price,
                ' sold, days, gain% and profit/loss. Cell 10 is read below as the profit/loss.
                bs.Add(New Stringvalue(xnd.Item("symbol").InnerText, xnd.Item("name").InnerText, xnd.Item("buydate").InnerText,
                         buyprice, bought, xnd.Item("selldate").InnerText, sellprice,
                         sold, nd, gain & "%", totalgain))
                ns += 1
            Next
            DataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            Dim nst As Integer
            ' Pads the list with blank rows to fill the screen at 22 px a row. For example, height
            ' 1080 and ns 11 give nst = Int(838 / 22) = 38, so 39 rows are added. nst is at least
            ' 2, which guarantees that rows ns and ns+1 exist for the totals.
            If ns * 22 <= Screen.PrimaryScreen.Bounds.Height Then
                nst = Math.Max(2, CInt(Int((Screen.PrimaryScreen.Bounds.Height - ns * 22) / 22)))
            Else
                nst = 15
            End If
            For k = 0 To nst
                bs.Add(New Stringvalue(" ", " ", " ", " ", " ", " ", " ", " ", " ", " ", " "))
            Next
            DataGridView1.DataSource = bs
            DataGridView1.CurrentCell.Selected = False
            DataGridView1.Rows(ns).Cells(9).Value = "Total P/L"
            DataGridView1.Rows(ns).Cells(10).Value = net
            DataGridView1.Rows(ns + 1).Cells(9).Value = "ROI"
            ' If neti is 0, the / operator gives a non-finite Double instead of throwing.
            DataGridView1.Rows(ns + 1).Cells(10).Value = Math.Round(net / neti * 100, 1) & "%"
            Dim boldFont As New Font("Microsoft Sans Serif", 8, FontStyle.Bold)
            DataGridView1.Rows(ns).Cells(9).Style.Font = boldFont
            DataGridView1.Rows(ns).Cells(10).Style.Font = boldFont
            DataGridView1.Rows(ns + 1).Cells(9).Style.Font = boldFont
            DataGridView1.Rows(ns + 1).Cells(10).Style.Font = boldFont
            ' Dates, prices and quantities (columns 2–7) can be edited. Identity columns 0–1 and
            ' the computed columns 8–10 are read-only.
            DataGridView1.Columns(0).ReadOnly = True
            DataGridView1.Columns(1).ReadOnly = True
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
            ' Only the trade rows, 0..ns-2, are shaded: red for a loss, green for zero or a gain.
            For i = 0 To ns - 2
                If DataGridView1.Rows(i).Cells(10).Value < 0 Then
                    DataGridView1.Rows(i).DefaultCellStyle.BackColor = Color.FromArgb(255, 215, 215)
                ElseIf DataGridView1.Rows(i).Cells(10).Value >= 0 Then
                    DataGridView1.Rows(i).DefaultCellStyle.BackColor = Color.FromArgb(230, 255, 230)
                End If
            Next
            ' filename and ContextMenuStrip2 item 6 are set only when the grid loads without
            ' error.
            filename = "tradebook.xml"
            ContextMenuStrip2.Items(6).Enabled = True
            clearselect()
            showstrip(3)
            tabletop = 1
            Label1.Visible = False
            Label2.Visible = False
        Catch ex As Exception
            ' Even on failure the grid stays on top and tabletop is set to 1, so the rest of the
            ' form treats the table as shown.
            showstrip(3)
            tabletop = 1
            MsgBox("Error! The data is likely corrupted", MsgBoxStyle.Critical)
        End Try

    End Sub
#End Region

#Region "Scroll bar"
    ''' <summary>
    ''' While ContextMenuStrip1 item 0 is enabled and the local hour is before 17, each tick redraws
    ''' the current symbol. Otherwise the timer stops itself. Errors are silently ignored.
    ''' </summary>
    Private Sub Timer4_Tick(sender As Object, e As EventArgs) Handles Timer4.Tick
        Try
            Timer1.Enabled = False
            Timer2.Enabled = False
            Timer3.Enabled = False
            Timer5.Enabled = False
            splitTimeroff()
            If ContextMenuStrip1.Items(0).Enabled = True And Now.Hour < 17 Then
                createcharts(currentsymbol, currentname)
            Else
                Timer4.Enabled = False
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Disabling the chart during a replot blocks further input. The catch re-enables it so an
    ''' error cannot leave the chart dead.
    ''' </summary>
    Private Sub HScrollBar1_Scroll(sender As Object, e As ScrollEventArgs) Handles HScrollBar1.Scroll
        Try
            If ContextMenuStrip1.Items(0).Enabled = False Then
                Exit Sub
            End If
            If intra > 0 Then
                XyChartNETCtl.Enabled = False
                If nodintra <= 1000 Then
                    ' Intraday offset is Value * hbar / 100. For example, Value 50 and hbar 400
                    ' give 200. Nothing is redrawn once nodintra exceeds 1000.
                    plotintraday(nplot, HScrollBar1.Value * hbar / 100, 2)
                End If
                XyChartNETCtl.Enabled = True
                XyChartNETCtl.Focus()
            Else
                If ContextMenuStrip1.Items(0).Enabled = True Then
                    XyChartNETCtl.Enabled = False
                    ' Value 100 shows the newest data (start 0), and Value 0 starts emax points
                    ' from the end of the list. For example, 500 points, emax 100 and Value 75
                    ' give 100.
                    Dim no = (1 - HScrollBar1.Value / 100) * (ichart.countlist(0) - emax)
                    plotquick(nplot, no, 1)
                    XyChartNETCtl.Enabled = True
                    XyChartNETCtl.Focus()
                End If
            End If
        Catch ex As Exception
            XyChartNETCtl.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' One wheel notch of 120 changes the span by 12.
    ''' </summary>
    Private Sub XyChartNETCtl_MouseWheel(sender As Object, e As MouseEventArgs) Handles XyChartNETCtl.MouseWheel
        Try
            If ContextMenuStrip1.Items(0).Enabled = False Then
                Exit Sub
            End If
            If intra > 0 Then
                XyChartNETCtl.Enabled = False
                ' Intraday spans grow by 12 while under 300 and are clamped to 300 above it.
                ' Wheeling down below 60 resets to 0, and from 60 up shrinks by 12. A span of
                ' exactly 300 with a positive delta matches no branch.
                If e.Delta > 0 And nodintra < 300 Then
                    plotintraday(nplot, nodintra + e.Delta * 0.1, 3)
                ElseIf e.Delta > 0 And nodintra > 300 Then
                    plotintraday(nplot, 300, 3)
                ElseIf e.Delta < 0 And nodintra < 60 Then
                    plotintraday(nplot, 0, 3)
                ElseIf e.Delta < 0 And nodintra >= 60 Then
                    plotintraday(nplot, nodintra + e.Delta * 0.1, 3)
                End If
                XyChartNETCtl.Enabled = True
                XyChartNETCtl.Focus()
            Else
                If ContextMenuStrip1.Items(0).Enabled = True Then
                    XyChartNETCtl.Enabled = False
                    ' In daily mode, wheeling up shows 12 fewer days and wheeling down shows 12
                    ' more.
                    plotquick(nplot, _dayCount - e.Delta * 0.1, 1)
                    XyChartNETCtl.Enabled = True
                    XyChartNETCtl.Focus()
                End If
            End If
        Catch ex As Exception
            XyChartNETCtl.Enabled = True
        End Try
    End Sub
#End Region
End Class
