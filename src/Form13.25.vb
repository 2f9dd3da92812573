' Two toolbar handlers switch the form's main area between a watchlist table and a chart page. The
' table handler reads each watchlist entry from watchlist.xml for the current source,
' database(numbase). For the YAHOO source it fetches quotes through ichart; for any other source
' it reads MetaStock intraday and end-of-day directories and loads data through intraday. It then
' builds Stringvalue6 rows, pads them with blank rows to fill the screen, binds them to
' DataGridView1 and colours them by percentage. Both handlers return at once while
' BackgroundWorker3 is busy, and both set the shared tabletop, charttop, selchart and filename
' fields.
Imports System.Math
Imports System.Security.Cryptography
Imports System.IO
Imports System.Drawing.Color
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Imports System.Globalization.CultureInfo
Imports System.ComponentModel
Imports System.Xml
Imports mshtml
Imports LorveRio.ChartPageBuilder
Imports LorveRio.My.Resources
Imports MetaStock
Imports TradingTools
Imports MetaStock.Api
Imports MetaStock.NativeApi
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Net.Mail
Imports System.Management.ManagementObject
Imports System.Security.Permissions
Imports System.Data.OleDb
Imports Microsoft.Win32


Partial Public Class Form13
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Any exception anywhere in the rebuild, including a failed XML load or quote fetch, goes to
    ''' the outer catch, which turns Timer3 off and shows the connection message.
    ''' </summary>
    Private Sub ToolStripButton31_Click(sender As Object, e As EventArgs) Handles ToolStripButton31.Click
        Dim i As Integer = 0
        Dim stringdatalist As New List(Of Stringvalue6)
        Try


            If BackgroundWorker3.IsBusy <> True Then
                WebBrowser1.Stop()
                ' While the news page is showing, blank WebBrowser1 and push SplitContainer1
                ' behind the other controls before the table takes over.
                If news = 1 Then
                    news = 0
                    WebBrowser1.DocumentText = "<html></html>"
                    SplitContainer1.SendToBack()
                End If

                ' Timers 2, 3, 4, 5, 7 and 8 all stop here. Timer3 is switched back on further
                ' down only when live data is used.
                demo = 0
                fundamental = 0
                Timer2.Enabled = False
                Timer3.Enabled = False
                Timer4.Enabled = False
                Timer5.Enabled = False
                Timer7.Enabled = False
                Timer8.Enabled = False
                selchart = 1
                tabControl(3, 1, 0)
                WebBrowser3.DocumentText = tabletab(WebBrowser3.Width - 35, WebBrowser3.Height - 75)
                WebBrowser3.BringToFront()

                ' An empty watchlist still gets a full-screen grid of blank rows, then the method
                ' exits. With a 1080 px screen, Int(1080 / 22) = 49, and the loop from 0 to 49
                ' adds 50 rows.
                If watchsymbol.Count = 0 Then
                    Panel13.BringToFront()
                    DataGridView1.BringToFront()


                    ToolStripProgressBar2.Value = 0
                    ToolStripProgressBar2.Visible = False
                    DataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                    For i = 0 To (Int(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height / (22)))

                        stringdatalist.Add(New Stringvalue6(" ", " ", " ", " ", " ", " ", " ", " ", " ", " ", ""))
                    Next
                    DataGridView1.DataSource = stringdatalist


                    filename = "watchlist.xml"
                    ' Binding a non-empty list creates a current cell, so its highlight is cleared
                    ' to leave no row looking selected.
                    DataGridView1.CurrentCell.Selected = False
                    clearselect()
                    tabletop = 1
                    charttop = 0
                    DataGridView1.Enabled = True

                    Exit Sub
                End If


                ' The status label width depends on whether the other progress bar is taking space
                ' in the strip.
                If ToolStripProgressBar1.Visible = True Then
                    ToolStripStatusLabel1.Width = (Me.ClientRectangle.Width - ToolStripProgressBar1.Width) / 2 + 50
                Else
                    ToolStripStatusLabel1.Width = (Me.ClientRectangle.Width) / 2 + 150
                End If

                ToolStripStatusLabel2.Text = ""
                ToolStripProgressBar2.Minimum = 0
                ToolStripProgressBar2.Maximum = 100
                ToolStripProgressBar2.Value = 5
                ToolStripProgressBar2.Visible = True
                ' From here i counts processed symbols. It later sets how many leading grid rows
                ' are data rows to colour and how many padding rows to add.
                i = 0


                ' The YAHOO branch walks the XML nodes directly and does not match them against
                ' watchsymbol. Progress is i as a share of watchsymbol.Count.
                If database(numbase) = "YAHOO" Then

                    _xmlDocument.Load("watchlist.xml")
                    Dim symbolnode As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
                    Dim symbol, companyname, watchprice
                    For Each symbolvalue As XmlNode In symbolnode
                        ToolStripProgressBar2.Value = ((i / watchsymbol.Count) * 100)
                        symbol = symbolvalue.Item("symbol").InnerText
                        companyname = symbolvalue.Item("name").InnerText
                        ' The stored date is month/day/year and is rebuilt as year-month-day for
                        ' CDate. A value with fewer than three parts, or one that will not parse,
                        ' falls back to today.
                        Dim parts() As String = (symbolvalue.Item("date").InnerText).Split("/")

                        Dim watchdate As Date
                        Try
                            watchdate = CDate(parts(2) & "-" & parts(0) & "-" & parts(1))
                        Catch ex As Exception
                            watchdate = CDate(Date.Today.Year & "-" & Date.Today.Month & "-" & Date.Today.Day)
                        End Try

                        watchprice = symbolvalue.Item("price").InnerText

                        Dim quotestatus
                        ' When yahooresponse is set, Onemonth is used. Otherwise YahooPartner is
                        ' asked for a five-day range at one-day interval. Both return a status
                        ' where 200 means data is loaded.
                        If ichart.yahooresponse = True Then
                            quotestatus = ichart.Onemonth(symbol)
                        Else

                            quotestatus = ichart.YahooPartner(symbol, "5d", "1d")
                        End If

                        If quotestatus = 200 Then

                            ' The newest bar is the last element, at countlist(0) - 1, and the
                            ' date, time, close, high and low lists are all read at that index.
                            Dim index = ichart.countlist(0) - 1

                            Dim latesttime As Date = CDate(ichart.datelst(index))
                            Dim latesttrade As Date
                            ' If the time entry does not parse, the bar's date alone serves as the
                            ' trade time.
                            Try
                                latesttrade = CDate(ichart.timelst(index))
                            Catch ex As Exception
                                latesttrade = latesttime
                            End Try
                            Dim nooftradingdays
                            Try
                                ' This counts calendar days inclusive of both ends. A watch date
                                ' on a Monday and a latest bar on the Friday give 4 + 1 = 5.
                                nooftradingdays = latesttime.ToOADate - watchdate.ToOADate + 1
                            Catch ex As Exception
                                nooftradingdays = 1
                            End Try

                            Dim latestclose = ichart.closelst(index)

                            Dim previousopen = ichart.previousopen()
                            Dim latesthigh = ichart.highlst(index)

                            Dim latestlow = ichart.lowlst(index)

                            Dim daysgain = ichart.percentchange()
                            ' When there is no previous open, the day's gain is shown as N/A.
                            If previousopen Is Nothing Then
                                previousopen = "N/A"
                                daysgain = "N/A"
                            End If
                            Dim priceinc
                            Try
                                ' The ratio is rounded to three decimals before scaling, so the
                                ' percent has one decimal. A close of 101.23 on a watch price of
                                ' 100 gives 0.0123, rounded to 0.012, then 1.2. A non-numeric or
                                ' zero price lands in the catch and shows 0.
                                priceinc = Math.Round(((latestclose - watchprice) / watchprice), 3) * 100
                            Catch ex As Exception
                                priceinc = "0"
                            End Try

                            stringdatalist.Add(New Stringvalue6(symbol, companyname, symbolvalue.Item("date").InnerText, watchprice, nooftradingdays, latesttrade, latestclose, latesthigh, latestlow, daysgain, priceinc & "%"))
                        Else
                            ' A non-200 status still adds the symbol's row, with N/A market fields
                            ' and zero percentages.
                            stringdatalist.Add(New Stringvalue6(symbol, companyname, symbolvalue.Item("date").InnerText, watchprice, ("N/A"), ("N/A"), ("N/A"), ("N/A"), ("N/A"), "0%", "0%"))
                        End If
                        i += 1
                    Next
                    ' Timer3 is re-enabled only when the ichart path is answering through
                    ' yahooresponse.
                    ichart.clear()
                    If ichart.yahooresponse = True Then
                        Timer3.Enabled = True
                    End If
                Else
                    ' The non-YAHOO branch iterates watchsymbol and scans every XML node for a
                    ' matching symbol text to pick up its name, date and price.
                    Dim lastvalue
                    Dim lasttradetime, watchdatetext, highvalue, lowvalue, changevalue, pricechange
                    Dim companyname, watchprice
                    Dim watchdate As Date

                    Dim latesttrade As Date
                    Dim nooftradingdays As Object, loadstatus As Integer
                    loadstatus = 0


                    _xmlDocument.Load("watchlist.xml")
                    Dim symbolnode As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
                    For Each watchlistsymbol In watchsymbol
                        For Each symbolvalue As XmlNode In symbolnode
                            If Equals(watchlistsymbol, symbolvalue.Item("symbol").InnerText) Then
                                companyname = symbolvalue.Item("name").InnerText
                                watchdatetext = symbolvalue.Item("date").InnerText

                                Dim parts() As String = (symbolvalue.Item("date").InnerText).Split("/")

                                Try
                                    watchdate = CDate(parts(2) & "-" & parts(0) & "-" & parts(1))
                                Catch ex As Exception
                                    watchdate = CDate(Date.Today.Year & "-" & Date.Today.Month & "-" & Date.Today.Day)
                                End Try

                                watchprice = symbolvalue.Item("price").InnerText


                            End If
                        Next

                        ' With an intraday directory configured, the newer source wins. The
                        ' symbol's last record date in realdir is compared with its last date in
                        ' eoddir, and intraday is used when it is the same day or later, otherwise
                        ' EOD is used. A symbol missing from one directory falls to the other.
                        ' Each OpenDirectory is paired with CloseDirectory before the next open,
                        ' because _metaLib holds one directory at a time.
                        If realdir <> "" Then
                            _metaLib.OpenDirectory(realdir, FileAccess.Read)
                            If (_metaLib.OpenSecuritySymbol(watchlistsymbol) = False) Then
                                _metaLib.CloseDirectory()
                                loadstatus = intraday.getEOD(watchlistsymbol, eoddir)
                            Else
                                _metaLib.SeekForLastRecord()
                                Dim price As PriceRecord = _metaLib.ReadPriceRecord()
                                ' MLDate is an eight-digit yyyymmdd string, split into yyyy-mm-dd
                                ' so CDate reads it regardless of culture order.
                                Dim option1 As String = price.Date.MLDate
                                Dim arrstring As String() = {option1.Substring(0, 4), option1.Substring(4, 2), option1.Substring(6, 2)}
                                Dim intradaydate As Date = CDate(String.Join("-", arrstring))
                                _metaLib.CloseDirectory()

                                _metaLib.OpenDirectory(eoddir, FileAccess.Read)
                                If _metaLib.OpenSecuritySymbol(watchlistsymbol) = False Then
                                    _metaLib.CloseDirectory()
                                    loadstatus = intraday.getdata(watchlistsymbol, realdir)
                                    ' Timer3 runs whenever intraday data was chosen.
                                    Timer3.Enabled = True
                                Else
                                    _metaLib.SeekForLastRecord()
                                    Dim dayprice As PriceRecord = _metaLib.ReadPriceRecord()
                                    Dim day1COL As String = dayprice.Date.MLDate
                                    Dim arrstring1 As String() = {day1COL.Substring(0, 4), day1COL.Substring(4, 2), day1COL.Substring(6, 2)}
                                    Dim eoddate As Date = CDate(String.Join("-", arrstring1))
                                    _metaLib.CloseDirectory()
                                    If intradaydate.ToOADate >= eoddate.ToOADate Then

                                        loadstatus = intraday.getdata(watchlistsymbol, realdir)
                                        Timer3.Enabled = True
                                    Else

                                        loadstatus = intraday.getEOD(watchlistsymbol, eoddir)
                                    End If
                                End If
                            End If
                        Else

                            ' Without realdir, only end-of-day data is loaded.
                            loadstatus = intraday.getEOD(watchlistsymbol, eoddir)
                        End If



                        If loadstatus = 200 Then
                            latesttrade = CDate(intraday.lastdate())
                            Dim latesttime = intraday.lasttime()
                            ' This uses the same inclusive calendar-day count as the YAHOO branch.
                            nooftradingdays = latesttrade.ToOADate - watchdate.ToOADate + 1

                            ' The date and time texts are joined and parsed together into a single
                            ' trade timestamp.
                            lasttradetime = CDate(latesttrade & latesttime).ToUniversalTime.ToLocalTime()


                            lastvalue = intraday.lasttrade()
                            highvalue = intraday.high()
                            lowvalue = intraday.low()
                            changevalue = Math.Round(intraday.dayschange(), 2)
                            ' Here the percent is rounded to two decimals after scaling. A last
                            ' trade of 105.5 on a watch price of 100 gives 5.5.
                            pricechange = Math.Round((((lastvalue - watchprice) / watchprice) * 100), 2)
                        Else
                            ' A failed load keeps the row, showing the watch date as trade time,
                            ' the watch price as last value and zero for the rest.
                            lasttradetime = watchdatetext
                            nooftradingdays = "1"
                            lastvalue = watchprice
                            lowvalue = "0.0"
                            highvalue = "0.0"
                            changevalue = "0.0"
                            pricechange = "0.0"
                        End If
                        i += 1
                        stringdatalist.Add(New Stringvalue6(watchlistsymbol, companyname, watchdatetext, watchprice, nooftradingdays, lasttradetime, lastvalue, highvalue, lowvalue, changevalue, pricechange & "%"))
                        ' Progress moves from 5 straight to 50 once past the halfway symbol. There
                        ' are no finer steps in this branch.
                        If i > watchsymbol.Count / 2 Then ToolStripProgressBar2.Value = 50

                    Next
                    ichart.clear()
                End If


                DataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                Dim k As Object
                ' Pad with Int((screen height - i * 22) / 22) + 1 blank rows, using 22 px as the
                ' assumed row height. On a 1080 px screen with 10 symbols, Int(860 / 22) = 39,
                ' which adds 40 rows. If the data alone overflows the screen, 16 blank rows are
                ' added.
                If i * 22 <= System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height Then
                    k = Int((System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height - i * 22) / (22))
                Else
                    k = 15
                End If
                For j = 0 To k
                    stringdatalist.Add(New Stringvalue6(" ", " ", " ", " ", " ", " ", " ", " ", " ", " ", ""))
                Next

                DataGridView1.DataSource = stringdatalist

                DataGridView1.CurrentCell.Selected = False



                ' Only the third and fourth columns accept edits. The rest are read-only.
                DataGridView1.Columns(0).ReadOnly = True
                DataGridView1.Columns(1).ReadOnly = True
                DataGridView1.Columns(2).ReadOnly = False
                DataGridView1.Columns(3).ReadOnly = False
                DataGridView1.Columns(4).ReadOnly = True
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

                ' Only the first i rows hold data. Column 10 holds the percentage text with "%".
                ' Values between -5 and 0 (exclusive) give pale yellow, -5 or below gives pale
                ' red, and 0 or above gives pale green, so "-3.2%" is yellow and "-5%" is red.
                ' Text that CDbl cannot parse, such as N/A, is left uncoloured by the empty catch.
                For row1 As Integer = 0 To i - 1
                    Dim valueString As String = DataGridView1.Rows(row1).Cells(10).Value
                    Try
                        If CDbl(valueString.Replace("%", "")) < 0 And CDbl(valueString.Replace("%", "")) > -5 Then
                            DataGridView1.Rows(row1).DefaultCellStyle.BackColor = Color.FromArgb(255, 255, 225)
                        ElseIf CDbl(valueString.Replace("%", "")) <= -5 Then
                            DataGridView1.Rows(row1).DefaultCellStyle.BackColor = Color.FromArgb(255, 215, 215)
                        ElseIf CDbl(valueString.Replace("%", "")) >= 0 Then

                            DataGridView1.Rows(row1).DefaultCellStyle.BackColor = Color.FromArgb(230, 255, 230)
                        End If
                    Catch ex As Exception
                    End Try
                Next
                ' For column 9, a zero or positive value gives a light blue cell and a negative
                ' one a pale red cell. Unparseable values are skipped.
                For row1 As Integer = 0 To i - 1
                    Dim valueString As String = DataGridView1.Rows(row1).Cells(9).Value
                    Try
                        If CDbl(valueString.Replace("%", "")) >= 0 Then


                            DataGridView1.Rows(row1).Cells(9).Style.BackColor = LightBlue
                        ElseIf CDbl(valueString.Replace("%", "")) < 0 Then
                            DataGridView1.Rows(row1).Cells(9).Style.BackColor = Color.FromArgb(255, 215, 215)

                        End If
                    Catch ex As Exception
                    End Try
                Next

                ' Columns 6 to 8 are cut to six characters, not rounded, so "123.4567" becomes
                ' "123.45". An exception on one cell skips the rest of that row only.
                For row1 As Integer = 0 To i - 1
                    Try
                        If DataGridView1.Rows(row1).Cells(6).Value.ToString.Length > 6 Then
                            DataGridView1.Rows(row1).Cells(6).Value = DataGridView1.Rows(row1).Cells(6).Value.ToString.Substring(0, 6)
                        End If
                        If DataGridView1.Rows(row1).Cells(7).Value.ToString.Length > 6 Then
                            DataGridView1.Rows(row1).Cells(7).Value = DataGridView1.Rows(row1).Cells(7).Value.ToString.Substring(0, 6)
                        End If
                        If DataGridView1.Rows(row1).Cells(8).Value.ToString.Length > 6 Then
                            DataGridView1.Rows(row1).Cells(8).Value = DataGridView1.Rows(row1).Cells(8).Value.ToString.Substring(0, 6)

                        End If
                    Catch ex As Exception
                    End Try
                Next


                ' Timer3 is deliberately left out of this stop list, so it keeps whatever state
                ' the branch above gave it.
                filename = "watchlist.xml"

                Panel13.BringToFront()
                DataGridView1.BringToFront()
                DataGridView1.ClearSelection()
                Timer2.Enabled = False
                Timer4.Enabled = False
                Timer5.Enabled = False


                clearselect()
                tabletop = 1
                charttop = 0
                DataGridView1.Enabled = True
                ToolStripProgressBar2.Value = 100
                ToolStripProgressBar2.Visible = False
                ToolStripStatusLabel2.Text = "Last update " & Now.ToLocalTime

            End If
        Catch ex As Exception

            ' On failure the table view flags are still set, and the progress bar is hidden so it
            ' is not left part-filled.
            Timer3.Enabled = False
            tabletop = 1
            charttop = 0
            ToolStripProgressBar2.Value = 100
            ToolStripProgressBar2.Visible = False
            MsgBox("Unable to connect to the data server. Please try after some time")
        End Try
    End Sub


    ''' <summary>
    ''' This clears the selection in six list boxes and ignores any exception. The function returns
    ''' no value and its callers ignore the result.
    ''' </summary>
    Public Function clearselect()
        Try

            ListBox1.ClearSelected()
            ListBox2.ClearSelected()
            ListBox3.ClearSelected()
            ListBox5.ClearSelected()
            ListBox6.ClearSelected()
            ListBox7.ClearSelected()
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Skipped while BackgroundWorker3 is busy. Any exception is reported with a message.
    ''' </summary>
    Private Sub ToolStripButton32_Click(sender As Object, e As EventArgs) Handles ToolStripButton32.Click
        Try
            WebBrowser1.Stop()
            If BackgroundWorker3.IsBusy <> True Then
                ' These are the mirror image of the table handler's flags: the chart is on top and
                ' the table is not.
                charttop = 1
                tabletop = 0
                selchart = 1
                tabControl(3, 1, 0)
                clearselect()
                filename = "watchlist.xml"
                ' Paging state is reset to the first set, of size setsize, before GetTradeData(0)
                ' loads the chart data.
                nextset = 0
                newset = setsize
                allLines = "false"

                GetTradeData(0)

                ' The chart page is sized with the same 35 and 75 px margins as the table page, so
                ' both views fit the browser alike.
                WebBrowser3.DocumentText = ChartPageBuilder.statuschart(WebBrowser3.Width - 35, WebBrowser3.Height - 75, 0, 0)
                ToolStripStatusLabel2.Text = "Last update " & Now.ToLocalTime
                ' The grid goes behind, and the browser and Panel13 come forward, which is the
                ' reverse of the table handler's ordering.
                DataGridView1.SendToBack()

                WebBrowser3.BringToFront()
                Panel13.BringToFront()

            End If

        Catch ex As Exception
            MsgBox("Unable to load the chart data. Please try after some time")
        End Try
    End Sub
End Class
