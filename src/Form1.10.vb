' Charts the portfolio, edits one portfolio entry and adds the current stock to the watchlist, all
' by reading and writing entries of portfolio.xml or watchlist.xml whose element name is
' database(numbase). The graph handler turns each portfolio entry and the latest ichart quote into
' a two-point line, from (0, 0) to (days held, percent change), stored in DataArray. It then
' enables Timer1, whose tick rebuilds the chart while the chart view is active and the local hour
' is before 17. The edit and watchlist handlers check InputBox text, call themselves again on bad
' input, and save to the XML file.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each pair of columns is one stock, with the even column holding x (days) and the odd column
    ''' y (percent). Row 0 is the origin and row 1 the latest point; ReDim bounds are inclusive, so
    ''' the array has NumSamples + 1 rows.
    ''' </summary>
    Dim DataArray(,) As Double

    Private Sub GraphToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GraphToolStripMenuItem.Click
        Dim tcount As Integer = 0
        Dim count As Integer = 0
        ' Each profile gets two samples: the origin and the latest quote.
        Dim noint = 2
        Dim date2 As Date
        Try

            If portsymbol.Count = 0 Then
                MsgBox("No stocks found in your portfolio")
                Return
            End If
            news = 0
            ' The other timers and the split timer are stopped before the rebuild; Timer1 is
            ' enabled again after a successful load to drive the auto refresh.
            Timer1.Enabled = False
            Timer2.Enabled = False
            Timer3.Enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False
            splitTimeroff()
            Label3.Visible = False
            XyChartNETCtl.Enabled = False
            With ToolStripStatusLabel1
                If ToolStripProgressBar1.Visible = True Then
                    ' For example, with a client width of 800 and a progress bar of 200, this
                    ' gives (600 / 2) + 50 = 350; without the bar it gives 800 / 2 + 150 = 550.
                    .Width = ((Me.ClientRectangle.Width - ToolStripProgressBar1.Width) / 2) + 50
                Else
                    .Width = (Me.ClientRectangle.Width / 2) + 150
                End If
            End With
            With XyChartNETCtl
                .NumProfiles = portsymbol.Count
                .NumXScales = 1
                .NumYScales = 1
                .YStacking = False
                .Title.Label = "Portfolio Status"
                .XAxis(0).Scale.Label = "Number of days since purchase"
                .XAxis(0).Scale.FormatStyle = XYChartNet.XYChartNETCtl.FormatStyles.General
                .XAxis(0).Scale.ScaleMode = XYChartNet.XYChartNETCtl.ScaleModes.Normal
                .YAxis(0).Scale.ScaleMode = XYChartNet.XYChartNETCtl.ScaleModes.Normal
                .YAxis(0).Scale.LabelVertical = "Percentage change [%]"
                Do While (tcount < portsymbol.Count)
                    .Profile(tcount).NumSamples = noint
                    tcount += 1
                Loop
                tcount = 0
                Do While (tcount < portsymbol.Count)
                    .Profile(tcount).Label = portsymbol(tcount)
                    tcount += 1
                Loop
                tcount = 0
                Do While (tcount < portsymbol.Count)
                    .Profile(tcount).LineWidth = XYChartNet.XYChartNETCtl.WidthOptions.Wide2
                    tcount += 1
                Loop
                tcount = 0
                Dim rand As Random
                rand = New Random
                Dim colorNames() As String = {"blue", "red", "green", "black", "brown", "deepskyblue", "indigo", "lime", "magenta", "gray", "cyan", "pink", "tan", "yellow", "orange", "olive", "lavender", "gold", "purple", "lightgreen", "orchid", "khaki", "turquoise", "darkblue", "darkcyan", "darkgray", "darkmagenta", "darkorange", "darkred"}
                ' Profiles 0 to 26 take the named colours in order. From index 27 on, a random
                ' opaque colour is used, with each channel in 0 to 254 because Random.Next
                ' excludes its upper bound, so those colours change on every refresh.
                Do While (tcount < portsymbol.Count)
                    If (tcount < 27) Then
                        .Profile(tcount).LineColor = Color.FromName(colorNames(tcount))
                    Else
                        .Profile(tcount).LineColor = Color.FromArgb(255, rand.Next(0, 255), rand.Next(0, 255), rand.Next(0, 255))
                    End If
                    tcount += 1
                Loop
                ' The column upper bound 2n - 1 gives 2n columns; with 3 stocks this is
                ' DataArray(2, 5), with pairs (0,1), (2,3) and (4,5).
                ReDim DataArray(.Profile(0).NumSamples, ((2 * .NumProfiles) - 1))
            End With
            ToolStripStatusLabel2.Text = ""
            ToolStripProgressBar2.Minimum = 0
            ToolStripProgressBar2.Maximum = 100
            ToolStripProgressBar2.Value = 0
            ToolStripProgressBar2.Visible = True
            Dim i As Integer = 0
            Dim k As Integer = 0
            Dim name, symbol, price, difval
            Dim dateval As Date
            _xmlDocument.Load("portfolio.xml")
            Dim itemlist = _xmlDocument.GetElementsByTagName(database(numbase))
            ' The k-th XML entry fills the columns of the k-th profile, which is labelled
            ' portsymbol(k), so the file order must match portsymbol.
            For Each Item As Xml.XmlNode In itemlist
                ' The / operator divides as Double, so k = 1 of 4 stocks gives 25.
                ToolStripProgressBar2.Value = ((k / portsymbol.Count) * 100)
                symbol = Item.Item("symbol").InnerText
                name = Item.Item("name").InnerText
                Dim parts As String()
                ' The stored MM/dd/yyyy text is rebuilt as yyyy-MM-dd for CDate. If it has too few
                ' parts or is not a valid date, today is used, so the stock plots at day 1.
                parts = Item.Item("date").InnerText.Split("/")
                Try
                    dateval = CDate(parts(2) & "-" & parts(0) & "-" & parts(1))
                Catch ex As Exception
                    dateval = CDate(System.DateTime.Today.Year & "-" & System.DateTime.Today.Month & "-" & System.DateTime.Today.Day)
                End Try

                price = Item.Item("price").InnerText
                DataArray(0, i) = 0
                DataArray(0, i + 1) = 0
                Dim ret
                ' The one-month query is used only when yahooresponse is set and there are fewer
                ' than six stocks; otherwise a 5-day query with daily interval is made.
                If (ichart.yahooresponse And portsymbol.Count < 6) Then
                    ret = ichart.Onemonth(symbol)
                Else
                    ret = ichart.YahooPartner(symbol, "5d", "1d") 'Query for 5 days and get the 1 day data only
                End If
                ' Any return value other than 200 plots the stock at (1, 0).
                If ret = 200 Then
                    ' countlist(0) holds the number of quotes, so this index selects the last,
                    ' most recent entry.
                    Dim index = ichart.countlist(0) - 1
                    date2 = CDate(ichart.datelst(index))
                    Try
                        ' The day count is inclusive: a purchase on the latest quote day gives 1,
                        ' and a purchase 10 days earlier gives 11.
                        difval = (date2.ToOADate - dateval.ToOADate + 1)
                        Dim closeval = ichart.closelst(index)
                        ' price is XML text and is converted by late binding. The fraction is
                        ' rounded to 3 decimals before scaling, giving 0.1 percent steps; for
                        ' example, price 50 and close 55.26 give 0.1052, then 0.105, then 10.5. A
                        ' non-numeric price throws and falls to the (1, 0) point.
                        Dim changeval = Math.Round(((closeval - price) / price), 3) * 100
                        DataArray(1, i) = difval
                        DataArray(1, i + 1) = changeval
                    Catch ex As Exception
                        difval = 1
                        DataArray(1, i) = 1
                        DataArray(1, i + 1) = 0
                    End Try
                Else
                    DataArray(1, i) = 1
                    DataArray(1, i + 1) = 0
                End If
                i += 2
                k += 1
            Next

            clearselect()

            ' A disabled item 0 is what Timer1_Tick reads as the chart view being active.
            ContextMenuStrip1.Items(0).Enabled = False
            ContextMenuStrip1.Items(1).Enabled = False
            ContextMenuStrip1.Items(2).Enabled = False
            ContextMenuStrip1.Items(3).Enabled = False
            ContextMenuStrip1.Items(5).Enabled = False
            ContextMenuStrip1.Items(6).Enabled = False

            Timer1.Enabled = True
            XyChartNETCtl.Enabled = True
            ToolStripProgressBar2.Value = 100
            ToolStripProgressBar2.Visible = False
            ToolStripStatusLabel2.Text = "Last update " & Now.ToLocalTime
            With XyChartNETCtl
                .ChartData = DataArray
                .Refresh()
            End With
            Label1.Visible = False
            Label2.Visible = False
            Label4.Visible = False
            FlowLayoutPanel1.Visible = False
            FlowLayoutPanel2.Visible = False
            XyChartNETCtl.BringToFront()
            tabletop = 2
            showstrip(1)
            Timer2.Enabled = False
            Timer3.Enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False
        Catch ex As Exception
            ' Any failure in loading, fetching or charting stops the auto refresh so the error is
            ' not repeated on each tick.
            Timer1.Enabled = False
            MsgBox("Unable to download the data. Please try after some time")
            ToolStripProgressBar2.Value = 100
            ToolStripProgressBar2.Visible = False
            ContextMenuStrip2.Items(6).Enabled = False
        End Try
    End Sub

    ''' <summary>
    ''' Finds the portfolio entry whose symbol equals currentsymbol and fills the InputBox with its
    ''' stored date, price and quantity.
    ''' </summary>
    Private Sub EditPortfolioToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditPortfolioToolStripMenuItem.Click
        Dim count As Integer = 0
        Dim i As Integer = 0
        Dim date2 As String
        Dim prevprice As Double
        Dim prevquant
        Try
            _xmlDocument.Load("portfolio.xml")
            Dim itemlist = _xmlDocument.GetElementsByTagName(database(numbase))
            For Each entry As Xml.XmlNode In itemlist
                ' String.Equals is an ordinal, case-sensitive comparison.
                Dim matched As Boolean = String.Equals(currentsymbol, entry.Item("symbol").InnerText)
                If matched Then
                    i = 1
                    date2 = entry.Item("date").InnerText
                    prevprice = entry.Item("price").InnerText
                    prevquant = entry.Item("quantity").InnerText
                    Exit For
                End If
            Next
            If i = 1 Then
                Dim str As String
                str = InputBox("Enter the purchase date in MM/dd/yyyy format, purchase price and purchase quantity seperated by commas", "Edit portfolio of " & currentname, date2 & "," & prevprice & "," & prevquant)
                ' InputBox also returns an empty string on Cancel, so cancelling leaves the file
                ' unchanged.
                If str = "" Then Return
                ' A match means the text holds a character outside the allowed set, so spaces are
                ' rejected too.
                Dim validate As New System.Text.RegularExpressions.Regex("[^/,\.0-9]")
                ' Only digits, '/', ',' and '.' are allowed.
                Dim vmatch = validate.Match(str)
                If vmatch.Success Then
                    MsgBox("Invalid input. The date must be in MM/dd/yyyy format, price should be a decimal number and quantity should be an integer.")
                    ' The handler calls itself again, which reloads the stored values; the text
                    ' the user typed is lost, and each retry adds a stack frame.
                    EditPortfolioToolStripMenuItem_Click(Me, e)
                    Return
                End If
                Dim pin() As String
                ' Fewer than three fields throws IndexOutOfRange, which the outer Catch reports as
                ' corrupted data; extra fields are ignored.
                pin = str.Split(",")
                ' Slashes are removed from the price and quantity, so "1/2" becomes "12".
                pin(1) = System.Text.RegularExpressions.Regex.Replace(pin(1), "/", "")
                pin(2) = System.Text.RegularExpressions.Regex.Replace(pin(2), "/", "")


                Dim parts As String()
                parts = pin(0).Split("/")
                ' IsDate rejects impossible values such as month 13. A date without two slashes
                ' throws before this check and ends in the outer Catch.
                Dim date1 As String = parts(2) & "-" & parts(0) & "-" & parts(1)
                If (Not IsDate(date1)) Then
                    MsgBox("The entered date is not valid, the date must be in MM/dd/yyyy format.")
                    EditPortfolioToolStripMenuItem_Click(Me, e)
                    Return
                End If

                ' The file is read again so the write goes to the entry as it is now stored.
                _xmlDocument.Load("portfolio.xml")
                itemlist = _xmlDocument.GetElementsByTagName(database(numbase))
                For Each entry As Xml.XmlNode In itemlist
                    Dim matched As Boolean = String.Equals(currentsymbol, entry.Item("symbol").InnerText)
                    If matched Then
                        ' The date is saved as typed in MM/dd/yyyy form, which is the form the
                        ' graph handler splits.
                        entry.Item("date").InnerText = pin(0)
                        entry.Item("price").InnerText = pin(1)
                        entry.Item("quantity").InnerText = pin(2)
                        _xmlDocument.Save("portfolio.xml")
                        Exit For
                    End If
                Next
                MsgBox("The stock " & currentsymbol & " has been updated")
            ElseIf i = 0 Then
                MsgBox("Stock " & currentsymbol & " not found in your portfolio")
            End If

        Catch ex As Exception
            MsgBox("Error! The data is likely corrupted", MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the chart only while ContextMenuStrip1 item 0 is disabled and the local hour is
    ''' before 17; otherwise Timer1 stops itself. Errors are swallowed, so a failed tick shows
    ''' nothing.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try

            Timer2.Enabled = False
            Timer3.Enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False
            splitTimeroff()
            If Not ContextMenuStrip1.Items(0).Enabled And Now.Hour < 17 Then
                GraphToolStripMenuItem_Click(Me, e)
            Else
                Timer1.Enabled = False
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Rejects a symbol already in the watchlist. Otherwise it offers the latest date and low price
    ''' from the ichart lists for confirmation, appends a new entry and rebuilds the watchlist
    ''' display.
    ''' </summary>
    Private Sub AddToWatchlistToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddToWatchlistToolStripMenuItem.Click
        Dim count As Integer = 0
        Try
            _xmlDocument.Load("watchlist.xml")
            Dim itemlist As Xml.XmlNodeList
            itemlist = _xmlDocument.GetElementsByTagName(database(numbase))
            For Each entry As Xml.XmlNode In itemlist
                Dim matched As Boolean = String.Equals(currentsymbol, entry.Item("symbol").InnerText)
                If matched Then
                    MsgBox("This stock " & currentname & " already exists in your watchlist")
                    count = 1
                    ' Return leaves before the list rebuild, so the display is not refreshed for a
                    ' duplicate.
                    Return
                End If
            Next

            If count = 0 Then
                Dim date1 = CDate(ichart.datelst(ichart.countlist(0) - 1))
                Dim lowprice = ichart.lowlst(ichart.countlist(0) - 1)
                ' The low price is cut to 7 characters of its text, so 123.456789 becomes
                ' "123.456".
                If lowprice.ToString.Length > 7 Then
                    lowprice = lowprice.ToString.Substring(0, 7)
                End If
                ' InvariantCulture keeps the slashes and MM/dd/yyyy order whatever the user's
                ' locale, matching the split below.
                Dim str As String = InputBox("Please check the date and price of this stock. The latest values are shown below.", "Add " & currentname & " to watchlist", date1.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "," & lowprice)
                If str = "" Then Return
                Dim validate As New System.Text.RegularExpressions.Regex("[^/,\.0-9]")
                Dim vmatch = validate.Match(str)
                If vmatch.Success Then
                    MsgBox("Invalid input. The date must be in MM/dd/yyyy format, price should be a decimal number")
                    AddToWatchlistToolStripMenuItem_Click(Me, e)
                    Return
                End If
                Dim pin() As String
                pin = str.Split(",")
                pin(1) = System.Text.RegularExpressions.Regex.Replace(pin(1), "/", "")

                Dim parts As String()
                parts = pin(0).Split("/")
                Dim date2 As String = parts(2) & "-" & parts(0) & "-" & parts(1)
                If (Not IsDate(date2)) Then
                    MsgBox("The entered date is not valid, the date must be in MM/dd/yyyy format.")
                    AddToWatchlistToolStripMenuItem_Click(Me, e)
                    Return
                End If

                ' An & in the symbol or name would make the fragment unparseable, so it is escaped
                ' here; the Finally block restores both fields even if the save fails.
                currentsymbol = currentsymbol.Replace("&", "&amp;")
                currentname = currentname.Replace("&", "&amp;")
                Try
                    Dim str1 As String = "<" & database(numbase) & ">" & vbCrLf & vbTab & "<symbol>" & currentsymbol & "</symbol>" & vbCrLf & vbTab & "<name>" & currentname & "</name>" & vbCrLf & vbTab & "<date>" & pin(0) & "</date>" & vbCrLf & vbTab & "<price>" & pin(1) & "</price>" & vbCrLf & vbTab & "  </" & database(numbase) & ">"
                    _xmlDocument.Load("watchlist.xml")
                    Dim frag As Xml.XmlDocumentFragment = _xmlDocument.CreateDocumentFragment()
                    ' Setting InnerXml parses the text, and malformed markup throws to the outer
                    ' Catch.
                    frag.InnerXml = str1
                    Dim root As Xml.XmlNode = _xmlDocument.DocumentElement
                    root.AppendChild(frag)
                    _xmlDocument.Save("watchlist.xml")
                Finally
                    currentsymbol = currentsymbol.Replace("&amp;", "&")
                    currentname = currentname.Replace("&amp;", "&")
                End Try
                MsgBox("Stock " & currentname & " added to your watchlist")
            End If
            ' All three lists are rebuilt from the file in the same loop, so ListBox6, watchsymbol
            ' and watchname keep matching indexes.
            watchsymbol.Clear()
            watchname.Clear()
            ListBox6.Items.Clear()
            _xmlDocument.Load("watchlist.xml")
            itemlist = _xmlDocument.GetElementsByTagName(database(numbase))
            For Each watchitem As Xml.XmlNode In itemlist
                ListBox6.Items.Add(watchitem.Item("name").InnerText)
                watchsymbol.Add(watchitem.Item("symbol").InnerText)
                watchname.Add(watchitem.Item("name").InnerText)
            Next
        Catch ex As Exception
            MsgBox("Error! The data is likely corrupted", MsgBoxStyle.Critical)
        End Try
    End Sub
End Class
