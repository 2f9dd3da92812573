' Builds the buy-list table: it reads symbol, name, buy date and buy price from buylist.xml, looks
' up the latest prices for each symbol, and fills DataGridView1 with days held, current price,
' high, low, day's change and percent performance. For each symbol it first tries intraday data in
' realdir through _metaLib and intraday. It falls back to the last end-of-day record in eoddir
' through a fresh MetaLib when the symbol has no intraday data or its buy date is after the last
' intraday date. All five timers are stopped while the table is built, and on success only Timer3
' is turned back on. Rows are padded with blank entries to fill the screen and colored by the sign
' of performance and day's change. Any exception falls to one message box.
Imports System.Xml
Imports System.IO
Imports TradingTools
Imports XYChartNet


Partial Public Class Form4
    Inherits System.Windows.Forms.Form

    Private Sub TableToolStripMenuItem3_Click(sender As Object, e As EventArgs) Handles TableToolStripMenuItem3.Click
        ' index counts processed symbols and is also the position into the four parallel lists
        ' below; h walks only the filled rows when they are colored.
        Dim index = 0, h = 0
        Dim temparray As New List(Of Stringvalue6)
        ' These four ArrayLists are parallel, since entry i of each comes from the same XML node.
        ' A node lacking any of the four child elements makes Item return Nothing, and the
        ' InnerText call then throws into the Catch.
        Dim buysymbols As New ArrayList
        Dim buynames As New ArrayList
        Dim stockbuydate As New ArrayList
        Dim stockbuyprice As New ArrayList
        Try
            ' Timers stay off while the grid is rebuilt; only Timer3 is re-enabled near the end of
            ' the success path.
            Timer1.Enabled = False
            Timer2.Enabled = False
            Timer3.Enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False
            splitTimeroff()
            _xmlDocument.Load("buylist.xml")
            ' The tag name comes from database(numbase), so only entries for the currently
            ' selected database are read.
            Dim strBase As Xml.XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
            For Each n1 As XmlNode In strBase
                buysymbols.Add(n1.Item("symbol").InnerText)
                buynames.Add(n1.Item("name").InnerText)
                stockbuydate.Add(n1.Item("date").InnerText)
                stockbuyprice.Add(n1.Item("price").InnerText)
            Next
            news = 0
            'If No records save , Refresh the datagrid to nothing and set the list to the original
            If (buysymbols.Count = 0) Then
                XyChartNETCtl.BringToFront()
                DataGridView1.BringToFront()
                ToolStripProgressBar2.Value = 0
                ToolStripProgressBar2.Visible = False
                DataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                For i As Integer = 0 To Int(Screen.PrimaryScreen.Bounds.Height / 22)
                    temparray.Add(New Stringvalue6(" ", " ", " ", " ", " ", " ", " ", " ", " ", " ", ""))
                Next i

                DataGridView1.DataSource = temparray
                filename = "buylist.xml"
                DataGridView1.CurrentCell.Selected = False
                DataGridView1.Enabled = True
                showstrip(3)
                tabletop = 1
                clearselect()
                MsgBox("Buylist is empty. Please run the stock filter to create a new buy list.", MsgBoxStyle.Information)
                Exit Sub
            End If
            ' With a window width of 1000 and a visible progress bar of 100, the label gets (1000
            ' - 100) / 2 + 50 = 500. Without the bar it gets 1000 / 2 + 150 = 650.
            If ToolStripProgressBar1.Visible Then
                ToolStripStatusLabel1.Width = (ClientRectangle.Width - ToolStripProgressBar1.Width) / 2 + 50
            Else
                ToolStripStatusLabel1.Width = ClientRectangle.Width / 2 + 150
            End If
            XyChartNETCtl.Enabled = False
            XyChartNETCtl.BringToFront()
            DataGridView1.BringToFront()

            ToolStripStatusLabel2.Text = ""
            ToolStripProgressBar2.Minimum = 0
            ToolStripProgressBar2.Maximum = 100
            ToolStripProgressBar2.Value = 0

            ToolStripProgressBar2.Visible = True
            ToolStripProgressBar2.Value = 10


            For Each buysymbol As Object In buysymbols
                Dim diffdate, currentprice, curdate, hightoday, lowtoday,
                    dayschange, buyperformance, buyprice As Object
                Dim olddate As Date
                ' An empty realdir skips intraday data entirely and uses only end-of-day records.
                If realdir <> "" Then
                    _metaLib.OpenDirectory(realdir, FileAccess.ReadWrite)
                    Dim ans As Boolean = _metaLib.OpenSecuritySymbol(buysymbol)
                    If ans = True Then
                        intraday.getdata(buysymbol, realdir)

                        Dim lastdate As Date = intraday.lastdate()
                        Dim currenttime As Object = intraday.lasttime()
                        ' The stored buy date is split on "/" as month/day/year and rejoined as
                        ' year-month-day before the implicit conversion to Date.
                        Dim buydateparts() As String = stockbuydate(index).Split("/")
                        olddate = buydateparts(2) & "-" & buydateparts(0) & "-" & buydateparts(1)
                        ' The day count is inclusive: buying on the last data date gives 1, and
                        ' buying the day before gives 2. A result below 1 means the buy date is
                        ' newer than the intraday data, so the Else branch uses end-of-day
                        ' records.
                        diffdate = lastdate.ToOADate() - olddate.ToOADate() + 1

                        If diffdate >= 1 Then
                            ' The date and the time value are concatenated into one string and
                            ' converted with CDate, so the time must parse when appended directly
                            ' to the date text.
                            curdate = CDate(lastdate & currenttime).ToUniversalTime().ToLocalTime()
                            currentprice = intraday.lasttrade()
                            hightoday = intraday.high()
                            lowtoday = intraday.low()
                            dayschange = Math.Round(intraday.dayschange(), 2)
                            buyprice = stockbuyprice(index)
                            ' Performance is the percent gain over the buy price, rounded to 2
                            ' places. For example, buy 20 and current 21 gives (1 / 20) * 100 = 5.
                            ' The buy price is the XML string and is converted by late binding.
                            buyperformance = Math.Round(((currentprice - buyprice) / buyprice) * 100, 2)
                            ' The shared _metaLib is closed in every branch before the next symbol
                            ' reopens the directory.
                            _metaLib.CloseDirectory()
                        Else
                            _metaLib.CloseDirectory()
                            Dim eodlib As New MetaLib
                            eodlib.OpenDirectory(eoddir, FileAccess.ReadWrite)
                            Dim ans1 As Boolean = eodlib.OpenSecuritySymbol(buysymbol)
                            If ans1 = True Then
                                eodlib.SeekForLastRecord()
                                Dim record As PriceRecord = eodlib.ReadPriceRecord()
                                ' MLDate is read as an eight-character yyyymmdd string and cut
                                ' into year, month and day, which are joined with "-" and
                                ' converted to a Date.
                                Dim tempdate As String = record.Date.MLDate
                                Dim strArray() = {tempdate.Substring(0, 4), tempdate.Substring(4, 2), tempdate.Substring(6, 2)}
                                Dim eoddate As Date = Join(strArray, "-")
                                Dim dateparts() As String = stockbuydate(index).Split("/")
                                olddate = dateparts(2) & "-" & dateparts(0) & "-" & dateparts(1)
                                diffdate = eoddate.ToOADate() - olddate.ToOADate() + 1
                                curdate = eoddate
                                currentprice = record.Close
                                hightoday = record.High
                                lowtoday = record.Low
                                buyprice = stockbuyprice(index)
                                buyperformance = Math.Round(((currentprice - buyprice) / buyprice) * 100, 2)
                                ' Day's change is the last close minus the close read after
                                ' Seek(-2). It is rounded to 1 decimal here, while the intraday
                                ' path rounds to 2.
                                eodlib.Seek(-2)
                                Dim prevrecord As PriceRecord = eodlib.ReadPriceRecord()
                                dayschange = Math.Round(currentprice - prevrecord.Close, 1)
                                eodlib.CloseDirectory()
                            Else
                                eodlib.CloseDirectory()
                                curdate = stockbuydate(index)
                                diffdate = "1"
                                currentprice = stockbuyprice(index)
                                hightoday = "0.0"
                                lowtoday = "0.0"
                                dayschange = "0.0"
                                buyperformance = "0.0"
                            End If
                        End If
                    Else
                        ' The symbol has no intraday data, so the same end-of-day lookup is used.
                        _metaLib.CloseDirectory()
                        Dim eodlib As New MetaLib
                        eodlib.OpenDirectory(eoddir, FileAccess.ReadWrite)
                        Dim ans1 As Boolean = eodlib.OpenSecuritySymbol(buysymbol)
                        If ans1 = True Then
                            eodlib.SeekForLastRecord()
                            Dim record As PriceRecord = eodlib.ReadPriceRecord()
                            Dim tempdate As String = record.Date.MLDate
                            Dim strArray() = {tempdate.Substring(0, 4), tempdate.Substring(4, 2), tempdate.Substring(6, 2)}
                            Dim eoddate As Date = Join(strArray, "-")
                            Dim dateparts() As String = stockbuydate(index).Split("/")
                            olddate = dateparts(2) & "-" & dateparts(0) & "-" & dateparts(1)
                            diffdate = eoddate.ToOADate() - olddate.ToOADate() + 1
                            curdate = eoddate
                            currentprice = record.Close
                            hightoday = record.High
                            lowtoday = record.Low
                            buyprice = stockbuyprice(index)
                            buyperformance = Math.Round(((currentprice - buyprice) / buyprice) * 100, 2)
                            eodlib.Seek(-2)
                            Dim prevrecord As PriceRecord = eodlib.ReadPriceRecord()
                            dayschange = Math.Round(currentprice - prevrecord.Close, 1)
                            eodlib.CloseDirectory()
                        Else
                            eodlib.CloseDirectory()
                            curdate = stockbuydate(index)
                            diffdate = "1"
                            currentprice = stockbuyprice(index)
                            hightoday = "0.0"
                            lowtoday = "0.0"
                            dayschange = "0.0"
                            buyperformance = "0.0"
                        End If
                    End If

                Else
                    ' This path never touches _metaLib. The new MetaLib is closed after the If,
                    ' whichever way it went.
                    Dim eodlib As New MetaLib
                    eodlib.OpenDirectory(eoddir, FileAccess.ReadWrite)
                    Dim ans1 As Boolean = eodlib.OpenSecuritySymbol(buysymbol)
                    If ans1 = True Then
                        eodlib.SeekForLastRecord()
                        Dim record As PriceRecord = eodlib.ReadPriceRecord()
                        Dim tempdate As String = record.Date.MLDate
                        Dim strArray() = {tempdate.Substring(0, 4), tempdate.Substring(4, 2), tempdate.Substring(6, 2)}
                        Dim eoddate As Date = Join(strArray, "-")
                        Dim dateparts() As String = stockbuydate(index).Split("/")
                        olddate = dateparts(2) & "-" & dateparts(0) & "-" & dateparts(1)
                        diffdate = eoddate.ToOADate() - olddate.ToOADate() + 1
                        curdate = eoddate
                        currentprice = record.Close
                        hightoday = record.High
                        lowtoday = record.Low
                        buyprice = stockbuyprice(index)
                        buyperformance = Math.Round(((currentprice - buyprice) / buyprice) * 100, 2)
                        eodlib.Seek(-2)
                        Dim prevrecord As PriceRecord = eodlib.ReadPriceRecord()
                        dayschange = Math.Round(currentprice - prevrecord.Close, 1)
                    Else
                        curdate = stockbuydate(index)
                        diffdate = "1"
                        currentprice = stockbuyprice(index)
                        hightoday = "0.0"
                        lowtoday = "0.0"
                        dayschange = "0.0"
                        buyperformance = "0.0"
                    End If
                    eodlib.CloseDirectory()
                End If
                ' Each row carries 11 columns. "%" is appended to performance here and stripped
                ' again when rows are colored.
                temparray.Add(New Stringvalue6(buysymbol, buynames(index), stockbuydate(index), stockbuyprice(index), diffdate, curdate, currentprice, hightoday, lowtoday, dayschange, buyperformance & "%"))
                index = index + 1
                ' The bar jumps to 50 once more than half the symbols are done. With 5 symbols,
                ' that happens when index reaches 3, since 3 > 2.5.
                If index > buysymbols.Count / 2 Then
                    ToolStripProgressBar2.Value = 50
                End If
            Next buysymbol

            ToolStripProgressBar2.Value = 90

            DataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill

            Dim temp_index
            ' Each row is treated as 22 pixels tall. With 10 symbols on a 1080-pixel screen,
            ' Int((1080 - 220) / 22) = 39 and the inclusive loop adds 40 blank rows. If the data
            ' rows alone exceed the screen, 16 blank rows are added.
            If index * 22 <= Screen.PrimaryScreen.Bounds.Height Then
                temp_index = Int((Screen.PrimaryScreen.Bounds.Height - index * 22) / 22)
            Else
                temp_index = 15
            End If

            For i As Integer = 0 To temp_index
                temparray.Add(New Stringvalue6(" ", " ", " ", " ", " ", " ", " ", " ", " ", " ", ""))
            Next i

            DataGridView1.DataSource = temparray

            ' All 11 bound columns are made read-only so the table cannot be edited.
            DataGridView1.Columns.Item(0).ReadOnly = True
            DataGridView1.Columns.Item(1).ReadOnly = True
            DataGridView1.Columns.Item(2).ReadOnly = True
            DataGridView1.Columns.Item(3).ReadOnly = True
            DataGridView1.Columns.Item(4).ReadOnly = True
            DataGridView1.Columns.Item(5).ReadOnly = True
            DataGridView1.Columns.Item(6).ReadOnly = True
            DataGridView1.Columns.Item(7).ReadOnly = True
            DataGridView1.Columns.Item(8).ReadOnly = True
            DataGridView1.Columns.Item(9).ReadOnly = True
            DataGridView1.Columns.Item(10).ReadOnly = True

            ' Columns 7 to 10 are pinned to display positions equal to their indexes.
            DataGridView1.Columns.Item(7).DisplayIndex = 7
            DataGridView1.Columns.Item(8).DisplayIndex = 8
            DataGridView1.Columns.Item(9).DisplayIndex = 9
            DataGridView1.Columns.Item(10).DisplayIndex = 10

            ' Only the first index rows hold data, so blank padding stays uncolored. Negative
            ' performance turns the row pale yellow, and zero or positive turns it pale green,
            ' including "0.0%". Text that cannot convert to a number throws and the row is left as
            ' is.
            For h = 0 To index - 1
                Dim chk As String
                chk = DataGridView1.Rows(h).Cells(10).Value
                Try
                    If chk.Replace("%", "") < 0 Then
                        DataGridView1.Rows(h).DefaultCellStyle.BackColor = Color.FromArgb(255, 255, 225)
                    ElseIf chk.Replace("%", "") >= 0 Then
                        DataGridView1.Rows(h).DefaultCellStyle.BackColor = Color.FromArgb(230, 255, 230)
                    End If
                Catch ex As Exception

                End Try
            Next
            ' The day's change cell is compared to 0 by implicit conversion. Zero or above is
            ' light blue and negative is pink, and a value that fails to convert is skipped.
            For h = 0 To index - 1
                Dim chk As String
                chk = DataGridView1.Rows(h).Cells(9).Value
                Try
                    If chk >= 0 Then
                        DataGridView1.Rows(h).Cells(9).Style.BackColor = Color.LightBlue
                    ElseIf chk < 0 Then
                        DataGridView1.Rows(h).Cells(9).Style.BackColor = Color.FromArgb(255, 215, 215)
                    End If
                Catch ex As Exception

                End Try
            Next

            'Updating the ListBox2
            If buylist.Count = 0 And autoscan = False Then
                buylist.AddRange(buysymbols)
                buyname.AddRange(buynames)
                ListBox2.Items.Clear()
                For Each buyitem In buyname
                    ListBox2.Items.Add(buyitem)
                Next
            End If
            filename = "buylist.xml"
            ' Timer3 is the only timer re-enabled; the following lines keep the others off.
            Timer3.Enabled = True
            ContextMenuStrip2.Items.Item(6).Enabled = True
            DataGridView1.CurrentCell.Selected = False
            XyChartNETCtl.Enabled = True
            Timer1.Enabled = False
            Timer2.Enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False
            clearselect()
            showstrip(3)
            tabletop = 1
            Label1.Visible = False
            Label2.Visible = False
            DataGridView1.Enabled = True

            ToolStripProgressBar2.Value = 100
            ToolStripProgressBar2.Visible = False

            ' The status bar shows when the table was last rebuilt.
            ToolStripStatusLabel2.Text = "Last update " & Now.ToLocalTime

        Catch ex As Exception
            ' Any failure ends here, including a missing file, a malformed node or a date that
            ' will not convert. Timers stay off, and XyChartNETCtl stays disabled if the failure
            ' came after it was disabled.
            showstrip(3)
            tabletop = 1
            MsgBox("The buylist file could be empty or has some error. If this error persists, you can recreate the buylist.", vbExclamation)
            ToolStripProgressBar2.Value = 100
            ToolStripProgressBar2.Visible = False

            ToolStripStatusLabel2.Text = "Last update " & Now.ToLocalTime
        End Try

    End Sub

End Class
