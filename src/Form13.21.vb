' Builds the JavaScript chart definition for a holdings status chart, where each holding becomes a
' line from the origin to (days held, percent gain). Holdings come from the XML file named by
' filename, filtered to elements tagged with the current database name. Prices come from closed
' trades in the tradebook, from Yahoo quote calls, or from local price files read through MetaLib.
' The result is stored in the shared statusdata, chartdata and numrecords fields, and a later call
' with resize = 1 returns the stored statusdata without rereading anything. Every call also stops
' several timers, zeroes the view flags and starts Timer9.
Imports System.Xml
Imports System.Math
Imports System.Drawing.Printing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Management
Imports Newtonsoft.Json

Partial Public Class Form13
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Any exception is caught at the bottom and the function then returns Nothing, so callers get
    ''' either a script string or Nothing.
    ''' </summary>
    Public Function GetTradeData(Optional ByVal resize As Integer = 0)
        ' namelist, dayslist and gainlist are parallel: index k in each is the same holding, and
        ' both chartdata and the line objects read them by that shared index.
        Dim namelist As New ArrayList
        Dim dayslist As New ArrayList
        Dim gainlist As New ArrayList
        Dim sorteddays As New ArrayList
        Dim sortedgains As New ArrayList
        Try
            Dim buydate As Date
            Dim selldate As Date
            Dim daysheld
            Dim buyprice
            Dim sellprice
            Dim diff
            Dim fname As String = ""
            ' The timers are stopped and the view flags zeroed on every call, resize calls
            ' included, before any early return.
            Timer2.Enabled = False
            Timer3.Enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False
            Timer7.Enabled = False
            Timer8.Enabled = False
            splitchart = 0
            compare = 0
            news = 0
            fundamental = 0
            demo = 0
            tabletop = 0
            If Timer9.Enabled = False Then
                Timer9.Enabled = True
            End If
            If chartcolor = 1 Then
                ' When chartcolor is 1, WebBrowser3 is blanked with the dark background colour.
                WebBrowser3.DocumentText = "<html><body bgcolor='#292929'></body></html>"
            End If
            If resize = 1 Then
                ' A resize returns the last generated script, so the chart is redrawn without
                ' reloading files or requesting quotes.
                Return statusdata
            Else

                statusdata = ""
                ' statusdata is blanked before the rebuild, so if an exception interrupts it the
                ' stored script is empty rather than the previous chart.
                chartdata.Clear()
                If filename = "tradebook.xml" Then
                    fname = "Tradebook Status"
                    _xmlDocument.Load("tradebook.xml")
                    ' Only elements whose tag equals the current database name are read, so
                    ' holdings filed under other databases in the same file are ignored.
                    Dim nodes = _xmlDocument.GetElementsByTagName(database.Item(numbase))
                    For Each node As XmlNode In nodes
                        Dim buystr() As String = node("buydate").InnerText.Split("/")
                        ' Stored dates are m/d/yyyy; reordering them as yyyy-m-d lets the implicit
                        ' string-to-Date conversion read them. A date without three parts throws
                        ' here and ends the whole rebuild.
                        buydate = buystr(2) & "-" & buystr(0) & "-" & buystr(1)
                        Dim sellstr() As String = node("selldate").InnerText.Split("/")
                        selldate = sellstr(2) & "-" & sellstr(0) & "-" & sellstr(1)
                        ' The +1 counts both ends: a trade bought and sold on the same day has OA
                        ' dates differing by 0 and is shown as held 1 day.
                        daysheld = selldate.ToOADate - buydate.ToOADate + 1
                        buyprice = node("buyprice").InnerText
                        sellprice = node("sellprice").InnerText
                        ' Percent gain rounded to one decimal: buying at 10 and selling at 11.5
                        ' gives (1.5 / 10) * 100 = 15.0.
                        diff = Math.Round(((sellprice - buyprice) / buyprice) * 100, 1)
                        namelist.Add(node("name").InnerText)
                        dayslist.Add(daysheld)
                        ' sorteddays and sortedgains are copies that get sorted later to find the axis
                        ' ranges. dayslist and gainlist stay in insertion order, paired with
                        ' namelist by index.
                        sorteddays.Add(daysheld)
                        gainlist.Add(diff)
                        sortedgains.Add(diff)
                    Next
                End If
                ' For the Yahoo database, portfolio, watchlist and buylist holdings are priced by
                ' one quote call per symbol. The tradebook name matches none of these files, so
                ' after the tradebook loop this branch only resets the progress bar.
                If database.Item(numbase) = "YAHOO" Then
                    ToolStripStatusLabel2.Text = ""
                    ToolStripProgressBar2.Minimum = 0
                    ToolStripProgressBar2.Maximum = 100
                    ToolStripProgressBar2.Value = 5
                    ToolStripProgressBar2.Visible = True
                    Dim i As Integer = 0
                    Dim j As Integer
                    If filename = "portfolio.xml" Or filename = "watchlist.xml" Or filename = "buylist.xml" Then
                        If filename = "portfolio.xml" Then
                            fname = "Portfolio Status"
                            ' j is the expected holding count and is used only to scale the
                            ' progress bar.
                            j = portsymbol.Count
                        End If
                        If filename = "watchlist.xml" Then
                            fname = "Watchlist Status"
                            j = watchsymbol.Count
                        End If
                        If filename = "buylist.xml" Then
                            fname = "Buylist Status"
                            j = buylist.Count
                        End If
                        _xmlDocument.Load(filename)
                        Dim nodes = _xmlDocument.GetElementsByTagName(database.Item(numbase))
                        For Each node As XmlNode In nodes
                            ' The <= 100 check keeps the bar within its Maximum when the file has
                            ' more matching nodes than the symbol list counts.
                            If (CDbl(i) / CDbl(j) * 100) <= 100 Then
                                ToolStripProgressBar2.Value = CDbl(i) / CDbl(j) * 100
                            End If
                            Dim sym As String = node("symbol").InnerText
                            Dim arr2() As String = node("date").InnerText.Split("/")
                            Try
                                ' If the date cannot be split into three parts or converted, the
                                ' holding is dated today instead of being skipped.
                                buydate = arr2(2) & "-" & arr2(0) & "-" & arr2(1)
                            Catch ex As Exception
                                buydate = Date.Today.Year & "-" & Date.Today.Month & "-" & Date.Today.Day
                            End Try
                            ' Buylist entries use the one-week JSON quote when yahooresponse is
                            ' set; every other case uses the 5-day, daily-interval series from
                            ' ichart.
                            If yahooresponse And filename = "buylist.xml" Then
                                Dim data As Object
                                data = Oneweek(sym)
                                Dim json As New trade
                                json = JsonConvert.DeserializeObject(Of trade)(data)
                                ' Only a response code of 200 adds the holding. Because all adds
                                ' come after the arithmetic, a failed quote or calculation leaves
                                ' the holding out of every list, and the lists stay aligned.
                                If json.response = 200 Then
                                    Try

                                        ' Truncate drops the time-of-day part of lasttime so the
                                        ' day count is whole. The latest open, not the close, is
                                        ' taken as the current price.
                                        daysheld = Math.Truncate(json.lasttime.ToOADate - buydate.ToOADate) + 1
                                        buyprice = node("price").InnerText
                                        sellprice = json.lastopen
                                        diff = Math.Round(((sellprice - buyprice) / buyprice) * 100, 1)
                                        namelist.Add(node("name").InnerText)
                                        dayslist.Add(daysheld)
                                        sorteddays.Add(daysheld)
                                        gainlist.Add(diff)
                                        sortedgains.Add(diff)
                                        ' Timer2 is started once any holding gets a live price.
                                        Timer2.Enabled = True
                                    Catch ex As Exception

                                    End Try
                                End If
                            Else

                                Dim quotestatus As Object
                                quotestatus = ichart.YahooPartner(sym, "5d", "1d")
                                If quotestatus = 200 Then
                                    ' The last entry of the returned series is the most recent
                                    ' trading day, and its date and close become the current date
                                    ' and price.
                                    Dim lastindex As Object = ichart.countlist(0) - 1
                                    Dim selldate2 As Date = ichart.datelst(lastindex)
                                    buyprice = node("price").InnerText
                                    Try
                                        daysheld = selldate2.ToOADate - buydate.ToOADate + 1
                                        sellprice = ichart.closelst(lastindex)
                                        diff = Math.Round(((sellprice - buyprice) / buyprice) * 100, 1)
                                        namelist.Add(node("name").InnerText)
                                        dayslist.Add(daysheld)
                                        sorteddays.Add(daysheld)
                                        gainlist.Add(diff)
                                        sortedgains.Add(diff)
                                        Timer2.Enabled = True
                                    Catch ex As Exception

                                    End Try
                                End If
                            End If

                            ' i counts every node, skipped ones included, so the bar tracks nodes
                            ' processed.
                            i = i + 1
                        Next

                    End If
                    clear()
                    ToolStripProgressBar2.Value = 100
                    ToolStripProgressBar2.Visible = False

                Else
                    ToolStripStatusLabel2.Text = ""
                    ToolStripProgressBar2.Minimum = 0
                    ToolStripProgressBar2.Maximum = 100
                    ToolStripProgressBar2.Value = 0
                    ToolStripProgressBar2.Visible = True

                    ToolStripProgressBar2.Value = 20
                    If filename = "portfolio.xml" Or filename = "watchlist.xml" Or filename = "buylist.xml" Then
                        Dim buydatelst As New ArrayList
                        Dim lastdatelst As New ArrayList
                        Dim paidpricelst As New ArrayList
                        Dim lastpricelst As New ArrayList
                        Dim buysymlst As New ArrayList
                        If filename = "portfolio.xml" Then
                            fname = "Portfolio Status"
                        End If
                        If filename = "watchlist.xml" Then
                            fname = "Watchlist Status"
                        End If
                        If filename = "buylist.xml" Then
                            fname = "Buylist Status"
                            If autoscan Then
                                buysymlst.Clear()
                            End If

                        End If
                        _xmlDocument.Load(filename)
                        Dim nodes = _xmlDocument.GetElementsByTagName(database.Item(numbase))
                        For Each node As XmlNode In nodes
                            Dim buystr() As String = node("date").InnerText.Split("/")
                            Dim buydate2 As Date = buystr(2) & "-" & buystr(0) & "-" & buystr(1)
                            ' Buy dates are kept as OA numbers so that days held later comes from
                            ' plain subtraction.
                            buydatelst.Add(buydate2.ToOADate)
                            buysymlst.Add(node("symbol").InnerText)
                            namelist.Add(node("name").InnerText)
                            ' Prices stay as XML text; the late-bound arithmetic in the gain loop
                            ' converts them to numbers.
                            paidpricelst.Add(node("price").InnerText)

                        Next
                        Dim p As Integer = 0
                        ' Every path in this loop must add exactly one item to lastdatelst
                        ' and one to lastpricelst. Item(p) and the loop below pair them with
                        ' buydatelst by position, so a skipped or doubled add shifts every later
                        ' holding onto the wrong price.
                        For Each buysym In buysymlst
                            ' When realdir is set, the intraday files there are tried first and
                            ' the end-of-day files in eoddir serve as fallback or comparison. When
                            ' it is empty, only eoddir is read.
                            If realdir <> "" Then
                                _metaLib.OpenDirectory(realdir, FileAccess.Read)
                                ' A symbol missing from realdir falls back to eoddir alone.
                                ' _metaLib is closed first and a separate MetaLib instance reads
                                ' eoddir.
                                If _metaLib.OpenSecuritySymbol(buysym) = False Then
                                    _metaLib.CloseDirectory()
                                    Dim m_eod As New TradingTools.MetaLib
                                    m_eod.OpenDirectory(eoddir, FileAccess.Read)
                                    If m_eod.OpenSecuritySymbol(buysym) Then
                                        m_eod.SeekForLastRecord()
                                        Dim r_eod As TradingTools.PriceRecord = m_eod.ReadPriceRecord()
                                        ' MLDate is read as a yyyymmdd string: characters 0–3 are
                                        ' the year, 4–5 the month and 6–7 the day, joined with
                                        ' dashes for conversion.
                                        Dim index_eod As String = r_eod.Date.MLDate
                                        Dim myDate_eod() As String = _
                                            {index_eod.Substring(0, 4), _
                                            index_eod.Substring(4, 2), _
                                            index_eod.Substring(6, 2)}
                                        Dim date2_eod = Join(myDate_eod, "-")
                                        Dim date_eod As Date = date2_eod
                                        lastdatelst.Add(date_eod.ToOADate)
                                        Dim daydiff = lastdatelst.Item(p) - buydatelst.Item(p) + 1
                                        ' A daydiff of 1 means the latest record is from the buy
                                        ' day, so that day's open is used as the current price
                                        ' instead of its close.
                                        If daydiff = 1 Then
                                            lastpricelst.Add(r_eod.Open)
                                        Else
                                            lastpricelst.Add(r_eod.Close)
                                        End If
                                    Else
                                        ' With no price file for the symbol, the holding gets its
                                        ' own buy date and paid price, so it plots at 1 day and
                                        ' 0.0% gain.
                                        lastdatelst.Add(buydatelst.Item(p))
                                        lastpricelst.Add(paidpricelst.Item(p))
                                    End If
                                    m_eod.CloseDirectory()
                                Else
                                    _metaLib.SeekForLastRecord()
                                    Dim r As TradingTools.PriceRecord = _metaLib.ReadPriceRecord()
                                    Dim index As String = r.Date.MLDate
                                    Dim myDate() As String = _
                                        {index.Substring(0, 4), _
                                        index.Substring(4, 2), _
                                        index.Substring(6, 2)}
                                    Dim date2 = Join(myDate, "-")
                                    ' Only the date part of the intraday record is kept, so the
                                    ' comparison with end-of-day data below is by whole day.
                                    Dim date_60min As Date = date2
                                    Dim price_60min As Single = r.Close
                                    _metaLib.CloseDirectory()

                                    _metaLib.OpenDirectory(eoddir, FileAccess.Read)
                                    If _metaLib.OpenSecuritySymbol(buysym) Then
                                        _metaLib.SeekForLastRecord()
                                        Dim r_eod As TradingTools.PriceRecord = _metaLib.ReadPriceRecord()
                                        Dim index_eod As String = r_eod.Date.MLDate
                                        Dim myDate_eod() As String = _
                                            {index_eod.Substring(0, 4), _
                                            index_eod.Substring(4, 2), _
                                            index_eod.Substring(6, 2)}
                                        Dim date2_eod = Join(myDate_eod, "-")
                                        Dim date_eod As Date = date2_eod
                                        Dim price_eod As Single = r_eod.Close
                                        _metaLib.CloseDirectory()
                                        ' The newer of the two sources wins. On the same day the
                                        ' intraday record is used and Timer2 is started.
                                        If date_eod.ToOADate > date_60min.ToOADate Then
                                            lastdatelst.Add(date_eod.ToOADate)
                                            Dim daydiff = lastdatelst.Item(p) - buydatelst.Item(p) + 1
                                            If daydiff = 1 Then
                                                lastpricelst.Add(r_eod.Open)
                                            Else
                                                lastpricelst.Add(price_eod)
                                            End If
                                        Else
                                            lastdatelst.Add(date_60min.ToOADate)
                                            Dim daydiff = lastdatelst.Item(p) - buydatelst.Item(p) + 1
                                            If daydiff = 1 Then
                                                lastpricelst.Add(r.Open)
                                            Else
                                                lastpricelst.Add(price_60min)
                                            End If
                                            Timer2.Enabled = True
                                        End If
                                    Else
                                        ' The symbol is in realdir but not eoddir, so the intraday
                                        ' record is used on its own.
                                        _metaLib.CloseDirectory()
                                        lastdatelst.Add(date_60min.ToOADate)
                                        Dim daydiff = lastdatelst.Item(p) - buydatelst.Item(p) + 1
                                        If daydiff = 1 Then
                                            lastpricelst.Add(r.Open)
                                        Else
                                            lastpricelst.Add(price_60min)
                                        End If
                                        Timer2.Enabled = True
                                    End If
                                End If
                            Else
                                Dim m_eod As New TradingTools.MetaLib
                                m_eod.OpenDirectory(eoddir, FileAccess.Read)
                                If m_eod.OpenSecuritySymbol(buysym) Then

                                    m_eod.SeekForLastRecord()
                                    Dim r_eod As TradingTools.PriceRecord = m_eod.ReadPriceRecord()
                                    Dim index_eod As String = r_eod.Date.MLDate
                                    Dim myDate_eod() As String = _
                                        {index_eod.Substring(0, 4), _
                                        index_eod.Substring(4, 2), _
                                        index_eod.Substring(6, 2)}
                                    Dim date2_eod = Join(myDate_eod, "-")
                                    Dim date_eod As Date = date2_eod
                                    lastdatelst.Add(date_eod.ToOADate)
                                    Dim daydiff = lastdatelst.Item(p) - buydatelst.Item(p) + 1

                                    If daydiff = 1 Then
                                        lastpricelst.Add(r_eod.Open)
                                    Else
                                        lastpricelst.Add(r_eod.Close)
                                    End If
                                Else
                                    lastdatelst.Add(buydatelst.Item(p))
                                    lastpricelst.Add(paidpricelst.Item(p))
                                End If
                                m_eod.CloseDirectory()
                            End If
                            p = p + 1

                        Next
                        ' By this point lastdatelst and lastpricelst have one entry per symbol,
                        ' matching the buy lists by position.
                        ToolStripProgressBar2.Value = 70
                        Dim n As Integer = 0
                        Do Until n >= lastdatelst.Count
                            ' Worked example: buy OA 100, last OA 104, paid 20 and last price 19
                            ' give 5 days and (19 - 20) / 20 * 100 = -5.0%.
                            Dim daysval = lastdatelst(n) - buydatelst(n) + 1
                            Dim diffval = Math.Round(((lastpricelst(n) - paidpricelst(n)) / paidpricelst(n)) * 100, 1)
                            dayslist.Add(daysval)
                            sorteddays.Add(daysval)
                            gainlist.Add(diffval)
                            sortedgains.Add(diffval)
                            n = n + 1
                        Loop
                    End If
                    clear()
                    ToolStripProgressBar2.Value = 100
                    ToolStripProgressBar2.Visible = False

                End If
                Dim i2 As Integer = 0
                Do Until i2 >= namelist.Count
                    ' chartdata gets one "name,days,gain%" string per holding, such as
                    ' "name,5,-5%".
                    chartdata.Add(namelist.Item(i2) & "," & dayslist.Item(i2) & "," & gainlist.Item(i2) & "%")
                    i2 = i2 + 1
                Loop

                ' With no holdings, a blank chart with fixed axes is returned. Returning here also
                ' avoids reading sortedgains(0) on an empty list.
                If sorteddays.Count = 0 Then
                    numrecords = 0
                    statusdata = "
                var chart = {
                header: {title: ' '}
                };  

                var axes = {
                xscale: {min: 0, max: 0},
                yscale: {min: -5, max: 5}
                 };  
                "
                    Return statusdata

                End If
                ' Sorting the copies puts the smallest gain at index 0 and the largest days and
                ' gain at the last index.
                sorteddays.Sort()
                sortedgains.Sort()
                Dim ymin
                ' Lower y bound from the smallest gain g. For g above 0 it is -2, or -2g when g is
                ' at most 2 (g = 1.5 gives -3). For g at or below 0 it is g - 3, or 2g when g is
                ' at least -2 (g = -4 gives -7, g = -1 gives -2, g = 0 gives 0).
                If sortedgains(0) > 0 Then
                    ymin = -2
                    If sortedgains(0) <= 2 Then
                        ymin = -sortedgains(0) * 2
                    End If
                Else
                    ymin = sortedgains(0) - 3
                    If sortedgains(0) >= -2 Then
                        ymin = sortedgains(0) * 2
                    End If
                End If

                Dim ymax
                ' Upper y bound from the largest gain G: G + 3 (G = 5 gives 8), or 2G when G is at
                ' most 2 (G = 1 gives 2). A negative result becomes 2 when G is -2 or lower and
                ' 0.2 otherwise, so G = -1 gives 0.2, G = -4 gives 2, and G = 0 stays 0.
                ymax = sortedgains.Item(sortedgains.Count - 1) + 3
                If sortedgains.Item(sortedgains.Count - 1) <= 2 Then
                    ymax = sortedgains.Item(sortedgains.Count - 1) + sortedgains.Item(sortedgains.Count - 1)
                End If
                If ymax < 0 And sortedgains.Item(sortedgains.Count - 1) <= -2 Then
                    ymax = 2
                End If
                If ymax < 0 And sortedgains.Item(sortedgains.Count - 1) > -2 Then
                    ymax = 0.2
                End If

                Dim xmax
                ' The x axis runs 20% past the longest holding, so 10 days gives 12. A longest
                ' holding of 0 days gives 0, which is replaced by 2.
                xmax = sorteddays.Item(sorteddays.Count - 1) + (sorteddays.Item(sorteddays.Count - 1) * 0.2)

                If xmax = 0 Then
                    xmax = 2
                End If
                ' The generated text is JavaScript declaring chart and axes objects, with one
                ' lineN object per holding appended below. Numbers are inserted through the
                ' default string conversion of the values.
                Dim str As String = "
    var chart = {
    header: {title: '" & fname & "'}
     };  

    var axes = {
    xscale: {min: 0, max: " & xmax & "},
    yscale: {min: " & ymin & ", max: " & ymax & "}
     };   
    "

                Dim generator As New Random()
                Dim randArr() As String = {"plum", "red", "green", "violet", "brown", "deepskyblue", "tomato", "lime", "magenta", "gray", "cyan", "pink", "tan", "yellow", "orange", "olive", "teal", "gold", "purple", "lightgreen", "orchid", "khaki", "turquoise", "crimson", "darkcyan", "darkgray", "darkmagenta", "darkorange", "darkred"}

                Dim i3 As Integer = 0
                Do Until i3 >= namelist.Count
                    ' One random colour is drawn per holding and used at both ends of its line, so
                    ' holdings can share a colour and colours change on every rebuild.
                    Dim randpick = randArr(generator.Next(0, 27))
                    Dim str1 As String
                    Dim sname As String = namelist.Item(i3)
                    ' Names longer than 25 characters are cut to their first 24.
                    If sname.Length > 25 Then
                        sname = sname.Substring(0, 24)
                    End If
                    ' Apostrophes are removed because the name sits inside single-quoted
                    ' JavaScript strings. Each line runs from (0, 0) to (days held, percent gain),
                    ' and i3 makes the variable names line0, line1 and so on.
                    str1 = "
    var line" & i3 & " = {
    start: {x: 0, y: 0, color: '" & randpick & "', name: '" & sname.ToString.Replace("'", "") & "'},
    finish: {x: " & dayslist.Item(i3) & ", y: " & gainlist.Item(i3) & ", color: '" & randpick & "', name: '" & sname.ToString.Replace("'", "") & "'}
     }; 
    "
                    str = str & str1
                    i3 = i3 + 1
                Loop
                ' numrecords receives the number of line objects, and statusdata keeps the script
                ' that resize calls return.
                numrecords = i3
                statusdata = str
                Return str
            End If

        Catch ex As Exception

        End Try

    End Function


End Class
