' Builds the portfolio table in DataGridView1 from the holdings in portfolio.xml and the latest
' quotes fetched through intraday, and adds summary totals and row colouring. For each symbol in
' portsymbol, the handler reads the purchase details from the XML, fetches a quote, works out days
' held, day change, ROI and profit, and appends a Stringvalue1 row. The finished list is bound as
' the grid's DataSource. All five timers are stopped during the build, and only Timer3 is turned
' back on after a successful build. The two other handlers forward to a table builder.
Imports System.Management
Imports System.Threading
Imports System.ComponentModel
Imports System.IO
Imports System.Math
Imports XYChartNet
Imports Newtonsoft
Imports System.Xml
Partial Public Class Form4
    Inherits System.Windows.Forms.Form


    Private Sub TableToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles TableToolStripMenuItem.Click
        ' These are Object rather than numeric, so the XML strings are converted late-bound when
        ' they are used in arithmetic.
        Dim holdname, portquant, portprice, portdate, stockprice, quotetime, daysheld As Object
        Dim tstockprofit, tstockchange, tstockroi As Object
        Dim q, totalprofit, totalinvested, totalvalue, q4, ret As Integer
        Dim time1, time2 As DateTime
        Dim v1 As New List(Of Stringvalue1)
        q = 0
        totalprofit = 0
        totalinvested = 0
        totalvalue = 0
        q4 = 0
        Try
            news = 0
            Timer1.Enabled = False
            Timer2.Enabled = False
            Timer3.Enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False
            Call splitTimeroff()
            ' An empty portfolio still gets a grid of blank rows and the normal table layout. The
            ' handler then exits with every timer left off.
            If portsymbol.Count = 0 Then
                Me.DataGridView1.BringToFront()
                ToolStripProgressBar2.Visible = False
                DataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill

                ' For a screen 1080 pixels high, Int(1080 / 22) is 49, so the loop adds 50 blank
                ' rows.
                For c = 0 To Int(Screen.PrimaryScreen.Bounds.Height / 22)

                    v1.Add(New Stringvalue1(" ", " ", " ", " ", " ", " ", " ", " ", " ", " ", ""))

                Next

                Me.DataGridView1.DataSource = v1
                ' CurrentCell is only non-null once the grid has rows, which is why the rows are
                ' bound first.
                DataGridView1.CurrentCell.Selected = False
                filename = "portfolio.xml"
                Me.XyChartNETCtl.BringToFront()
                Me.DataGridView1.BringToFront()
                tabletop = 1
                Call showstrip(3)
                Call clearselect()
                MsgBox("No stocks found in your portfolio")
                DataGridView1.Enabled = True
                Exit Sub
            End If
            If ToolStripProgressBar1.Visible Then
                ' With a 1000-pixel client area and a 200-pixel progress bar, the label becomes
                ' 400 + 50 = 450 pixels wide.
                ToolStripStatusLabel1.Width = (Me.ClientRectangle.Width - ToolStripProgressBar1.Width) / 2 + 50
            Else
                ToolStripStatusLabel1.Width = Me.ClientRectangle.Width / 2 + 150
            End If
            XyChartNETCtl.Enabled = False
            ToolStripStatusLabel2.Text = ""
            ToolStripProgressBar2.Minimum = 0
            ToolStripProgressBar2.Maximum = 100
            ToolStripProgressBar2.Value = 0
            ToolStripProgressBar2.Visible = True
            ToolStripProgressBar2.Value = 10
            ret = 0

            _xmlDocument.Load("portfolio.xml")
            ' Elements are selected by the tag name held in database(numbase), not by a fixed
            ' name.
            Dim elemList As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
            For Each p In portsymbol
                ' Every element is scanned for each symbol, so if a symbol appears more than once,
                ' the last matching element supplies the values.
                For Each xn As XmlNode In elemList
                    If (Object.Equals(p, xn("symbol").InnerText)) Then

                        holdname = xn("name").InnerText
                        portdate = xn("date").InnerText
                        ' The stored date is month/day/year and is rebuilt as year-month-day
                        ' before CDate. If there are fewer than three parts or the date is
                        ' invalid, the catch falls back to today.
                        Dim d As String() = xn("date").InnerText.Split("/")

                        Try
                            time1 = CDate(d(2) & "-" & d(0) & "-" & d(1))
                        Catch ex As Exception
                            time1 = CDate(Date.Today.Year & "-" & Date.Today.Month & "-" & Date.Today.Day)
                        End Try

                        portprice = xn("price").InnerText
                        portquant = xn("quantity").InnerText

                    End If

                Next

                ' When a real-time directory is set, the symbol is looked up there first. The
                ' directory is closed before either fetch, and end-of-day data is used when the
                ' symbol is absent. A return value of 200 marks a successful fetch.
                If realdir <> "" Then
                    _metaLib.OpenDirectory(realdir, IO.FileAccess.ReadWrite)
                    If Not _metaLib.OpenSecuritySymbol(p) Then
                        _metaLib.CloseDirectory()
                        ret = intraday.getEOD(p, eoddir)
                    Else
                        _metaLib.CloseDirectory()
                        ret = intraday.getdata(p, realdir)
                    End If
                Else
                    ret = intraday.getEOD(p, eoddir)

                End If


                If ret = 200 Then
                    time2 = intraday.lastdate
                    quotetime = intraday.lasttime
                    ' The count is inclusive: a holding bought on the day of the last quote gives
                    ' 0 + 1 = 1 day.
                    daysheld = (time2.ToOADate - time1.ToOADate) + 1

                    ' lastdate and the lasttime string are joined and parsed as one date-time.
                    ' quotetime is reused to hold it.
                    Dim dt As Date = CDate(time2 & quotetime)
                    quotetime = dt.ToUniversalTime.ToLocalTime

                    stockprice = intraday.lasttrade
                    tstockchange = Math.Round(intraday.dayschange, 2)
                    ' Bought at 50 and now at 55 gives ((55 - 50) / 50) * 100 = 10, shown later as
                    ' "10%".
                    tstockroi = Math.Round(((((stockprice - portprice) / portprice) * 100)), 2)

                    ' Profit is rounded to a whole amount: (55 - 50) * 100 shares = 500.
                    tstockprofit = Math.Round(((stockprice - portprice) * portquant), 0)
                Else

                    ' Without a quote, the row shows the purchase date and the purchase price, so
                    ' change, ROI and profit are all zero.
                    quotetime = portdate

                    daysheld = "1"
                    stockprice = portprice
                    tstockchange = "0.0"
                    tstockroi = "0.0"
                    tstockprofit = "0.0"
                End If
                q = q + 1

                ' totalprofit, totalinvested and totalvalue are Integer, so each running total is
                ' rounded to a whole number at every addition.
                totalprofit = totalprofit + tstockprofit
                totalinvested = totalinvested + (portprice * portquant)
                totalvalue = totalvalue + (stockprice * portquant)
                v1.Add(New Stringvalue1(p, holdname, portdate, portprice, portquant, quotetime, stockprice, daysheld, tstockchange, tstockroi & "%", tstockprofit))

                ' The bar jumps once to 50 after more than half the symbols are done. It does not
                ' advance per symbol.
                If q > portsymbol.Count / 2 Then
                    ToolStripProgressBar2.Value = 50
                End If


            Next

            ToolStripProgressBar2.Value = 90

            Dim f As Object
            Me.DataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill

            ' Blank padding rows fill the rest of the screen at 22 pixels per row. With less than
            ' three rows of room left on the screen, 15 blank rows are added.
            If q * 22 <= Screen.PrimaryScreen.Bounds.Height - 66 Then

                ' At 1080 pixels with 10 holdings, Int((1080 - 220) / 22) is 39, so the loop below
                ' adds 40 blank rows.
                f = Int((Screen.PrimaryScreen.Bounds.Height - q * 22) / 22)

            Else
                f = 15

            End If

            ' Both branches leave f at 3 or more, so at least four blank rows follow the holdings.
            ' The four total rows written below need them.
            For c = 0 To f

                v1.Add(New Stringvalue1(" ", " ", " ", " ", " ", " ", " ", " ", " ", " ", ""))

            Next


            Me.DataGridView1.DataSource = v1
            DataGridView1.CurrentCell.Selected = False

            ' The totals overwrite columns 9 and 10 of the first four blank rows after the q
            ' holdings.
            DataGridView1.Rows(q).Cells(9).Value = "Total P/L"
            DataGridView1.Rows(q).Cells(10).Value = totalprofit
            DataGridView1.Rows(q + 1).Cells(9).Value = "Total Investment"
            DataGridView1.Rows(q + 1).Cells(10).Value = totalinvested
            DataGridView1.Rows(q + 2).Cells(9).Value = "Current Value"
            DataGridView1.Rows(q + 2).Cells(10).Value = totalvalue
            DataGridView1.Rows(q + 3).Cells(9).Value = "ROI"
            ' Whole-portfolio ROI: a total profit of 500 on 5000 invested gives 10%.
            DataGridView1.Rows(q + 3).Cells(10).Value = Math.Round((totalprofit / totalinvested) * 100, 1) & "%"

            Dim myFont As New Font("Microsoft Sans Serif", 8, FontStyle.Bold)

            DataGridView1.Rows(q).Cells(9).Style.Font = myFont
            DataGridView1.Rows(q).Cells(10).Style.Font = myFont

            DataGridView1.Rows(q + 1).Cells(9).Style.Font = myFont
            DataGridView1.Rows(q + 1).Cells(10).Style.Font = myFont

            DataGridView1.Rows(q + 2).Cells(9).Style.Font = myFont
            DataGridView1.Rows(q + 2).Cells(10).Style.Font = myFont

            DataGridView1.Rows(q + 3).Cells(9).Style.Font = myFont
            DataGridView1.Rows(q + 3).Cells(10).Style.Font = myFont

            ' Only columns 2 to 4 stay editable; the purchase date, price and quantity are passed
            ' to the constructor in those positions.
            DataGridView1.Columns(0).ReadOnly = True
            DataGridView1.Columns(1).ReadOnly = True
            DataGridView1.Columns(2).ReadOnly = False
            DataGridView1.Columns(3).ReadOnly = False
            DataGridView1.Columns(4).ReadOnly = False
            DataGridView1.Columns(5).ReadOnly = True
            DataGridView1.Columns(6).ReadOnly = True
            DataGridView1.Columns(7).ReadOnly = True
            DataGridView1.Columns(8).ReadOnly = True
            DataGridView1.Columns(9).ReadOnly = True
            DataGridView1.Columns(10).ReadOnly = True

            ' The display order of the last four columns is pinned to their index order.
            DataGridView1.Columns(7).DisplayIndex = 7
            DataGridView1.Columns(8).DisplayIndex = 8
            DataGridView1.Columns(9).DisplayIndex = 9
            DataGridView1.Columns(10).DisplayIndex = 10

            ' Holding rows are tinted by the percentage in column 9. For example, "-3.2%" becomes
            ' -3.2, which falls between 0 and -5 and gives pale yellow; -5 or below gives pink,
            ' and 0 or above gives pale green. A value that cannot be parsed leaves the row
            ' uncoloured.
            For c = 0 To q - 1

                Dim n As String = DataGridView1.Rows(c).Cells(9).Value
                Try
                    If CDbl(n.Replace("%", "")) < 0 And CDbl(n.Replace("%", "")) > -5 Then

                        DataGridView1.Rows(c).DefaultCellStyle.BackColor = Color.FromArgb(255, 255, 225)
                    ElseIf CDbl(n.Replace("%", "")) <= -5 Then
                        DataGridView1.Rows(c).DefaultCellStyle.BackColor = Color.FromArgb(255, 215, 215)
                    ElseIf CDbl(n.Replace("%", "")) >= 0 Then
                        DataGridView1.Rows(c).DefaultCellStyle.BackColor = Color.FromArgb(230, 255, 230)
                    End If
                Catch ex As Exception

                End Try

            Next

            ' Only the cell in column 8 is tinted, using the rounded day change: zero or above
            ' gives light blue, and below zero gives pink.
            For c = 0 To q - 1

                Dim n As String = DataGridView1.Rows(c).Cells(8).Value

                Try
                    If CDbl(n) >= 0 Then

                        DataGridView1.Rows(c).Cells(8).Style.BackColor = Color.LightBlue

                    ElseIf CDbl(n) < 0 Then
                        DataGridView1.Rows(c).Cells(8).Style.BackColor = Color.FromArgb(255, 215, 215)

                    End If
                Catch ex As Exception

                End Try

            Next

            filename = "portfolio.xml"

            ContextMenuStrip2.Items(6).Enabled = True
            ' Timer3 is the only timer restarted after a successful build; the other four are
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
            Call clearselect()

            tabletop = 1

            Call showstrip(3)

            Label1.Visible = False
            Label2.Visible = False
            DataGridView1.ClearSelection()


            ToolStripProgressBar2.Value = 100

            Me.ToolStripProgressBar2.Visible = False

            ' The status label records when the table was last rebuilt.
            ToolStripStatusLabel2.Text = "Last update " & Now.ToLocalTime

        Catch ex As Exception

            ' On failure, the grid is re-enabled and the table view is restored with Timer3 off.
            ' The holding rows are not rebound.
            Me.Timer3.Enabled = False
            DataGridView1.Enabled = True

            Me.XyChartNETCtl.BringToFront()
            Me.DataGridView1.BringToFront()
            tabletop = 1

            Call showstrip(3)

            MsgBox("Unable to create this table. There is some error in the data supplied.")
            ToolStripProgressBar2.Value = 100

            Me.ToolStripProgressBar2.Visible = False

        End Try
    End Sub


    ''' <summary>
    ''' Forwards to the second table builder; any exception from it is discarded.
    ''' </summary>
    Private Sub ViewTradebookToolStripMenuItem1_Click(sender As System.Object, e As System.EventArgs) Handles ViewTradebookToolStripMenuItem1.Click
        Try

            Call TableToolStripMenuItem2_Click(Me, e)

        Catch ex As Exception

        End Try
    End Sub

    Private Sub ViewPortfolioToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ViewPortfolioToolStripMenuItem.Click
        Try
            ' The grid is disabled during the rebuild. TableToolStripMenuItem_Click re-enables it
            ' on the empty, success and error paths.
            DataGridView1.Enabled = False
            Call TableToolStripMenuItem_Click(Me, e)

        Catch ex As Exception

        End Try
    End Sub


End Class
