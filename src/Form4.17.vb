' Builds and refreshes the watchlist table on Form4, and also handles the chart-interval menu
' choices and export of the grid to Excel. The table handler reads watchlist.xml for each entry in
' watchsymbol and fetches its latest quote through intraday. It then builds Stringvalue6 rows,
' pads the grid with blank rows and colours rows by gain or loss. It records filename and enables
' Timer3, whose tick reruns whichever table handler matches filename, so the table keeps
' refreshing until a failure turns Timer3 off. The chart handlers set timeinterval before asking
' for an intraday or daily chart.
Imports System.Xml
Imports XyChartNET
Partial Public Class Form4
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills DataGridView1 with one row per watched symbol, followed by blank padding rows, and
    ''' shows the table strip. Any exception in the main block falls to the outer Catch, which stops
    ''' the Timer3 refresh and leaves the grid disabled.
    ''' </summary>
    Private Sub TableToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles TableToolStripMenuItem1.Click
        ' Display table 
        Dim nameW, dateW, dollarW As Object
        Dim adddate As Date
        Dim count As Integer = 0
        Dim kSuc As Integer = 0
        ' Holds every row bound to the grid: data rows first, then padding, so rows 0 to count-1
        ' are always the symbol rows.
        Dim item As System.Collections.Generic.List(Of Stringvalue6) = New System.Collections.Generic.List(Of Stringvalue6)
        Try
            ' Other refresh timers are stopped so nothing else redraws during the rebuild; Timer3
            ' is only switched back on after the table has been built.
            news = 0
            Timer1.Enabled = False
            Timer2.Enabled = False
            Timer3.Enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False
            splitTimeroff()
            Dim p1, y, x, h, l, t, p, vTime As Object
            Dim vDate As Date
            Dim ar() As String
            Dim padrows As Object
            ' With an empty watchlist the grid is still filled with blank rows, so the table area
            ' looks full, and the handler returns before any XML is read.
            If watchsymbol.Count = 0 Then
                DataGridView1.BringToFront()
                ToolStripProgressBar2.Value = 0
                ToolStripProgressBar2.Visible = False
                DataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                ' One blank row per 22 pixels of screen height, e.g. a height of 1080 gives
                ' Int(49.09) = 49, and the loop below adds 50 rows.
                Dim maxrow As Object = Int(Screen.PrimaryScreen.Bounds.Height / 22)
                Dim row1 As Integer = 0
                Do While row1 < maxrow + 1
                    item.Add(New Stringvalue6(" ", " ", " ", " ", " ", " ", " ", " ", " ", " ", ""))
                    row1 = row1 + 1
                Loop
                DataGridView1.DataSource = item
                filename = "watchlist.xml"
                DataGridView1.CurrentCell.Selected = False
                tabletop = 1
                showstrip(3)
                clearselect()
                MsgBox("No stocks found in your watchlist")
                DataGridView1.Enabled = True
                Return
            End If
            ' Leaves room for ToolStripProgressBar1 only when it is visible.
            With ToolStripStatusLabel1
                If ToolStripProgressBar1.Visible Then
                    .Width = (Me.ClientRectangle.Width - ToolStripProgressBar1.Width) / 2 + 50
                Else
                    .Width = Me.ClientRectangle.Width / 2 + 150
                End If
            End With
            ToolStripStatusLabel2.Text = ""
            ToolStripProgressBar2.Minimum = 0
            ToolStripProgressBar2.Maximum = 100
            ToolStripProgressBar2.Value = 0
            ToolStripProgressBar2.Visible = True
            ' Progress is reported in coarse steps: 10 here, 50 once past half the symbols, then
            ' 90 and 100.
            ToolStripProgressBar2.Value = 10
            Dim sr As Integer = 0
            _xmlDocument.Load("watchlist.xml")
            ' Only elements named database(numbase) are searched for the symbol.
            Dim nodelist As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
            For Each item2 As Object In watchsymbol
                For Each node As XmlNode In nodelist
                    ' Every node is checked, so if a symbol appears twice, the values from the
                    ' last matching node are kept.
                    If Equals(item2, node("symbol").InnerText) Then
                        nameW = node("name").InnerText
                        dateW = node("date").InnerText
                        ar = node("date").InnerText.Split("/"c)
                        Try
                            ' The stored date is read as month/day/year and rebuilt as
                            ' year-month-day, e.g. "M/D/YYYY" becomes "YYYY-M-D".
                            adddate = CDate(ar(2) & "-" & ar(0) & "-" & ar(1))
                        Catch ex As Exception
                            ' A date that cannot be parsed counts as added today, so the day count
                            ' below starts at 1.
                            adddate = CDate(CStr(Date.Today.Year) & "-" & CStr(Date.Today.Month) & "-" & CStr(Date.Today.Day))
                        End Try
                        dollarW = node("price").InnerText
                    End If
                Next
                ' When realdir is set and the symbol can be opened there, data comes from realdir
                ' through getdata. Otherwise it comes from eoddir through getEOD. The directory is
                ' closed before either call.
                If realdir <> "" Then
                    _metaLib.OpenDirectory(realdir, IO.FileAccess.ReadWrite)
                    If Not _metaLib.OpenSecuritySymbol(item2) Then
                        _metaLib.CloseDirectory()
                        kSuc = intraday.getEOD(item2, eoddir)
                    Else
                        _metaLib.CloseDirectory()
                        kSuc = intraday.getdata(item2, realdir)
                    End If

                Else
                    kSuc = intraday.getEOD(item2, eoddir)
                End If
                ' Only a result of 200 is treated as success; any other value falls back to the
                ' values stored in the XML.
                If (kSuc = 200) Then
                    vDate = CDate(intraday.lastdate())
                    vTime = intraday.lasttime()
                    ' Days held, counting both ends: the last trade on the day after the add date
                    ' gives 2, and the same day gives 1.
                    y = vDate.ToOADate - adddate.ToOADate + 1
                    ' Joins the last date and time into one string before converting it to a Date.
                    t = CDate(vDate & vTime).ToUniversalTime.ToLocalTime
                    p = intraday.lasttrade()
                    h = intraday.high()
                    l = intraday.low()
                    x = Math.Round(intraday.dayschange(), 2)
                    ' Percent change since the symbol was added, e.g. added at 50 with last trade
                    ' 55 gives 10, shown as "10%".
                    p1 = Math.Round((((p - dollarW) / dollarW) * 100), 2)
                Else
                    ' Without fresh data the row shows the added date and price with zero changes,
                    ' so the colouring below treats it as a gain.
                    t = dateW
                    y = "1"
                    p = dollarW
                    h = "0.0"
                    l = "0.0"
                    x = "0.0"
                    p1 = "0.0"
                End If
                count = count + 1
                item.Add(New Stringvalue6(item2, nameW, dateW, dollarW, y, t, p, h, l, x, p1 & "%"))
                If count > watchsymbol.Count / 2 Then
                    ToolStripProgressBar2.Value = 50
                End If
            Next
            ToolStripProgressBar2.Value = 90
            DataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            ' Pads the rest of the screen with blank rows, e.g. height 1080 and 10 symbols gives
            ' Int(860/22) = 39 and 40 added rows. A list taller than the screen gets 16.
            If count * 22 <= Screen.PrimaryScreen.Bounds.Height Then
                padrows = Int((Screen.PrimaryScreen.Bounds.Height - (count * 22)) / 22)
            Else
                padrows = 15
            End If
            Dim row2 As Integer = 0
            Do While row2 < padrows + 1
                item.Add(New Stringvalue6(" ", " ", " ", " ", " ", " ", " ", " ", " ", " ", ""))
                row2 = row2 + 1
            Loop
            DataGridView1.DataSource = item
            DataGridView1.CurrentCell.Selected = False
            DataGridView1.BringToFront()
            ' Only columns 2 and 3 stay editable.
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

            ' Colours each data row by its percent column: pale yellow below zero, pale green
            ' otherwise. Padding rows are outside this range, and text that cannot be compared is
            ' skipped by the empty Catch.
            For row1 As Integer = 0 To count - 1
                Dim str As String
                str = DataGridView1.Rows(row1).Cells(10).Value
                Try
                    If (str.Replace("%", "")) < 0 Then
                        DataGridView1.Rows(row1).DefaultCellStyle.BackColor = System.Drawing.Color.FromArgb(255, 255, 225)
                    ElseIf (str.Replace("%", "")) >= 0 Then
                        DataGridView1.Rows(row1).DefaultCellStyle.BackColor = System.Drawing.Color.FromArgb(230, 255, 230)
                    End If
                Catch ex As Exception

                End Try
            Next
            ' Colours only the day's-change cell: light blue for zero or more, pink below zero.
            For row1 As Integer = 0 To count - 1
                Dim str1 As String
                str1 = DataGridView1.Rows(row1).Cells(9).Value
                Try
                    If (str1) >= 0 Then
                        DataGridView1.Rows(row1).Cells(9).Style.BackColor = System.Drawing.Color.LightBlue
                    ElseIf (str1) < 0 Then
                        DataGridView1.Rows(row1).Cells(9).Style.BackColor = System.Drawing.Color.FromArgb(255, 215, 215)
                    End If
                Catch ex As Exception

                End Try
            Next

            ' filename tells Timer3_Tick which table to rebuild on the next tick.
            filename = "watchlist.xml"
            ContextMenuStrip2.Items(6).Enabled = True
            Timer3.Enabled = True
            XyChartNETCtl.Enabled = True
            Timer1.Enabled = False
            Timer2.Enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False
            clearselect()
            tabletop = 1
            showstrip(3)
            Label1.Visible = False
            Label2.Visible = False
            DataGridView1.Enabled = True
            ToolStripProgressBar2.Value = 100
            ToolStripProgressBar2.Visible = False
            ToolStripStatusLabel2.Text = "Last update " & Now.ToLocalTime
        Catch ex As Exception
            Timer3.Enabled = False
            tabletop = 1
            showstrip(3)
            MsgBox("Unable to connect to the data server. Please try after some time")
            ToolStripProgressBar2.Value = 100
            ToolStripProgressBar2.Visible = False
            DataGridView1.Enabled = False
        End Try
    End Sub

    ''' <summary>
    ''' Disables the grid first; the table handler enables it again on success or on an empty
    ''' watchlist.
    ''' </summary>
    Private Sub ViewWatchlistToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ViewWatchlistToolStripMenuItem.Click
        Try
            DataGridView1.Enabled = False
            TableToolStripMenuItem1_Click(Me, e)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reruns the handler for the table named by filename, but only while the local hour is below
    ''' 21; later ticks do nothing.
    ''' </summary>
    Private Sub Timer3_Tick(sender As Object, e As EventArgs) Handles Timer3.Tick
        ' To refresh data
        Try
            Timer1.Enabled = False
            Timer2.Enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False
            splitTimeroff()
            If filename = "portfolio.xml" And Now.Hour < 21 Then
                TableToolStripMenuItem_Click(Me, e)
            ElseIf filename = "watchlist.xml" And Now.Hour < 21 Then
                TableToolStripMenuItem1_Click(Me, e)
            ElseIf filename = "buylist.xml" And Now.Hour < 21 Then
                TableToolStripMenuItem3_Click(Me, e)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same action as ToolStripMenuItem2.
    ''' </summary>
    Private Sub ToolStripMenuItem3_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem3.Click
        ToolStripMenuItem2_Click(Me, e)
    End Sub

    ''' <summary>
    ''' Sets timeinterval to 1 and plots intraday data only when createintradaycharts returns 1; it
    ''' alone passes nodintra rather than 0 to plotintraday.
    ''' </summary>
    Private Sub ToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem2.Click
        Try
            If intra > 0 Then
                timeinterval = 1
                If createintradaycharts() = 1 Then plotintraday(nplot, nodintra, 0)
            Else
                timeinterval = 1
                createcharts(currentsymbol, currentname)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub MonthToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MonthToolStripMenuItem.Click
        Try
            If intra > 0 Then
                timeinterval = 2
                If createintradaycharts() = 1 Then plotintraday(nplot, 0, 0)
            Else
                timeinterval = 2
                createcharts(currentsymbol, currentname)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub MonthsToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles MonthsToolStripMenuItem1.Click
        Try
            If intra > 0 Then
                timeinterval = 5
                If createintradaycharts() = 1 Then plotintraday(nplot, 0, 0)
            Else
                timeinterval = 5
                createcharts(currentsymbol, currentname)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub MonthsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MonthsToolStripMenuItem.Click
        Try
            If intra > 0 Then
                timeinterval = 10
                If createintradaycharts() = 1 Then plotintraday(nplot, 0, 0)
            Else
                timeinterval = 10
                createcharts(currentsymbol, currentname)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Uses timeinterval 15 for intraday and 20 for daily charts; the other interval handlers use
    ''' one value for both.
    ''' </summary>
    Private Sub YearToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles YearToolStripMenuItem.Click
        Try
            If intra > 0 Then
                timeinterval = 15
                If createintradaycharts() = 1 Then plotintraday(nplot, 0, 0)
            Else
                timeinterval = 20
                createcharts(currentsymbol, currentname)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The branches are the reverse of the other handlers: with intra above zero it draws daily
    ''' charts and calls plotquick, otherwise it draws intraday charts.
    ''' </summary>
    Private Sub YearsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles YearsToolStripMenuItem.Click
        Try
            If intra > 0 Then
                timeinterval = 1
                createcharts(currentsymbol, currentname)
                plotquick(nplot, 125, 0)
            Else
                timeinterval = 1
                If createintradaycharts() = 1 Then plotintraday(nplot, nodintra, 0)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Clears the selection in six list boxes and swallows any error. It has no return value, so
    ''' callers get Nothing.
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

    Private Sub OpenInExcelToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpenInExcelToolStripMenuItem.Click
        ' Opens excel
        Try
            ' Row 1 gets the bold column headers and grid row y goes to sheet row y+2, so padding
            ' rows are exported as well.
            If DataGridView1.Rows.Count > 0 Then
                DataGridView1.Enabled = False
                Dim excel As Object = CreateObject("Excel.Application")
                excel.Visible = True
                Dim wb As Object = excel.Workbooks.Add()
                Dim xs As Object = wb.ActiveSheet
                For x As Integer = 0 To DataGridView1.Columns.Count - 1
                    xs.Cells(1, x + 1).Value = DataGridView1.Columns(x).HeaderText
                    xs.Cells(1, x + 1).font.bold = True
                Next
                For y As Integer = 0 To DataGridView1.Rows.Count - 1
                    For x As Integer = 0 To DataGridView1.Columns.Count - 1
                        Try
                            ' A cell whose value is Nothing throws on ToString and is written as
                            ' an empty string.
                            xs.Cells(y + 2, x + 1).value = DataGridView1.Item(x, y).Value.ToString
                        Catch ex As Exception
                            xs.Cells(y + 2, x + 1).value = ""
                        End Try
                    Next
                Next
                DataGridView1.Enabled = True
                xs.Columns.AutoFit()
                ' Only the local references are dropped; the workbook stays open and visible for
                ' the user.
                xs = Nothing
                wb = Nothing
                excel = Nothing
            Else
                MsgBox("No records to export")
            End If
        Catch ex As Exception
            MsgBox("Unable to open Microsoft Excel. Please check if it is installed and configured correctly." & vbCrLf & "You could open this file as a txt file by visiting the installation folder of LorveRio. Usually it will be at C:/LorveRio.")
            ' After a failure the grid stays disabled, and context menu item 0 is disabled too.
            DataGridView1.Enabled = False
            ContextMenuStrip1.Items(0).Enabled = False
        End Try
    End Sub


End Class
