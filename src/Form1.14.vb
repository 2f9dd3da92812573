' Builds the portfolio table. The main handler stops the timers and reads every entry under the
' tag `database(numbase)` in portfolio.xml. For each symbol it asks `ichart` for recent quotes and
' computes days held, percent change and profit. It then binds the rows to DataGridView1, pads the
' grid with blank rows and writes four summary rows into the first padding rows. After that it
' colours the rows and turns Timer3 back on. The other two handlers only forward menu clicks and
' swallow any exception.
Imports System.Math
Imports MetaLib.Calculations
Imports System.Drawing.Drawing2D
Imports XYChartNet

Imports System.Threading
Imports System.Xml
Imports System.ComponentModel

Imports MetaLib.Misc
Imports MetaLib.Strings

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub TableToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TableToolStripMenuItem.Click
        ' These Integer totals take each addition converted to Integer, so fractional amounts are
        ' lost per holding rather than once at the end.
        Dim sumprofit, suminvestment, sumcurrentvalue As Integer

        Dim tablerows As New List(Of Stringvalue1)()

        Try


            news = 0
            Timer1.Enabled = False
            Timer2.Enabled = False
            Timer3.Enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False
            splitTimeroff()
            ' With no symbols, the grid is filled with blank rows and the method exits early. All
            ' five timers stay disabled on this path because Timer3 is only re-enabled after a
            ' successful load.
            If portsymbol.Count = 0 Then
                DataGridView1.BringToFront()
                ToolStripProgressBar2.Visible = False
                DataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                ' Screen height divided by 22, truncated; for a height of 1080 this gives 49, and
                ' the loop below adds 50 blank rows (counter 0 through 49).
                Dim rowlimit As Object = Int(Screen.PrimaryScreen.Bounds.Height / 22)
                Dim blankrow As Integer = 0
                While blankrow < rowlimit + 1
                    tablerows.Add(New Stringvalue1(" ", " ", " ", " ", " ", " ", " ", " ", " ", " ", ""))
                    blankrow += 1
                End While
                DataGridView1.DataSource = tablerows
                DataGridView1.CurrentCell.Selected = False
                filename = "portfolio.xml"
                XyChartNETCtl.BringToFront()
                DataGridView1.BringToFront()
                tabletop = 1
                showstrip(3)
                MsgBox("No stocks found in your portfolio")
                DataGridView1.Enabled = True
                Exit Sub
            End If
            If ToolStripProgressBar1.Visible = True Then
                ' For example, with a client width of 1000 and a progress bar 200 wide, the label
                ' becomes 450 wide; without the bar it would be 650.
                ToolStripStatusLabel1.Width = (Me.ClientRectangle.Width - ToolStripProgressBar1.Width) / 2 + 50
            Else
                ToolStripStatusLabel1.Width = Me.ClientRectangle.Width / 2 + 150
            End If
            XyChartNETCtl.Enabled = False
            XyChartNETCtl.BringToFront()
            DataGridView1.BringToFront()
            ToolStripStatusLabel2.Text = ""
            ToolStripProgressBar2.Minimum = 0
            ToolStripProgressBar2.Maximum = 100
            ToolStripProgressBar2.Value = 0
            ToolStripProgressBar2.Visible = True
            Dim row As Integer = 0

            _xmlDocument.Load("portfolio.xml")
            Dim xmllist As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
            Dim namex, symbolx, pricex, quantityx, changex, percentx, respcode As Object

            For Each i As XmlNode In xmllist
                ' Reports progress as the share of `portsymbol.Count` processed so far, not of the
                ' XML node count.
                ToolStripProgressBar2.Value = (row / portsymbol.Count) * 100

                symbolx = i("symbol").InnerText
                namex = i("name").InnerText
                Dim dates() As String = i("date").InnerText.Split("/")
                Dim datex As Date
                Try
                    ' The stored date text is split on "/" and reassembled as
                    ' third-part-first-part-second part. Text with fewer than three parts throws
                    ' and falls back to today's date.
                    datex = dates(2) & "-" & dates(0) & "-" & dates(1)
                Catch ex As Exception
                    datex = Date.Today.Year & "-" & Date.Today.Month & "-" & Date.Today.Day
                End Try


                pricex = i("price").InnerText
                quantityx = i("quantity").InnerText
                ' The one-month request is used only when `ichart.yahooresponse` is set and there
                ' are fewer than six symbols; otherwise a five-day, one-day-interval request is
                ' made.
                Dim datecheck As Boolean = ichart.yahooresponse And portsymbol.Count < 6
                If datecheck = True Then
                    respcode = ichart.Onemonth(symbolx)
                Else
                    respcode = ichart.YahooPartner(symbolx, "5d", "1d")
                End If
                ' Only a response code of 200 leads to quote figures; any other code gives a row
                ' of "N/A" values that adds nothing to the totals.
                Dim obj1 As Boolean = respcode = 200
                If obj1 = True Then
                    ' Uses the last element of the returned lists, taking its length from
                    ' `countlist(0)`, as the latest quote.
                    Dim index = ichart.countlist(0) - 1
                    Dim currdate As Date = ichart.datelst(index)
                    Dim currtime As Date
                    Try
                        currtime = ichart.timelst(index)
                    Catch ex As Exception
                        currtime = currdate
                    End Try

                    Dim days, lastprice, profit As Object
                    Try
                        ' OLE date difference plus one, so a holding bought on the latest quote's
                        ' day counts as 1 day.
                        days = currdate.ToOADate - datex.ToOADate + 1
                        lastprice = ichart.closelst(index)
                        percentx = ichart.percentchange
                        If percentx Is Nothing Then percentx = "N/A"
                        ' Price 100 and last price 112.34 give 0.1234, rounded to 0.123 and then
                        ' scaled to about 12.3; profit for quantity 10 is 123.4, rounded to 123.
                        changex = Round((lastprice - pricex) / pricex, 3) * 100
                        profit = Round((lastprice - pricex) * quantityx, 0)

                    Catch ex As Exception

                        ' Any failure in the figures leaves a zero last price and profit, so this
                        ' holding still adds its cost to the investment total but nothing to the
                        ' current value.
                        days = 1
                        lastprice = "0"
                        percentx = "N/A"
                        changex = "N/A"
                        profit = 0
                    End Try
                    sumprofit += profit
                    suminvestment += pricex * quantityx
                    sumcurrentvalue += lastprice * quantityx
                    tablerows.Add(New Stringvalue1(symbolx, namex, datex, pricex, quantityx, currtime, lastprice, days, percentx, changex & "%", profit))

                Else
                    tablerows.Add(New Stringvalue1(symbolx, namex, datex, pricex, quantityx, "N/A", "N/A", "N/A", "N/A", "N/A", "N/A"))
                End If
                row += 1
            Next i

            DataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            ' The padding fills the rest of the screen height when the data rows fit; otherwise 15
            ' are used. The floor of 3 plus the extra loop pass guarantees at least four blank
            ' rows for the summary cells written below.
            Dim obj As Boolean = (row * 22) <= Screen.PrimaryScreen.Bounds.Height
            Dim fillercount
            If obj = True Then
                fillercount = Int((Screen.PrimaryScreen.Bounds.Height - row * 22) / 22)
            Else
                fillercount = 15
            End If
            If fillercount < 3 Then fillercount = 3
            Dim fillrow As Integer = 0
            While fillrow < fillercount + 1
                tablerows.Add(New Stringvalue1(" ", " ", " ", " ", " ", " ", " ", " ", " ", " ", ""))
                fillrow += 1
            End While
            DataGridView1.DataSource = tablerows
            DataGridView1.CurrentCell.Selected = False
            ' The summary labels and values go into columns 9 and 10 of the first four padding
            ' rows, directly after the last data row.
            DataGridView1.Rows(row).Cells(9).Value = "Total P/L"
            DataGridView1.Rows(row).Cells(10).Value = sumprofit & ""
            DataGridView1.Rows(row + 1).Cells(9).Value = "Total Investment"
            DataGridView1.Rows(row + 1).Cells(10).Value = suminvestment & ""
            DataGridView1.Rows(row + 2).Cells(9).Value = "Current Value"
            DataGridView1.Rows(row + 2).Cells(10).Value = sumcurrentvalue & ""
            DataGridView1.Rows(row + 3).Cells(9).Value = "ROI"
            ' ROI is total profit over total investment; 123 on 1000 shows as "12.3%".
            DataGridView1.Rows(row + 3).Cells(10).Value = Round(sumprofit / suminvestment * 100, 1) & "%"
            Dim f As New Font("Microsoft Sans Serif", 8, FontStyle.Bold)
            DataGridView1.Rows(row).Cells(9).Style.Font = f
            DataGridView1.Rows(row).Cells(10).Style.Font = f
            DataGridView1.Rows(row + 1).Cells(9).Style.Font = f
            DataGridView1.Rows(row + 1).Cells(10).Style.Font = f
            DataGridView1.Rows(row + 2).Cells(9).Style.Font = f
            DataGridView1.Rows(row + 2).Cells(10).Style.Font = f
            DataGridView1.Rows(row + 3).Cells(9).Style.Font = f
            DataGridView1.Rows(row + 3).Cells(10).Style.Font = f

            DataGridView1.Columns(0).ReadOnly = True
            DataGridView1.Columns(1).ReadOnly = True
            ' Only columns 2 to 4 stay editable, matching the date, price and quantity arguments
            ' given to Stringvalue1.
            DataGridView1.Columns(2).ReadOnly = False
            DataGridView1.Columns(3).ReadOnly = False
            DataGridView1.Columns(4).ReadOnly = False
            DataGridView1.Columns(5).ReadOnly = True
            DataGridView1.Columns(6).ReadOnly = True
            DataGridView1.Columns(7).ReadOnly = True
            DataGridView1.Columns(8).ReadOnly = True
            DataGridView1.Columns(9).ReadOnly = True
            DataGridView1.Columns(10).ReadOnly = True
            DataGridView1.Columns(7).DisplayIndex = 7
            DataGridView1.Columns(8).DisplayIndex = 8
            DataGridView1.Columns(9).DisplayIndex = 9
            DataGridView1.Columns(10).DisplayIndex = 10


            ' Only data rows are coloured. Column 9 holds the change text with "%" appended; for
            ' example "-3.2%" is pale yellow, "-5%" or lower is pale red, and zero or above is
            ' pale green. "N/A%" fails CDbl and leaves the row uncoloured.
            For i As Integer = 0 To row - 1
                Dim col As String = DataGridView1.Rows(i).Cells(9).Value
                Try
                    Dim obj2 As Boolean = (CDbl(col.Replace("%", "")) < 0) And (CDbl(col.Replace("%", "")) > -5)
                    If obj2 = True Then
                        DataGridView1.Rows(i).DefaultCellStyle.BackColor = Color.FromArgb(255, 255, 225)
                    Else
                        Dim obj6 As Boolean = CDbl(col.Replace("%", "")) <= -5
                        If obj6 = True Then
                            DataGridView1.Rows(i).DefaultCellStyle.BackColor = Color.FromArgb(255, 215, 215)
                        Else
                            Dim obj5 As Boolean = CDbl(col.Replace("%", "")) >= 0
                            If obj5 = True Then
                                DataGridView1.Rows(i).DefaultCellStyle.BackColor = Color.FromArgb(230, 255, 230)
                            End If
                        End If
                    End If
                Catch ex As Exception

                End Try
            Next

            For i As Integer = 0 To row - 1
                ' Column 8 is coloured light blue for zero or above and pale red below zero; "N/A"
                ' throws and is skipped.
                Dim col As String = DataGridView1.Rows(i).Cells(8).Value
                Try
                    Dim obj4 As Boolean = CDbl(col.Replace("%", "")) >= 0
                    If obj4 = True Then
                        DataGridView1.Rows(i).Cells(8).Style.BackColor = Color.LightBlue
                    Else
                        Dim obj7 As Boolean = CDbl(col.Replace("%", "")) < 0
                        If obj7 = True Then
                            DataGridView1.Rows(i).Cells(8).Style.BackColor = Color.FromArgb(255, 215, 215)
                        End If
                    End If
                Catch ex As Exception

                End Try
            Next

            For i As Integer = 0 To row - 1
                Try
                    Dim obj3 As Boolean = DataGridView1.Rows(i).Cells(6).Value.ToString.Length > 6
                    If obj3 = True Then
                        ' Values longer than six characters are cut to their first six, so
                        ' "112.3456" shows as "112.34".
                        DataGridView1.Rows(i).Cells(6).Value = DataGridView1.Rows(i).Cells(6).Value.ToString.Substring(0, 6)
                    End If
                Catch ex As Exception

                End Try
            Next


            filename = "portfolio.xml"
            ContextMenuStrip2.Items(6).Enabled = True
            ' Timer3 is the only timer switched back on after a successful load; the others are
            ' explicitly kept off.
            Timer3.Enabled = True
            XyChartNETCtl.Enabled = True
            XyChartNETCtl.BringToFront()
            DataGridView1.BringToFront()
            DataGridView1.Enabled = True
            Timer1.Enabled = False
            Timer2.Enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False
            clearselect()
            tabletop = 1
            showstrip(3)


            Label1.Visible = False
            Label2.Visible = False
            DataGridView1.ClearSelection()
            ToolStripProgressBar2.Value = 100
            ToolStripProgressBar2.Visible = False
            ' The timestamp is written only when the whole load succeeded.
            ToolStripStatusLabel2.Text = "Last update " & Now.ToLocalTime
        Catch ex As Exception
            ' Any failure here, including a missing or unreadable portfolio.xml, is reported as a
            ' connection problem and leaves Timer3 off.
            Timer3.Enabled = False
            XyChartNETCtl.BringToFront()
            DataGridView1.BringToFront()
            tabletop = 1
            showstrip(3)

            DataGridView1.Enabled = True
            MsgBox("Unable to connect to the data server. Please try after some time")
            ToolStripProgressBar2.Value = 100
            ToolStripProgressBar2.Visible = False
        End Try
    End Sub

    Private Sub ViewTradebookToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ViewTradebookToolStripMenuItem1.Click
        Try
            ' Forwards to TableToolStripMenuItem2_Click with this form as sender and discards any
            ' exception it raises.
            TableToolStripMenuItem2_Click(Me, e)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ViewPortfolioToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ViewPortfolioToolStripMenuItem.Click
        Try
            ' The grid is re-enabled by TableToolStripMenuItem_Click on the empty-portfolio path,
            ' after a successful load and after a failed load.
            DataGridView1.Enabled = False
            TableToolStripMenuItem_Click(Me, e)

        Catch ex As Exception

        End Try
    End Sub

End Class
