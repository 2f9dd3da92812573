' Builds the watchlist grid by reading each saved entry from watchlist.xml, fetching recent quote
' data for its symbol through ichart, and binding one Stringvalue6 row per entry, plus blank
' padding rows, to DataGridView1. The shared filename field records which list is shown, and
' Timer3 uses it to re-run the matching loader while the local hour is before 17. The chart-range
' menu handlers set the shared timeinterval and redraw through plotintraday when intra is
' positive, or through createcharts otherwise. A separate handler copies the grid's headers and
' cells into a new Excel workbook through late-bound COM calls.
Imports System.Xml

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'Form elements

#Region "Table loading"

    ''' <summary>
    ''' Loads and styles the watchlist grid. Every timer is stopped first, and Timer3 is turned on
    ''' again only after a successful load. Any exception that reaches the outer Catch, such as a
    ''' missing XML child element or a failed fetch call, leaves the grid disabled with auto-refresh
    ''' off.
    ''' </summary>
    Private Sub TableToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TableToolStripMenuItem1.Click

        Dim c As Integer = 0


        ' Holds every row for the grid: first the data rows, then blank rows that pad the grid to
        ' screen height.
        Dim list As New List(Of Stringvalue6)

        Try
            news = 0
            Timer1.Enabled = False
            Timer2.Enabled = False
            Timer3.Enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False
            splitTimeroff()

            ' With an empty watchlist the grid is filled with blanks only, and the method returns
            ' before the progress calculation, which divides by watchsymbol.Count.
            If watchsymbol.Count = 0 Then
                XyChartNETCtl.BringToFront()
                DataGridView1.BringToFront()
                ToolStripProgressBar2.Value = 0
                ToolStripProgressBar2.Visible = False
                DataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                ' One blank row per 22 pixels of screen height, inclusive of both ends: a
                ' 1080-pixel screen gives Int(49.09) = 49, so 50 rows.
                For y = 0 To Int(Screen.PrimaryScreen.Bounds.Height / 22)
                    list.Add(New Stringvalue6(" ", " ", " ", " ", " ", " ", " ", " ", " ", " ", ""))
                Next

                DataGridView1.DataSource = list
                filename = "watchlist.xml"
                DataGridView1.CurrentCell.Selected = False
                tabletop = 1
                showstrip(3)
                MsgBox("No stocks found in your watchlist")
                DataGridView1.Enabled = True

                Exit Sub
            End If

            If ToolStripProgressBar1.Visible = True Then
                ' The label width takes half the width left beside the progress bar, plus 50. For
                ' example, a client width of 1000 and a bar of 200 give 50 + 400 = 450.
                ToolStripStatusLabel1.Width = 50 + (Me.ClientRectangle.Width - ToolStripProgressBar1.Width) / 2
            Else
                ToolStripStatusLabel1.Width = 150 + (Me.ClientRectangle.Width) / 2
            End If

            XyChartNETCtl.Enabled = False
            XyChartNETCtl.BringToFront()
            DataGridView1.BringToFront()
            ToolStripStatusLabel2.Text = ""
            ToolStripProgressBar2.Minimum = 0
            ToolStripProgressBar2.Maximum = 100
            ToolStripProgressBar2.Value = 0
            ToolStripProgressBar2.Visible = True
            Dim rowcount As Integer = 0
            _xmlDocument.Load("watchlist.xml")  'open watchlist file to read the name, symbol and price entered earlier by user
            ' The tag name comes from database(numbase). Each matching element must have symbol,
            ' name, date and price children, or InnerText fails on Nothing and the outer Catch
            ' runs.
            Dim details As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))

            For Each element As XmlNode In details
                ' Progress is taken before rowcount is incremented, so the second of four entries
                ' shows 25 and the bar reaches 100 only at the end.
                ToolStripProgressBar2.Value = rowcount / watchsymbol.Count * 100
                Dim symbolst As Object = element.Item("symbol").InnerText
                Dim name As Object = element.Item("name").InnerText
                Dim addedondst = element.Item("date").InnerText
                ' The stored date is split as month/day/year and rebuilt as year-month-day for
                ' CDate. If there are fewer than three parts, or the conversion fails, today's
                ' date is used.
                Dim addedonarr = addedondst.Split("/")
                Dim addedon As Date
                Try
                    addedon = CDate(addedonarr(2) & "-" & addedonarr(0) & "-" & addedonarr(1))
                Catch ex As Exception
                    addedon = CDate(Date.Today.Year & "-" & Date.Today.Month & "-" & Date.Today.Day)
                End Try
                Dim price As Object = element.Item("price").InnerText
                Dim respcode As Object
                ' The one-month request is used only when ichart.yahooresponse is True and there
                ' are fewer than 6 symbols. Otherwise a 5-day range at 1-day steps is requested.
                If ichart.yahooresponse = True And watchsymbol.Count < 6 Then
                    respcode = ichart.Onemonth(symbolst)
                Else
                    respcode = ichart.YahooPartner(symbolst, "5d", "1d")
                End If
                ' Only a response code of 200 fills the quote columns. Any other code adds the
                ' entry with "N/A" quote cells and "0%" in both change columns.
                If respcode = 200 Then
                    ' The last index of the parallel lists is countlist(0) - 1, and datelst,
                    ' timelst, closelst, highlst and lowlst are all read at that index.
                    Dim mostrecent As Integer = ichart.countlist(0) - 1 'latest date available on yahoo
                    Dim quotedate As Date = CDate(ichart.datelst(mostrecent))
                    Dim quotetime As Date
                    Try
                        quotetime = CDate(ichart.timelst(mostrecent))
                    Catch ex As Exception
                        quotetime = quotedate
                    End Try
                    Dim noofdays As Object
                    Try
                        ' The day count is inclusive: an entry added on the quote date gives 1,
                        ' and one added ten days earlier gives 11.
                        noofdays = quotedate.ToOADate() - addedon.ToOADate() + 1
                    Catch ex As Exception
                        noofdays = 1
                    End Try
                    Dim recentclose = ichart.closelst(mostrecent)
                    Dim previousopen As Object = ichart.previousopen()
                    Dim highprice As Object = ichart.highlst(mostrecent)
                    Dim lowprice As Object = ichart.lowlst(mostrecent)
                    Dim pchan As Object = ichart.percentchange
                    ' When ichart.previousopen returns Nothing, both the previous-open value and
                    ' the percent change show "N/A".
                    If previousopen Is Nothing Then
                        previousopen = "N/A"
                        pchan = "N/A"
                    End If
                    Dim percentageChange As Object
                    Try
                        ' This is the change from the saved price to the latest close. A price of
                        ' 50 and a close of 55 give Round(0.1, 3) * 100 = 10, shown as "10%". Text
                        ' that cannot be converted gives "0".
                        percentageChange = Math.Round((recentclose - price) / price, 3) * 100
                    Catch ex As Exception
                        percentageChange = "0"
                    End Try

                    list.Add(New Stringvalue6(symbolst, name, addedon, price, noofdays, quotetime, recentclose, highprice, lowprice, pchan, percentageChange & "%"))
                Else
                    list.Add(New Stringvalue6(symbolst, name, addedon, price, "N/A", "N/A", "N/A", "N/A", "N/A", "0%", "0%"))
                End If
                rowcount = rowcount + 1
            Next
            DataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill

            Dim fillercount As Object

            ' Padding again assumes 22-pixel rows. With 10 data rows on a 1080-pixel screen,
            ' Int(860 / 22) = 39, and the loop from 0 adds 40 blanks. If the data rows already
            ' exceed the screen height, 16 blanks are added.
            If rowcount * 22 <= Screen.PrimaryScreen.Bounds.Height Then
                fillercount = Int((Screen.PrimaryScreen.Bounds.Height - rowcount * 22) / 22)
            Else
                fillercount = 15
            End If

            For y = 0 To fillercount
                list.Add(New Stringvalue6(" ", " ", " ", " ", " ", " ", " ", " ", " ", " ", ""))
            Next

            ' Columns come from the bound list. Only columns 2 and 3 are left editable, and every
            ' other column is locked.
            DataGridView1.DataSource = list
            DataGridView1.CurrentCell.Selected = False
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

            ' Row colour comes from column 10, read as a number once "%" is removed: from -5 up to
            ' 0 (both exclusive) is pale yellow, -5 or lower is pale red, 0 or more is pale green.
            ' "N/A" or other text fails the conversion, and the row keeps the default colour. Only
            ' the first rowcount rows are coloured, so padding rows are skipped.
            For y = 0 To rowcount - 1
                Dim pchval As String = DataGridView1.Rows(y).Cells(10).Value
                Try
                    If pchval.Replace("%", "") < 0 And pchval.Replace("%", "") > -5 Then
                        DataGridView1.Rows(y).DefaultCellStyle.BackColor = Color.FromArgb(255, 255, 225)
                    ElseIf pchval.Replace("%", "") <= -5 Then
                        DataGridView1.Rows(y).DefaultCellStyle.BackColor = Color.FromArgb(255, 215, 215)
                    ElseIf pchval.Replace("%", "") >= 0 Then
                        DataGridView1.Rows(y).DefaultCellStyle.BackColor = Color.FromArgb(230, 255, 230)
                    End If
                Catch ex As Exception

                End Try
            Next

            For y = 0 To rowcount - 1
                ' Column 9 holds the percent change from ichart. Values of zero or more get light
                ' blue and negative values pale red, while "N/A" fails the conversion and keeps
                ' the default colour.
                Dim pchval As String = DataGridView1.Rows(y).Cells(9).Value
                Try
                    If pchval.Replace("%", "") >= 0 Then
                        DataGridView1.Rows(y).Cells(9).Style.BackColor = Color.LightBlue
                    ElseIf pchval.Replace("%", "") < 0 Then
                        DataGridView1.Rows(y).Cells(9).Style.BackColor = Color.FromArgb(255, 215, 215)
                    End If
                Catch ex As Exception

                End Try
            Next

            ' Columns 6 to 8 are cut to their first six characters, so "123.4567" becomes
            ' "123.45". If any cell in a row is Nothing, the rest of that row is skipped, but
            ' later rows are still processed.
            For rc = 0 To rowcount - 1
                Try
                    If DataGridView1.Rows(rc).Cells(6).Value.ToString.Length > 6 Then
                        DataGridView1.Rows(rc).Cells(6).Value = DataGridView1.Rows(rc).Cells(6).Value.ToString.Substring(0, 6)
                    End If
                    If DataGridView1.Rows(rc).Cells(7).Value.ToString.Length > 6 Then
                        DataGridView1.Rows(rc).Cells(7).Value = DataGridView1.Rows(rc).Cells(7).Value.ToString.Substring(0, 6)
                    End If
                    If DataGridView1.Rows(rc).Cells(8).Value.ToString.Length > 6 Then
                        DataGridView1.Rows(rc).Cells(8).Value = DataGridView1.Rows(rc).Cells(8).Value.ToString.Substring(0, 6)
                    End If
                Catch ex As Exception

                End Try

            Next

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
            ' The status bar shows when the grid was last refreshed.
            ToolStripStatusLabel2.Text = "Last update " + Now.ToLocalTime

        Catch ex As Exception
            ' On failure Timer3 is stopped, so the watchlist is not refreshed again until the user
            ' reloads it.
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
    ''' The grid is disabled before loading. The loader turns it back on after a successful load or
    ''' an empty watchlist, but leaves it disabled on failure.
    ''' </summary>
    Private Sub ViewWatchlistToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewWatchlistToolStripMenuItem.Click
        Try
            DataGridView1.Enabled = False
            TableToolStripMenuItem1_Click(Me, e)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The refresh is chosen by filename and runs only before hour 17 local time. Later in the day,
    ''' or for any other filename, the tick does nothing and the timer keeps running. Each loader
    ''' switches the other timers off itself.
    ''' </summary>
    Private Sub Timer3_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer3.Tick

        Try
            Timer1.Enabled = False
            Timer2.Enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False
            splitTimeroff()
            If filename = "portfolio.xml" And Now.Hour < 17 Then
                TableToolStripMenuItem_Click(Me, e)
                Exit Sub
            ElseIf filename = "watchlist.xml" And Now.Hour < 17 Then
                TableToolStripMenuItem1_Click(Me, e)
                Exit Sub
            ElseIf filename = "buylist.xml" And Now.Hour < 17 Then
                TableToolStripMenuItem3_Click(Me, e)
                Exit Sub
            End If
        Catch ex As Exception

        End Try


    End Sub
#End Region

#Region "Selection of type of chart"
    ''' <summary>
    ''' Range code 1. The intraday path passes nodintra as the second argument, while the other
    ''' range handlers pass 0.
    ''' </summary>
    Private Sub ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem2.Click

        Try
            If intra > 0 Then

                timeinterval = 1
                plotintraday(nplot, nodintra, 0, 0)

            Else

                timeinterval = 1
                createcharts(currentsymbol, currentname)
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Second menu entry for the same range, handled by the same code.
    ''' </summary>
    Private Sub ToolStripMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem3.Click
        ToolStripMenuItem2_Click(Me, e)
    End Sub

    Private Sub MonthToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MonthToolStripMenuItem.Click

        Try
            If intra > 0 Then

                timeinterval = 2
                plotintraday(nplot, 0, 0, 0)

            Else

                timeinterval = 2
                createcharts(currentsymbol, currentname)
            End If
        Catch ex As Exception

        End Try

    End Sub
    Private Sub MonthsToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MonthsToolStripMenuItem1.Click

        Try
            If intra > 0 Then

                timeinterval = 5
                plotintraday(nplot, 0, 0, 0)

            Else

                timeinterval = 5
                createcharts(currentsymbol, currentname)
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub MonthsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MonthsToolStripMenuItem.Click

        Try
            If intra > 0 Then

                timeinterval = 10
                plotintraday(nplot, 0, 0, 0)

            Else

                timeinterval = 10
                createcharts(currentsymbol, currentname)
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' The two paths use different codes here: 15 for intraday plotting and 20 for daily charts.
    ''' </summary>
    Private Sub YearToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YearToolStripMenuItem.Click

        Try
            If intra > 0 Then

                timeinterval = 15
                plotintraday(nplot, 0, 0, 0)

            Else

                timeinterval = 20
                createcharts(currentsymbol, currentname)
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' The multi-year view is handled by LinkLabel1_Click.
    ''' </summary>
    Private Sub YearsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YearsToolStripMenuItem.Click

        Try
            LinkLabel1_Click(Me, e)

        Catch ex As Exception

        End Try

    End Sub
#End Region

    ''' <summary>
    ''' Declared as a Function with no return type, so it returns Nothing. An exception stops it at
    ''' the list box that failed, and the remaining boxes keep their selection.
    ''' </summary>
    Function clearselect()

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

#Region "Export to .csv in Excel"
    ''' <summary>
    ''' Uses late binding through CreateObject, so Excel must be registered. Headers go in row 1 and
    ''' data from row 2, with the 1-based sheet offsets applied. Blank padding rows are exported
    ''' too.
    ''' </summary>
    Private Sub OpenInExcelToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenInExcelToolStripMenuItem.Click

        Try
            If DataGridView1.Rows.Count > 0 Then
                DataGridView1.Enabled = False
                Dim excelApp = CreateObject("Excel.Application")
                excelApp.Visible = True
                Dim workBooks = excelApp.Workbooks.Add
                Dim workSheet = workBooks.ActiveSheet
                For x = 0 To DataGridView1.Columns.Count - 1
                    workSheet.Cells(1, (x + 1)).Value = DataGridView1.Columns(x).HeaderText
                    workSheet.Cells(1, (x + 1)).font.bold = True

                Next
                For i = 0 To DataGridView1.Rows.Count - 1
                    For j = 0 To DataGridView1.Columns.Count - 1
                        Try
                            ' A cell whose Value is Nothing throws on ToString and is written as
                            ' an empty string.
                            workSheet.Cells(i + 2, j + 1).value = DataGridView1.Item(j, i).Value.ToString
                        Catch
                            workSheet.Cells(i + 2, j + 1).value = ""
                        End Try

                    Next
                Next
                DataGridView1.Enabled = True
                workSheet.Columns.AutoFit()
                ' Only the references are dropped. Excel is left open and visible so the user can
                ' work with the new workbook.
                workSheet = Nothing
                workBooks = Nothing
                excelApp = Nothing

            Else
                MsgBox("No records to export")
            End If
        Catch ex As Exception
            ' If Excel cannot be started or written to, the grid and the first context-menu item
            ' are disabled.
            MsgBox("Unable to open Microsoft Excel. Please check if it is installed and configured correctly." & vbNewLine & _
                   "You could open this file as a txt file by visiting the installation folder of LorveRio. Usually it will be at C:/LorveRio.")
            DataGridView1.Enabled = False
            ContextMenuStrip1.Items(0).Enabled = False
        End Try
    End Sub
#End Region

End Class
