' Handles two portfolio menu actions on the main form: selling all or part of a held stock, and
' charting how each held stock has moved since purchase. Both read portfolio.xml, whose entries
' are elements named database(numbase) holding symbol, date, price and quantity children. They get
' the latest price through _metaLib or a new MetaLib over the EOD directory. A sale appends a
' buy/sell record to tradebook.xml and then removes or shrinks the portfolio entry. The chart
' fills the shared DataArray with one start point and one end point per stock and hands it to
' XyChartNETCtl.
Imports System.Windows.Forms
Imports System.Threading
Imports System.IO
Imports System.Management
Imports System.Management.Instrumentation
Imports XYChartNet
Imports TradingTools
Imports System.Text.RegularExpressions
Imports System.Xml.XmlNode
Imports System.Xml
Imports System.Net.Sockets
Imports System.Data.OleDb
Imports Newtonsoft
Imports Newtonsoft.Json
Partial Public Class Form4
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Chart data grid handed to XyChartNETCtl.ChartData: rows are sample points and columns come
    ''' in pairs per profile, column 2k holding X and column 2k+1 holding Y for profile k.
    ''' </summary>
    Dim DataArray(,) As Double


    ''' <summary>
    ''' Sells the stock named by currentsymbol, with the latest EOD close offered as the default
    ''' price; on bad input it calls itself again so the dialog reopens.
    ''' </summary>
    Private Sub DeleteFromPortfolioToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteFromPortfolioToolStripMenuItem.Click

        Dim helddate As String
        ' Declared without a type, so these hold the XML text as Object and are converted
        ' implicitly wherever arithmetic or Val is applied.
        Dim heldprice, heldqty
        Dim count As Integer = 0
        Dim check As Integer = 0

        Try

            ' Only the first portfolio entry whose symbol matches is used; check records whether
            ' one was found.
            _xmlDocument.Load("portfolio.xml")

            Dim xn As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))

            For Each r As XmlNode In xn

                If String.Equals(currentsymbol, r("symbol").InnerText) Then
                    check = 1
                    helddate = r("date").InnerText
                    heldprice = r("price").InnerText
                    heldqty = r("quantity").InnerText
                    Exit For
                End If

            Next

            If check = 0 Then
                MsgBox("Stock " & currentsymbol & " not found in your portfolio.")
                Exit Sub
            End If

            ' The directory must be closed on every path out; the not-found branch closes it here
            ' and the catch block closes it on errors.
            _metaLib.OpenDirectory(eoddir, FileAccess.ReadWrite)
            If Not _metaLib.OpenSecuritySymbol(currentsymbol) Then
                _metaLib.CloseDirectory()
                MsgBox("This stock " & currentsymbol & " is not found in the EOD data directory.", vbInformation + vbOKOnly)
                Exit Sub

            End If
            If check = 1 Then

                'select selling price. set it to the latest close as default. User updates in box.
                _metaLib.SeekForLastRecord()
                Dim rl = _metaLib.ReadPriceRecord
                _metaLib.CloseDirectory()
                ' MLDate is sliced 4-2-2 into year, month and day and rejoined with dashes, so an
                ' 8-digit date becomes yyyy-MM-dd before being assigned to a Date.
                Dim dateM$() = {rl.Date.MLDate().Substring(0, 4), rl.Date.MLDate().Substring(4, 2), rl.Date.MLDate().Substring(6, 2)}
                Dim isodate$ = Join(dateM, "-")
                Dim date1 As Date
                date1 = isodate
                Dim sellp = Math.Round(rl.Close, 2)


                ' The prompt is pre-filled as "date,price,quantity", defaulting to the last
                ' record's date and close (rounded to 2 places) and the whole held quantity;
                ' Cancel or an empty entry returns "" and ends the sale.
                Dim temp As String = InputBox("Please enter the selling date in MM/dd/yyyy format, selling price and stock quantity separated by commas", "Delete " & currentname & " from portfolio", date1.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "," & sellp & "," & heldqty)
                If temp = "" Then Exit Sub

                ' Matches any character other than a slash, comma, dot or digit, so letters,
                ' spaces or minus signs reject the entry before it is split.
                Dim rgx As System.Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex("[^/,\.0-9]")

                Dim match As System.Text.RegularExpressions.Match = rgx.Match(temp)
                If match.Success Then
                    MsgBox("Invalid input. The date must be in MM/dd/yyyy format, price should be a decimal number and quantity should be an integer.")
                    DeleteFromPortfolioToolStripMenuItem_Click(Me, e)
                    Exit Sub
                End If

                Dim items() As String = temp.Split(","c)
                ' Slashes are allowed by the character check anywhere, so they are stripped from
                ' the price and quantity fields here.
                items(1) = System.Text.RegularExpressions.Regex.Replace(items(1), "/", "")
                items(2) = System.Text.RegularExpressions.Regex.Replace(items(2), "/", "")
                Dim parts = items(0).Split("/"c)

                ' MM/dd/yyyy is rearranged to yyyy-MM-dd so IsDate judges it independently of the
                ' current culture; for example 03/15/2024 is checked as 2024-03-15.
                Dim ipdate = parts(2) & "-" & parts(0) & "-" & parts(1)

                If Not IsDate(ipdate) Then
                    MsgBox("The entered date is not valid, the date must be in MM/dd/yyyy format.")
                    DeleteFromPortfolioToolStripMenuItem_Click(Me, e)
                    Exit Sub
                End If

                ' Val reads each value up to its first non-numeric character, so "10.5" compares
                ' as 10.5 and an empty field as 0.
                If Val(items(2)) > Val(heldqty) Then
                    MsgBox("The quantity cannot be larger than the held quantity of " & heldqty & ".")
                    DeleteFromPortfolioToolStripMenuItem_Click(Me, e)
                    Exit Sub
                End If

                ' The symbol and name go into a hand-built XML string, so a bare ampersand would
                ' make the fragment fail to parse; both are unescaped again once the tradebook is
                ' saved, and also in the catch block.
                currentsymbol = currentsymbol.Replace("&", "&amp;")
                currentname = currentname.Replace("&", "&amp;")

                '----remove from portfolio file and update in tradebook------

                Dim text = "<" & database(numbase) & ">" & vbCrLf & vbTab & "<symbol>" & currentsymbol & _
                            "</symbol>" & vbCrLf & vbTab & "<name>" & currentname & "</name>" & vbCrLf & _
                            vbTab & "<buydate>" & helddate & "</buydate>" & vbCrLf & vbTab & "<buyprice>" & heldprice & "</buyprice>" & vbCrLf & vbTab & _
                            "<buyquantity>" & heldqty & "</buyquantity>" & vbCrLf & "<selldate>" & _
                            items(0) & "</selldate>" & vbCrLf & vbTab & "<sellprice>" & items(1) & "</sellprice>" & vbCrLf & vbTab & _
                            "<sellquantity>" & items(2) & "</sellquantity>" & vbCrLf & "  </" & database(numbase) & ">"

                'add to 'tradebook.xml
                _xmlDocument.Load("tradebook.xml")
                ' The fragment holds one complete record and is appended as the last child of the
                ' tradebook root.
                Dim docfragment As XmlDocumentFragment = _xmlDocument.CreateDocumentFragment()
                docfragment.InnerXml = text
                Dim root As XmlElement = _xmlDocument.DocumentElement
                root.AppendChild(docfragment)
                _xmlDocument.Save("tradebook.xml")

                'try to remove stock or subtract quantity while updating portfolio

                If Val(items(2)) = Val(heldqty) Then
                    ' The in-memory symbol lists and ListBox5 are cleared here and rebuilt by
                    ' refreshlist after the file is saved.
                    portsymbol.Clear()
                    portname.Clear()
                    ListBox5.Items.Clear()

                    _xmlDocument.Load("portfolio.xml")

                    currentsymbol = currentsymbol.Replace("&amp;", "&")
                    currentname = currentname.Replace("&amp;", "&")

                    Dim xnn As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))

                    For Each node As XmlNode In xnn

                        If String.Equals(currentsymbol, node("symbol").InnerText) Then
                            node.ParentNode.RemoveChild(node)
                            _xmlDocument.Save("portfolio.xml")
                            Exit For
                        End If

                    Next
                    ' Runs even when no matching node was found during the reload, so the list is
                    ' rebuilt from whatever portfolio.xml now holds.
                    refreshlist()
                    MsgBox("The stock " & currentsymbol & " removed from your portfolio and updated in your tradebook")

                Else

                    _xmlDocument.Load("portfolio.xml")

                    currentsymbol = currentsymbol.Replace("&amp;", "&")
                    currentname = currentname.Replace("&amp;", "&")

                    Dim xno As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))

                    For Each node4 As XmlNode In xno

                        If String.Equals(currentsymbol, node4("symbol").InnerText) Then
                            ' Subtraction of the two strings converts both implicitly to numbers;
                            ' holding 100 and selling 40 stores 60.
                            node4("quantity").InnerText = heldqty - items(2)
                            _xmlDocument.Save("portfolio.xml")
                            Exit For
                        End If

                    Next
                    refreshlist()
                    MsgBox(items(2) & " stocks of " & currentname & " removed from portfolio and moved to tradebook.", vbOKOnly + vbInformation)

                End If

            End If
        Catch ex As Exception
            ' Reached from any failure, including one raised after the directory was already
            ' closed; the symbol and name are unescaped so a later action does not see the &amp;
            ' form.
            _metaLib.CloseDirectory()
            If currentsymbol IsNot Nothing Then currentsymbol = currentsymbol.Replace("&amp;", "&")
            If currentname IsNot Nothing Then currentname = currentname.Replace("&amp;", "&")
            MsgBox("Error deleting this item! The data is likely corrupted", vbCritical + vbOKOnly)
        End Try

    End Sub

    ''' <summary>
    ''' Plots each portfolio stock as a two-point line from (0, 0) to (days held, percent change
    ''' since purchase) using the latest available close.
    ''' </summary>
    Private Sub GraphToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles GraphToolStripMenuItem.Click

        Dim count As Integer = 0

        Dim check As Integer = 0
        ' Each profile needs only a start and an end point; DataArray gets NumSamples + 1 rows, so
        ' the last row is left at zero.
        Dim samples As Integer = 2

        Dim datapoints As New ArrayList
        Dim closes As New ArrayList
        Dim bdates As New ArrayList
        Dim bprices As New ArrayList

        Try
            If portsymbol.Count = 0 Then
                MsgBox("No stocks found in your portfolio")
                Exit Sub
            End If

            ' The refresh timers and split timers are stopped while the chart is rebuilt; only
            ' Timer1 is turned back on at the end.
            Timer1.Enabled = False
            Timer2.Enabled = False
            Timer3.Enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False
            splitTimeroff()

            news = 0


            Label3.Visible = False

            XyChartNETCtl.Enabled = False
            ' The status label takes about half the client width, leaving room for the progress
            ' bar when it is visible.
            ToolStripStatusLabel1.Width = If(ToolStripProgressBar1.Visible = True, (Me.ClientRectangle.Width - ToolStripProgressBar1.Width) / 2 + 50, Me.ClientRectangle.Width / 2 + 150)

            With XyChartNETCtl
                .NumProfiles = portsymbol.Count
                .NumXScales = 1
                .NumYScales = 1
                .YStacking = False
                .Title.Label = "Portfolio Status"
                .XAxis(0).Scale.Label = "Number of days since purchase"
                .XAxis(0).Scale.FormatStyle = XYChartNet.XYChartNETCtl.FormatStyles.PlainFormat
                .XAxis(0).Scale.ScaleMode = XYChartNet.XYChartNETCtl.ScaleModes.Automatic
                .YAxis(0).Scale.ScaleMode = XYChartNet.XYChartNETCtl.ScaleModes.Automatic
                .YAxis(0).Scale.LabelVertical = "Total percentage change [%]"
                ' Profiles follow portsymbol order, so profile i is labelled with the i-th symbol.
                For i = 0 To portsymbol.Count - 1
                    .Profile(i).NumSamples = samples
                Next
                For i = 0 To portsymbol.Count - 1
                    .Profile(i).Label = portsymbol(i)
                Next

                For i = 0 To portsymbol.Count - 1
                    .Profile(i).LineWidth = XYChartNet.XYChartNETCtl.WidthOptions.Width3
                Next

                'Profile colors 
                Dim profileindex As Integer = 0
                Dim pcolor As Random = New Random
                Dim arr() As String = {"blue", "red", "green", "black", "brown", "deepskyblue", "indigo", "lime", "magenta", "gray", _
                                       "cyan", "pink", "tan", "yellow", "orange", "olive", "lavender", "gold", "purple", "lightgreen", _
                                       "orchid", "khaki", "turquoise", "darkblue", "darkcyan", "darkgray", "darkmagenta", "darkorange", "darkred"}
                While profileindex < portsymbol.Count
                    ' The first 27 profiles take fixed named colours from arr by index; any beyond
                    ' that get a random opaque RGB colour.
                    If profileindex < 27 Then
                        .Profile(profileindex).LineColor = Color.FromName(arr(profileindex))
                    Else
                        .Profile(profileindex).LineColor = Color.FromArgb(255, pcolor.Next(0, 255), pcolor.Next(0, 255), pcolor.Next(0, 255))
                    End If
                    profileindex += 1
                End While
                ' With 2 samples and N profiles this allocates 3 rows by 2N columns, for example 3
                ' by 6 for three stocks.
                ReDim DataArray(0 To .Profile(0).NumSamples, 0 To 2 * .NumProfiles - 1)
            End With
            'Progress Bar 2 settings
            ToolStripStatusLabel2.Text = ""
            ToolStripProgressBar2.Minimum = 0
            ToolStripProgressBar2.Maximum = 100
            ToolStripProgressBar2.Value = 0
            ToolStripProgressBar2.Visible = True
            ToolStripProgressBar2.Value = 20
            _xmlDocument.Load("portfolio.xml")

            Dim xn As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))

            ' Collects purchase dates (MM/dd/yyyy turned into OLE Automation day numbers) and buy
            ' prices in file order.
            For Each node3 As XmlNode In xn

                Dim dates() As String = node3("date").InnerText.Split("/"c)
                Dim isodate = dates(2) & "-" & dates(0) & "-" & dates(1)
                Dim date1 As Date
                date1 = isodate

                bdates.Add(date1.ToOADate())
                bprices.Add(node3("price").InnerText)

            Next

            ' c pairs the c-th symbol in portsymbol with the c-th entry read above, so both must
            ' list the stocks in the same order.
            Dim c = 0

            For Each ps As String In portsymbol

                ' When a real-time directory is set it is tried first and the EOD directory is the
                ' fallback; without one only EOD data is used.
                If realdir <> "" Then

                    _metaLib.OpenDirectory(realdir, FileAccess.ReadWrite)
                    If Not _metaLib.OpenSecuritySymbol(ps) Then
                        _metaLib.CloseDirectory()
                        Dim eodlib As New MetaLib
                        eodlib.OpenDirectory(eoddir, FileAccess.ReadWrite)
                        If eodlib.OpenSecuritySymbol(ps) Then
                            eodlib.SeekForLastRecord()

                            Dim re = eodlib.ReadPriceRecord
                            Dim dateM$() = {re.Date.MLDate().Substring(0, 4), re.Date.MLDate().Substring(4, 2), re.Date.MLDate().Substring(6, 2)}
                            Dim isodate$ = Join(dateM, "-")
                            Dim date1 As Date
                            date1 = isodate

                            datapoints.Add(date1.ToOADate())
                            closes.Add(re.Close)

                        Else
                            ' When no price data exists for the symbol the purchase date and price
                            ' are used, so the stock plots at 1 day and 0 percent.
                            datapoints.Add(bdates.Item(c))
                            closes.Add(bprices.Item(c))

                        End If
                        eodlib.CloseDirectory()

                    Else

                        _metaLib.SeekForLastRecord()

                        Dim re = _metaLib.ReadPriceRecord
                        Dim dateM$() = {re.Date.MLDate().Substring(0, 4), re.Date.MLDate().Substring(4, 2), re.Date.MLDate().Substring(6, 2)}
                        Dim isodate$ = Join(dateM, "-")
                        Dim date1 As Date
                        date1 = isodate

                        datapoints.Add(date1.ToOADate())
                        closes.Add(re.Close)
                        _metaLib.CloseDirectory()
                    End If

                Else

                    Dim eodlib As New MetaLib
                    eodlib.OpenDirectory(eoddir, FileAccess.ReadWrite)
                    If eodlib.OpenSecuritySymbol(ps) Then
                        eodlib.SeekForLastRecord()

                        Dim re = eodlib.ReadPriceRecord
                        Dim dateM$() = {re.Date.MLDate().Substring(0, 4), re.Date.MLDate().Substring(4, 2), re.Date.MLDate().Substring(6, 2)}
                        Dim isodate$ = Join(dateM, "-")
                        Dim date1 As Date
                        date1 = isodate

                        datapoints.Add(date1.ToOADate())
                        closes.Add(re.Close)
                        eodlib.CloseDirectory()

                    Else

                        datapoints.Add(bdates.Item(c))
                        closes.Add(bprices.Item(c))

                    End If
                    eodlib.CloseDirectory()

                End If
                c += 1

            Next
            ToolStripProgressBar2.Value = 70
            Dim counter = 0
            Dim chp = 0
            ' Row 0 puts every profile's first point at the origin, writing X and Y into each
            ' column pair.
            While chp < datapoints.Count
                DataArray(0, counter) = 0
                DataArray(0, counter + 1) = 0
                counter += 2
                chp += 1
            End While


            Dim ccount = 0
            Dim mycount = 0

            While ccount < datapoints.Count

                ' Days held counts the purchase day itself: a purchase at day number 45000 with a
                ' last record at 45030 gives 31.
                Dim delt = datapoints(ccount) - bdates(ccount) + 1
                ' Percent change from the buy price: bought at 50 and last closed at 55 gives (55
                ' - 50) / 50 * 100 = 10.
                Dim perc = ((closes(ccount) - bprices(ccount)) / bprices(ccount)) * 100

                ' A last record dated before the purchase, or a move of more than 99 percent
                ' either way, is plotted at the origin instead.
                If delt < 1 Or Math.Abs(perc) > 99 Then
                    DataArray(1, mycount) = 0
                    DataArray(1, mycount + 1) = 0
                Else
                    DataArray(1, mycount) = delt
                    DataArray(1, mycount + 1) = perc
                End If

                mycount += 2
                ccount += 1
            End While

            clearselect()

            ToolStripProgressBar2.Value = 90

            ListBox1.ClearSelected()
            ListBox2.ClearSelected()
            ListBox3.ClearSelected()
            ListBox5.ClearSelected()
            ListBox6.ClearSelected()

            ' Index 4 is left as it is; the other listed context menu entries are turned off while
            ' the chart is shown.
            ContextMenuStrip1.Items.Item(0).Enabled = False
            ContextMenuStrip1.Items.Item(1).Enabled = False
            ContextMenuStrip1.Items.Item(2).Enabled = False
            ContextMenuStrip1.Items.Item(3).Enabled = False
            ContextMenuStrip1.Items.Item(5).Enabled = False
            ContextMenuStrip1.Items.Item(6).Enabled = False

            Timer1.Enabled = True

            XyChartNETCtl.Enabled = True
            ToolStripProgressBar2.Value = 100
            ToolStripProgressBar2.Visible = False
            ToolStripStatusLabel2.Text = "Last update " & Now.ToLocalTime
            ' The chart reads DataArray when ChartData is assigned, so every cell must be filled
            ' before this line.
            XyChartNETCtl.ChartData = DataArray
            XyChartNETCtl.Refresh()
            Label1.Visible = False
            Label2.Visible = False
            Label4.Visible = False

            FlowLayoutPanel1.Visible = False
            FlowLayoutPanel2.Visible = False

            XyChartNETCtl.BringToFront()
            tabletop = 0
            ' tabletop is reset to 0 and showstrip(1) is called for the chart view.
            showstrip(1)

            Timer2.Enabled = False
            Timer3.Enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False

        Catch ex As Exception

            ' Only Timer1 is stopped here; any chart settings already applied stay as they were.
            Timer1.Enabled = False

            MsgBox("Unable to plot the data. Some data is likely corrupted.")
            ToolStripProgressBar2.Value = 100
            ToolStripProgressBar2.Visible = False
            ContextMenuStrip2.Items.Item(6).Enabled = False

        End Try

    End Sub

End Class
