' Builds the portfolio table when a toolbar button is clicked. It reads each holding from
' portfolio.xml and gets a latest price for it. The price comes either from Yahoo calls or from
' local data directories, depending on the selected data source. For each holding it works out
' days held, percent gain and dollar gain, and it keeps running totals. The rows are bound to
' DataGridView1 and padded with blank rows, the totals are written into the first blank rows, and
' rows are coloured by gain. Form-level lists and settings (portsymbol, portname, database,
' numbase, realdir, eoddir) must be filled before the click.
Imports TradingTools
Imports XYChartNet
Imports System.Xml
Imports System.IO
Imports System.ComponentModel
Imports Microsoft.Win32
Imports System.Reflection.Assembly
Imports System.Net.Mail
Imports System.Net.Dns
Imports Microsoft.VisualBasic.Devices
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.DirectoryServices
Imports System.Data.OleDb
Imports System.Math
Imports System.Data
Imports Newtonsoft.Json


Partial Public Class Form13
    Inherits Form

    ''' <summary>
    ''' Produces one Stringvalue1 per holding in grid column order: symbol, name, open date, paid
    ''' price, quantity, last time, last price, days held, day change, percent gain and dollar gain.
    ''' The grid and status bar are then reworked around that list.
    ''' </summary>
    Sub ToolStripButton27_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton27.Click
        ' The totals are Integers, so each sum that mixes in Double values is rounded on
        ' assignment. For example, adding 31.5 to an investment of 0 stores 32.
        Dim profit As Integer = 0
        Dim investment As Integer = 0
        Dim curval As Integer = 0
        Dim loadstatus As Integer = 0
        ' Holds the holding rows first and the padding rows after them, so row index n is the
        ' first row past the holdings.
        Dim stringlist As New List(Of Stringvalue1)
        Try

            WebBrowser1.Stop()

            ' A running background load makes the click do nothing, before any flag or timer below
            ' is reset.
            If BackgroundWorker3.IsBusy = True Then
                Exit Sub

            End If
            ' Leaves the news view by blanking the browser and hiding the split container before
            ' the table is shown.
            If news = 1 Then
                news = 0
                WebBrowser1.DocumentText = "<html></html>"
                SplitContainer1.SendToBack()

            End If

            ' Stops the refresh timers so none fires while the list is rebuilt. Timer3 is switched
            ' back on later only on paths that load live or intraday data.
            demo = 0
            fundamental = 0
            Timer2.Enabled = False
            Timer3.Enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False
            Timer7.Enabled = False
            Timer8.Enabled = False
            selchart = 0
            Call tabControl(3, 1, 0)

            WebBrowser3.DocumentText = tabletab(WebBrowser3.Width - 35, WebBrowser3.Height - 75)
            WebBrowser3.BringToFront()
            ' An empty portfolio gets only blank rows, one per 22 pixels of screen height plus
            ' one. A 1080-pixel screen gives Int(49.09) = 49, so 50 rows.
            If portsymbol.Count = 0 Then
                Panel13.BringToFront()
                DataGridView1.BringToFront()

                ToolStripProgressBar2.Visible = False
                DataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                Dim num = Int(Screen.PrimaryScreen.Bounds.Height / 22)
                With DataGridView1
                    Dim i As Integer = 0
                    While i < num + 1

                        stringlist.Add(New Stringvalue1(" ", " ", " ", " ", " ", " ", " ", " ", " ", " ", ""))
                        i = i + 1

                    End While

                    .DataSource = stringlist
                    .CurrentCell.Selected = False

                    filename = "portfolio.xml"

                    Call clearselect()
                    tabletop = 1
                    charttop = 0
                    .Enabled = True

                End With
                Exit Sub

            End If
            With ToolStripStatusLabel1
                If ToolStripProgressBar1.Visible Then
                    ' The status label takes half the width left beside the visible progress bar,
                    ' plus 50 pixels, or half the client width plus 150 when the bar is hidden.
                    .Width = (Me.ClientRectangle.Width - ToolStripProgressBar1.Width) / 2 + 50
                Else
                    .Width = (Me.ClientRectangle.Width) / 2 + 150
                End If
            End With

            ToolStripStatusLabel2.Text = ""
            ToolStripProgressBar2.Minimum = 0
            ToolStripProgressBar2.Maximum = 100
            ToolStripProgressBar2.Value = 5
            ToolStripProgressBar2.Visible = True
            ' Counts the holdings added to stringlist. After the loops it is the row index where
            ' the totals start.
            Dim n As Integer = 0


            ' The Yahoo path walks the XML nodes tagged with the database name, not portsymbol, so
            ' the number of rows follows the file.
            If database(numbase) = "YAHOO" Then


                _xmlDocument.Load("portfolio.xml")

                For Each node1 As XmlNode In _xmlDocument.GetElementsByTagName(database(numbase))

                    ' Progress is the share of holdings done so far. Two of four done sets the bar
                    ' to 50.
                    ToolStripProgressBar2.Value = (CDbl(n) / CDbl(portsymbol.Count) * 100)
                    Dim sym = node1("symbol").InnerText

                    Dim symdesp = node1("name").InnerText

                    ' Open dates are stored as month/day/year. The parts are reordered to
                    ' year-month-day and converted to DateTime.
                    Dim dateopen() As String = node1("date").InnerText.Split("/")
                    Dim formatdate As DateTime

                    ' A date with fewer than three parts, or one that does not convert, falls back
                    ' to today's date, so days held becomes 1.
                    Try

                        formatdate = dateopen(2) & "-" & dateopen(0) & "-" & dateopen(1)

                    Catch ex As Exception

                        formatdate = System.DateTime.Today.Year & "-" & System.DateTime.Today.Month & "-" & System.DateTime.Today.Day


                    End Try

                    Dim paidprice = node1("price").InnerText
                    Dim heldqty = node1("quantity").InnerText

                    ' Small portfolios (under six holdings) use the one-week JSON call while
                    ' yahooresponse is set. Every other case uses ichart's five-day daily series.
                    If yahooresponse = True And portsymbol.Count < 6 Then

                        Dim y1Json = Oneweek(sym)
                        Dim y1 As trade = Nothing
                        y1 = JsonConvert.DeserializeObject(Of trade)(y1Json)

                        If y1.response = 200 Then
                            ' Days held counts both ends, so a holding bought on the day of the
                            ' last trade shows 1.
                            Dim daysheld = Math.Round(y1.lasttime.ToOADate - formatdate.ToOADate + 1, 0)
                            ' The fraction is rounded to three places before scaling. Paid 50 and
                            ' last 55 gives 0.1, shown as 10.
                            Dim percent1 = Math.Round((y1.lastclose - paidprice) / paidprice, 3) * 100
                            ' The dollar gain is whole units: (55 - 50) * 20 shares = 100.
                            Dim dollar1 = Math.Round((y1.lastclose - paidprice) * heldqty, 0)

                            profit = profit + dollar1
                            investment = investment + paidprice * heldqty
                            curval = curval + y1.lastclose * heldqty
                            stringlist.Add(New Stringvalue1(sym, symdesp, node1("date").InnerText, paidprice, heldqty, y1.lasttime, y1.lastclose, daysheld, y1.lastchange & "%", percent1 & "%", dollar1))

                        Else
                            stringlist.Add(New Stringvalue1(sym, symdesp, node1("date").InnerText, paidprice, heldqty, "N/A", "N/A", "N/A", "N/A", "N/A", "N/A"))
                        End If


                    Else

                        ' YahooPartner returns a status code and fills ichart's date and close
                        ' lists that are read below.
                        Dim quotestatus = ichart.YahooPartner(sym, "5d", "1d")


                        If quotestatus = 200 Then
                            ' Uses the last entry of the first series as the latest close.
                            Dim position = ichart.countlist(0) - 1
                            Dim i As DateTime = ichart.datelst(position)
                            Dim daysheld, j, chgpct, percent1, dollar1
                            ' Any conversion failure still yields a row. The last price becomes
                            ' "0", so the holding adds nothing to current value while its cost
                            ' still counts in investment.
                            Try
                                daysheld = i.ToOADate - formatdate.ToOADate + 1
                                j = ichart.closelst(position)
                                chgpct = ichart.percentchange()
                                ' A missing change value is shown as N/A instead of an empty cell.
                                If chgpct Is Nothing Then

                                    chgpct = "N/A"
                                End If
                                percent1 = Math.Round((j - paidprice) / paidprice, 3) * 100
                                dollar1 = Math.Round((j - paidprice) * heldqty, 0)
                            Catch ex As Exception
                                daysheld = 1
                                j = "0"
                                chgpct = "N/A"
                                percent1 = "N/A"
                                dollar1 = 0
                            End Try

                            profit = profit + dollar1
                            investment = investment + paidprice * heldqty
                            curval = curval + j * heldqty

                            stringlist.Add(New Stringvalue1(sym, symdesp, node1("date").InnerText, paidprice, heldqty, i, j, daysheld, chgpct, percent1 & "%", dollar1))

                        Else

                            stringlist.Add(New Stringvalue1(sym, symdesp, node1("date").InnerText, paidprice, heldqty, "N/A", "N/A", "N/A", "N/A", "N/A", "N/A"))
                        End If

                    End If

                    n = n + 1


                Next
                clear()

                ' Periodic refresh runs only while the Yahoo live response is enabled.
                If yahooresponse = True Then
                    Timer3.Enabled = True
                End If

            Else

                _xmlDocument.Load("portfolio.xml")

                ' This path walks portsymbol and looks up each holding by portname at the same
                ' index, so the two lists must be kept in the same order.
                Dim nodelist1 As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))

                For Each sym As Object In portsymbol
                    ' Each pass starts with empty values, so a symbol with no matching node does
                    ' not carry over the previous holding's values.
                    Dim symdesp As Object = Nothing, k As Object = Nothing, paidprice As Object = Nothing, heldqty As Object = Nothing
                    Dim formatdate As DateTime = Nothing

                    For Each node1 As XmlNode In nodelist1


                        ' Every node is checked. If several nodes share a name, the last one
                        ' supplies the values.
                        If Object.Equals(portname(n), node1("name").InnerText) Then

                            symdesp = node1("name").InnerText
                            k = node1("date").InnerText

                            Dim dateopen() As String = node1("date").InnerText.Split("/")

                            Try

                                formatdate = dateopen(2) & "-" & dateopen(0) & "-" & dateopen(1)

                            Catch ex As Exception

                                formatdate = System.DateTime.Today.Year & "-" & System.DateTime.Today.Month & "-" & System.DateTime.Today.Day


                            End Try

                            paidprice = node1("price").InnerText
                            heldqty = node1("quantity").InnerText


                        End If


                    Next

                    ' With a real-time directory set, the symbol's last record there is compared
                    ' with its last record in eoddir. Intraday data is used only when it is at
                    ' least as recent.
                    If realdir <> "" Then
                        _metaLib.OpenDirectory(realdir, IO.FileAccess.Read)
                        ' A symbol missing from the real-time directory goes straight to
                        ' end-of-day data.
                        If _metaLib.OpenSecuritySymbol(sym) = False Then
                            _metaLib.CloseDirectory()

                            loadstatus = intraday.getEOD(sym, eoddir)

                        Else

                            _metaLib.SeekForLastRecord()
                            Dim eod As PriceRecord = _metaLib.ReadPriceRecord()
                            ' MLDate is an eight-character YYYYMMDD string. It is cut into YYYY,
                            ' MM and DD and joined with dashes so CDate can read it.
                            Dim tempstring2 As String = eod.Date.MLDate
                            Dim date2() As String = {tempstring2.Substring(0, 4), tempstring2.Substring(4, 2), tempstring2.Substring(6, 2)}
                            Dim theDate2 As DateTime = CDate(Join(date2, "-"))
                            _metaLib.CloseDirectory()
                            ' The real-time directory is closed before eoddir is opened on the
                            ' same _metaLib object.
                            _metaLib.OpenDirectory(eoddir, IO.FileAccess.Read)

                            ' A symbol missing from the end-of-day directory can only use intraday
                            ' data, which also turns on the refresh timer.
                            If _metaLib.OpenSecuritySymbol(sym) = False Then
                                _metaLib.CloseDirectory()
                                loadstatus = intraday.getdata(sym, realdir)

                                Timer3.Enabled = True

                            Else

                                _metaLib.SeekForLastRecord()
                                Dim eod1 As PriceRecord = _metaLib.ReadPriceRecord()
                                Dim tempstring1 As String = eod1.Date.MLDate
                                Dim date1() As String = {tempstring1.Substring(0, 4), tempstring1.Substring(4, 2), tempstring1.Substring(6, 2)}
                                Dim theDate1 As DateTime = CDate(Join(date1, "-"))
                                _metaLib.CloseDirectory()

                                ' A tie in last dates goes to the intraday data.
                                If theDate2.ToOADate >= theDate1.ToOADate Then

                                    loadstatus = intraday.getdata(sym, realdir)
                                    Timer3.Enabled = True

                                Else

                                    loadstatus = intraday.getEOD(sym, eoddir)

                                End If
                            End If

                        End If
                    Else
                        loadstatus = intraday.getEOD(sym, eoddir)

                    End If

                    Dim finaldate, daysheld, lastprc, dayschange, pctchange, dollarchnge
                    ' A failed load shows the paid price as the last price. Gain is then zero, and
                    ' current value equals cost for that holding.
                    If loadstatus = 200 Then
                        Dim latestdate As DateTime = intraday.lastdate
                        Dim lasttime = intraday.lasttime
                        daysheld = latestdate.ToOADate - formatdate.ToOADate + 1
                        finaldate = CDate(latestdate & lasttime).ToUniversalTime.ToLocalTime
                        lastprc = intraday.lasttrade

                        dayschange = Math.Round(intraday.dayschange(), 2)
                        ' Here the percent is rounded after scaling, to two places. Paid 40 and
                        ' last 42 gives 5.
                        pctchange = Math.Round((lastprc - paidprice) / paidprice * 100, 2)
                        dollarchnge = Math.Round((lastprc - paidprice) * heldqty, 0)
                    Else
                        finaldate = k
                        daysheld = "1"
                        lastprc = paidprice
                        dayschange = "0.0"
                        pctchange = "0.0"
                        dollarchnge = "0.0"
                    End If
                    n = n + 1
                    profit = profit + dollarchnge
                    investment = investment + paidprice * heldqty
                    curval = curval + lastprc * heldqty
                    stringlist.Add(New Stringvalue1(sym, symdesp, k, paidprice, heldqty, finaldate, lastprc, daysheld, dayschange, pctchange & "%", dollarchnge))
                    ' The bar jumps to 50 once more than half the symbols are done. With five
                    ' symbols this happens after the third.
                    If n > portsymbol.Count / 2 Then
                        ToolStripProgressBar2.Value = 50
                    End If
                Next

                clear()

            End If

            DataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill

            Dim blankrows
            ' Pads the grid to roughly fill the screen at 22 pixels per row, with at least three
            ' blank rows plus one. Ten holdings on a 1080-pixel screen give Int(39.09) = 39, so 40
            ' blank rows. Holdings taller than the screen get 16.
            If (n * 22) <= (Screen.PrimaryScreen.Bounds.Height) Then
                blankrows = Math.Max(Int(((Screen.PrimaryScreen.Bounds.Height) - (n * 22)) / 22), 3)

            Else
                blankrows = 15


            End If


            Dim row As Integer = 0
            While row < blankrows + 1

                stringlist.Add(New Stringvalue1(" ", " ", " ", " ", " ", " ", " ", " ", " ", " ", ""))
                row = row + 1

            End While

            With DataGridView1

                .DataSource = stringlist
                .CurrentCell.Selected = False

                ' The totals are written into columns 9 and 10 of the first four rows after the
                ' holdings. The padding always supplies at least four rows, so these rows exist.
                .Rows(n).Cells(9).Value = "Total P/L"
                .Rows(n).Cells(10).Value = profit & ""
                .Rows(n + 1).Cells(9).Value = "Total Investment"
                .Rows(n + 1).Cells(10).Value = investment & ""
                .Rows(n + 2).Cells(9).Value = "Current Value"
                .Rows(n + 2).Cells(10).Value = curval & ""
                .Rows(n + 3).Cells(9).Value = "ROI"
                ' ROI is the profit as a percent of cost, to one decimal place. A profit of 150 on
                ' 1000 shows 15%.
                .Rows(n + 3).Cells(10).Value = Math.Round(profit / investment * 100, 1) & "%"

                Dim font As New Font("Microsoft Sans Serif", 8, FontStyle.Bold)

                .Rows(n).Cells(9).Style.Font = font
                .Rows(n).Cells(10).Style.Font = font
                .Rows(n + 1).Cells(9).Style.Font = font
                .Rows(n + 1).Cells(10).Style.Font = font
                .Rows(n + 2).Cells(9).Style.Font = font
                .Rows(n + 2).Cells(10).Style.Font = font
                .Rows(n + 3).Cells(9).Style.Font = font
                .Rows(n + 3).Cells(10).Style.Font = font
                ' Only the open date, paid price and quantity columns (third to fifth Stringvalue1
                ' arguments) stay editable.
                .Columns(0).ReadOnly = True
                .Columns(1).ReadOnly = True
                .Columns(2).ReadOnly = False
                .Columns(3).ReadOnly = False
                .Columns(4).ReadOnly = False

                .Columns(5).ReadOnly = True
                .Columns(6).ReadOnly = True
                .Columns(7).ReadOnly = True
                .Columns(8).ReadOnly = True
                .Columns(9).ReadOnly = True
                .Columns(10).ReadOnly = True
                .Columns(7).DisplayIndex = 7
                .Columns(8).DisplayIndex = 8
                .Columns(9).DisplayIndex = 9
                .Columns(10).DisplayIndex = 10

                ' Shades each holding row by percent gain. Above -5% but below zero is pale
                ' yellow, -5% or worse is pink, and zero or more is green. So -3% is yellow, and
                ' N/A fails CDbl and is left unshaded.
                For i As Integer = 0 To n - 1
                    Dim percent As String = DataGridView1.Rows(i).Cells(9).Value
                    Try

                        If CDbl(percent.Replace("%", "")) < 0 And CDbl(percent.Replace("%", "")) > -5 Then

                            DataGridView1.Rows(i).DefaultCellStyle.BackColor = Color.FromArgb(255, 255, 225)

                        ElseIf CDbl(percent.Replace("%", "")) <= -5 Then

                            DataGridView1.Rows(i).DefaultCellStyle.BackColor = Color.FromArgb(255, 215, 215)

                        ElseIf CDbl(percent.Replace("%", "")) >= 0 Then

                            DataGridView1.Rows(i).DefaultCellStyle.BackColor = Color.FromArgb(230, 255, 230)

                        End If
                    Catch ex As Exception

                    End Try

                Next

                ' Colours only the day-change cell: light blue for zero or more, pink when
                ' negative.
                For i As Integer = 0 To n - 1
                    Dim percent As String = DataGridView1.Rows(i).Cells(8).Value
                    Try

                        If CDbl(percent.Replace("%", "")) >= 0 Then

                            DataGridView1.Rows(i).Cells(8).Style.BackColor = Color.LightBlue

                        ElseIf CDbl(percent.Replace("%", "")) < 0 Then

                            DataGridView1.Rows(i).Cells(8).Style.BackColor = Color.FromArgb(255, 215, 215)

                        End If
                    Catch ex As Exception

                    End Try

                Next

                ' Cuts the last price to six characters without rounding, so 123.45678 shows as
                ' 123.45.
                For i As Integer = 0 To n - 1

                    Try
                        If DataGridView1.Rows(i).Cells(6).Value.ToString.Length > 6 Then
                            DataGridView1.Rows(i).Cells(6).Value = DataGridView1.Rows(i).Cells(6).Value.ToString.Substring(0, 6)
                        End If
                    Catch ex As Exception

                    End Try

                Next
            End With

            filename = "portfolio.xml"

            Panel13.BringToFront()
            DataGridView1.BringToFront()

            DataGridView1.Enabled = True
            ' Timer3 is left in whatever state the load paths set.
            Timer2.Enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False
            tabletop = 1
            charttop = 0
            clearselect()
            DataGridView1.ClearSelection()

            ToolStripProgressBar2.Value = 100
            ToolStripProgressBar2.Visible = False
            ' Stamps the status bar with the local time of this successful rebuild.
            ToolStripStatusLabel2.Text = "Last update " & Now.ToLocalTime()

            Exit Sub
        Catch ex As Exception
            ' Any failure above, including XML or grid errors, is reported as a server connection
            ' failure. A data directory left open by a failed read is closed.
            Try
                _metaLib.CloseDirectory()
            Catch ex2 As Exception
            End Try
            ' A failed load leaves the refresh timer off, so no refresh cycle follows the error.
            Timer3.Enabled = False
            Panel13.BringToFront()
            DataGridView1.BringToFront()

            tabletop = 1
            charttop = 0


            ToolStripProgressBar2.Value = 100
            ToolStripProgressBar2.Visible = False
            MsgBox("Unable to connect to the data server. Please try after some time")
            Exit Sub
        End Try


    End Sub

End Class
