' Loads price bars for one symbol, either from the Yahoo Finance chart service or from a local
' MetaLib directory, into nine parallel module-level lists, then reshapes and trims them and turns
' them into chart data and marker text. Each loader (intraday, download, FetchYahooChart, metaday,
' metadaily) clears every list and refills it; timeperiod can then merge rows into coarser bars,
' and the accessor functions hand out ranges of rows. plotsetup or PlotMetasetup must run before
' PlotYahoo or PlotMetachart, because they trim the rows before the last day that the plot loops
' then draw. create fills the average, EMA and percentage lists that franklin, franklinema and
' findpeaks read, so it runs after loading and before GetJsonString, which emits the bars and
' buy/sell markers as JavaScript array text and records the last values in public fields. Most
' functions swallow exceptions and return Nothing.
Imports System.IO
Imports System.Net
Imports Newtonsoft.Json
Imports System.Xml
Imports XYChartNet
Imports System.Globalization
Module splitchart4
    ' Web prices arrive as text, so the price sorts compare them by value.
    Dim byValue As IComparer = Comparer(Of Object).Create(Function(a, b) CDbl(a).CompareTo(CDbl(b)))
    ''' <summary>
    ''' Holds the last text built by GetJsonString; when Form13.loader is 1 that function returns
    ''' this cached text without rebuilding it.
    ''' </summary>
    Dim data As String
    ''' <summary>
    ''' Symbol of the rows now in the lists. intraday, FetchYahooChart, metaday and metadaily set it
    ''' once the source answers, download sets it before asking, and intraday, metaday and metadaily
    ''' blank it and currentname when the symbol cannot be loaded.
    ''' </summary>
    Public currentsymbol As String
    Public currentname As String
    ''' <summary>
    ''' finaldate, finalclose and previousclose are filled at the end of GetJsonString from the last
    ''' and second-to-last emitted rows; totalrecords is the number of rows it emitted.
    ''' </summary>
    Public finaldate As String
    Public finalclose As String
    Public previousclose As String
    Public totalrecords As Integer
    ''' <summary>
    ''' JavaScript array declarations built by GetJsonString: marker codes 3, 4 and 5 go to
    ''' tradedata, codes 1 and 2 to supportdata.
    ''' </summary>
    Public tradedata As String
    Public supportdata As String
    ''' <summary>
    ''' Parsed from the date text of the latest buy (code 1 or 3) and sell (code 2 or 5) marker that
    ''' GetJsonString meets.
    ''' </summary>
    Public lastbuytime As DateTime
    Public lastselltime As DateTime
    ''' <summary>
    ''' create fills these four lists; each is padded at its start with 1.79E+308 so that index i
    ''' lines up with row i of the price lists.
    ''' </summary>
    Dim wmalist As New ArrayList
    Dim wmaema As New ArrayList
    Dim frankema As New ArrayList
    Dim frankarray As New ArrayList
    ''' <summary>
    ''' When each source field has one value per bar, index i in every one of the nine lists
    ''' describes the same bar. Dates are kept as "yyyy-MM-dd" text, d3 dates as "dd-MM-yyyy" text
    ''' and times as "HHmmss" text.
    ''' </summary>
    Private dateList As New ArrayList
    Private d3dateList As New ArrayList
    Private timeList As New ArrayList
    Private openList As New ArrayList
    Private highList As New ArrayList
    Private lowList As New ArrayList
    Private closeList As New ArrayList
    Private volList As New ArrayList
    ''' <summary>
    ''' Holds the same closes as closeList, but plotsetup and PlotMetasetup sort it by value, after
    ''' which it is no longer in time order; countlist reads its length as the row count.
    ''' </summary>
    Public endList As New ArrayList


    ''' <summary>
    ''' Loads intraday bars for stock at the given bar size and returns the HTTP status: 200 after a
    ''' parse, another status when the answer is not 200, 0 for an empty symbol, and Nothing if
    ''' anything throws, including a failed retry.
    ''' </summary>
    Public Function intraday(stock As String, name As String, Optional interval As String = "1m") As Object
        Dim period As String
        Dim filetext As String = ""
        Dim dataStream As StreamReader
        Dim request As HttpWebRequest
        Dim response As HttpWebResponse
        Dim status As Integer = 0
        Try
            If stock = "" Then
                Return 0
            End If
            ' All nine lists are cleared before the request, so a failed load leaves them empty.
            dateList.Clear()
            d3dateList.Clear()
            timeList.Clear()
            openList.Clear()
            highList.Clear()
            lowList.Clear()
            closeList.Clear()
            volList.Clear()
            endList.Clear()
            ' Smaller bars ask for a shorter range; an interval outside these five leaves period
            ' unset, so the range value in the query is sent empty.
            If interval = "1m" Then
                period = "3d"
            ElseIf interval = "2m" Then
                period = "5d"
            ElseIf interval = "5m" Then
                period = "6d"
            ElseIf interval = "15m" Then
                period = "1mo"
            ElseIf interval = "60m" Then
                period = "3mo"
            End If

            ' The primary request asks by range; the browser-style headers, the shared cookiejar
            ' and a 25-second timeout are set the same way on the retry.
            request = DirectCast(WebRequest.Create("https://query1.finance.yahoo.com/v8/finance/chart/" & stock & "?region=US&lang=en-US&includePrePost=false&interval=" & interval & "&useYfid=true&range=" & period & "&corsDomain=finance.yahoo.com&.tsrc=finance"), HttpWebRequest)
            request.CookieContainer = cookiejar
            request.UserAgent = "Mozilla/5.0 (Windows NT 5.1; rv:2.0.1) Gecko/20100101 Firefox/4.0.1"
            request.Accept = "*/*"
            request.Referer = "https://finance.yahoo.com/chart/" & stock & "?ltr=1"
            request.Proxy = Nothing
            request.Timeout = 25000
            Try
                ' GetResponse raises for error statuses and timeouts, so those reach the catch
                ' below rather than the status test.
                response = DirectCast(request.GetResponse(), HttpWebResponse)
            Catch ex As Exception
                ' The fallback first calls equity_backfill with a 3d range at 1m, then asks the
                ' second host for the explicit span dtstart to dtend at the requested interval; if
                ' that request throws too, the outer catch returns Nothing.
                request.Abort()
                equity_backfill(stock, "3d", "1m")
                Dim period1 = dtstart
                Dim period2 = dtend
                request = DirectCast(WebRequest.Create("https://query2.finance.yahoo.com/v8/finance/chart/" & stock & "?formatted=true&crumb=CRUMB_PLACEHOLDER&lang=en-US&region=US&period1=" & period1 & "&period2=" & period2 & "&interval=" & interval & "&events=div%7Csplit&corsDomain=finance.yahoo.com"), HttpWebRequest)
                request.CookieContainer = cookiejar
                request.UserAgent = "Mozilla/5.0 (Windows NT 5.1; rv:2.0.1) Gecko/20100101 Firefox/4.0.1"
                request.Accept = "*/*"
                request.Referer = "https://finance.yahoo.com/chart/" & stock & "?ltr=1"
                request.Proxy = Nothing
                request.Timeout = 25000
                response = DirectCast(request.GetResponse(), HttpWebResponse)
            End Try
            ' Only a status of exactly 200 is parsed; any other status blanks the symbol and name
            ' and is returned as is, and 0 is returned when there is no response.
            If Not response Is Nothing Then status = response.StatusCode
            If status = 200 Then
                currentsymbol = stock
                currentname = name.Replace("'", "")
                dataStream = New StreamReader(response.GetResponseStream)
                ' Lines are joined without separators, which leaves the JSON text whole for the
                ' parser.
                Dim lineIn = dataStream.ReadLine()
                Do Until lineIn Is Nothing
                    filetext = filetext & lineIn
                    lineIn = dataStream.ReadLine
                Loop
                ' Converting the JSON to XML under a root named result lets GetElementsByTagName
                ' collect every close, open, high, low, volume and timestamp value in document
                ' order, each array item becoming its own element.
                Dim hi As XmlDocument = JsonConvert.DeserializeXmlNode(filetext, "result")
                Dim closing = hi.GetElementsByTagName("close")
                For Each node As XmlNode In closing
                    ' An empty close repeats the previous close so every list keeps one entry per
                    ' timestamp. An empty first close takes the first close that follows.
                    If Not node.InnerText Is "" Then
                        closeList.Add(node.InnerText)
                        endList.Add(node.InnerText)
                    Else
                        closeList.Add(If(closeList.Count > 0, closeList(closeList.Count - 1), closing.Cast(Of XmlNode).First(Function(n) n.InnerText <> "").InnerText))
                        endList.Add(closeList(closeList.Count - 1))
                    End If
                Next
                ' Opens, highs and lows are read after the closes because a missing one takes
                ' closeList(openList.Count), the close of the same row: for the third open, Count
                ' is 2, so row 2's close is used.
                Dim open = hi.GetElementsByTagName("open")
                For Each node As XmlNode In open
                    If IsNumeric(node.InnerText) Then
                        openList.Add(node.InnerText)
                    Else
                        openList.Add(closeList(openList.Count))
                    End If
                Next
                Dim high = hi.GetElementsByTagName("high")
                For Each node As XmlNode In high
                    If IsNumeric(node.InnerText) Then
                        highList.Add(node.InnerText)
                    Else
                        highList.Add(closeList(highList.Count))
                    End If
                Next
                Dim low = hi.GetElementsByTagName("low")
                For Each node As XmlNode In low
                    If IsNumeric(node.InnerText) Then
                        lowList.Add(node.InnerText)
                    Else
                        lowList.Add(closeList(lowList.Count))
                    End If
                Next
                ' An empty volume becomes the integer 0, so the sums in timeperiod still add.
                Dim vol = hi.GetElementsByTagName("volume")
                For Each node As XmlNode In vol
                    If node.InnerText <> "" Then
                        volList.Add(node.InnerText)
                    Else
                        volList.Add(0)
                    End If
                Next
                ' Timestamps are Unix seconds turned into local time and zero-padded: a bar at
                ' 9:05:00 gives time "090500", date "yyyy-MM-dd" and d3 date "dd-MM-yyyy".
                Dim unix = hi.GetElementsByTagName("timestamp")
                For Each node As XmlNode In unix
                    Dim hu As Date = UnixTimestampToDateTime(node.InnerText).ToLocalTime()
                    Dim mo = CStr(hu.Month)
                    Dim da = CStr(hu.Day)
                    Dim yr = CStr(hu.Year)
                    Dim hh = CStr(hu.Hour)
                    Dim mi = CStr(hu.Minute)
                    Dim ss = CStr(hu.Second)
                    If mo.Length = 1 Then mo = mo.Insert(0, "0")
                    If da.Length = 1 Then da = da.Insert(0, "0")
                    If hh.Length = 1 Then hh = hh.Insert(0, "0")
                    If mi.Length = 1 Then mi = mi.Insert(0, "0")
                    If ss.Length = 1 Then ss = ss.Insert(0, "0")
                    Dim dateStr = yr & "-" & mo & "-" & da
                    Dim d3dateStr = da & "-" & mo & "-" & yr
                    Dim timeStr = hh & mi & ss
                    dateList.Add(dateStr)
                    d3dateList.Add(d3dateStr)
                    timeList.Add(timeStr)
                Next
            Else
                currentsymbol = ""
                currentname = ""
            End If
            ' Abort releases the connection once the body has been read.
            request.Abort()
            Return status
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Loads intraday records for stock from the MetaLib directory realdir, keeping those from the
    ''' last record's date and the four calendar days before it. Returns 200 after loading, 0 for an
    ''' empty or unknown symbol, 100 when a record read near the start shares the last record's date
    ''' and fewer than 120 records exist, and Nothing on any exception.
    ''' </summary>
    Public Function metaday(stock As String, name As String, realdir As String) As Object
        Dim dbLib As New TradingTools.MetaLib()
        Try
            If stock = "" Then
                Return 0
            End If
            dateList.Clear()
            d3dateList.Clear()
            timeList.Clear()
            openList.Clear()
            highList.Clear()
            lowList.Clear()
            closeList.Clear()
            volList.Clear()
            endList.Clear()
            ' The directory is opened read-only; the unknown-symbol path closes it again before
            ' returning.
            dbLib.OpenDirectory(realdir, IO.FileAccess.Read)
            If Not dbLib.OpenSecuritySymbol(stock) Then
                currentsymbol = ""
                currentname = ""
                dbLib.CloseDirectory()
                Return 0
            Else
                currentsymbol = stock
                currentname = name
                ' The last record is read first so its date can bound the window below. MLDate is
                ' cut at offsets 0, 4 and 6 into year, month and day and rejoined with dashes for
                ' CDate.
                dbLib.SeekForLastRecord()
                Dim priceRecord As TradingTools.PriceRecord
                priceRecord = dbLib.ReadPriceRecord()
                Dim ed = priceRecord.Date.MLDate
                Dim ss As String() = {ed.Substring(0, 4), ed.Substring(4, 2), ed.Substring(6, 2)}
                Dim lastdate As Date = CDate(Join(ss, "-"))
                ' PriceRecordsLeft read right after seeking to the first record gives the total
                ' record count.
                dbLib.SeekForFirstRecord()
                Dim lefts = dbLib.PriceRecordsLeft
                ' A record near the start is read so its date can be compared with the last one;
                ' the 100 return happens before any row is added.
                dbLib.Seek(1)
                Dim tmp = dbLib.ReadPriceRecord
                Dim first = tmp.Date.MLDate
                If first = ed And lefts < 120 Then
                    Return 100
                End If
                dbLib.Seek(-1)
                While dbLib.PriceRecordsLeft > 0
                    Dim rec As TradingTools.PriceRecord = dbLib.ReadPriceRecord()
                    Dim ms = rec.Date.MLDate
                    Dim datstr As String() = {ms.Substring(0, 4), ms.Substring(4, 2), ms.Substring(6, 2)}
                    Dim fr As Date = CDate(Join(datstr, "-"))
                    Dim d3dateStr = ms.Substring(6, 2) & "-" & ms.Substring(4, 2) & "-" & ms.Substring(0, 4)
                    Dim dateStr = Join(datstr, "-")
                    ' The text of rec.Time is padded from five digits to six, so 93000 becomes
                    ' "093000" and substrings at offsets 0, 2 and 4 stay valid.
                    Dim timeStr = CStr(rec.Time)
                    If timeStr.Length = 5 Then
                        timeStr = timeStr.Insert(0, "0")
                    End If
                    ' Comparing OLE date numbers keeps records newer than five days before the
                    ' last date: with the last date at 45000, a record at 44996 is kept and one at
                    ' 44995 is not.
                    If fr.ToOADate() > lastdate.ToOADate - 5 Then
                        dateList.Add(dateStr)
                        d3dateList.Add(d3dateStr)
                        timeList.Add(timeStr)
                        openList.Add(rec.[Open])
                        closeList.Add(rec.[Close])
                        highList.Add(rec.High)
                        lowList.Add(rec.Low)
                        endList.Add(rec.Close)
                        volList.Add(rec.Volume)
                    End If
                End While
                dbLib.CloseDirectory()
                Return 200
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Loads daily records for stock from the MetaLib directory eoddir. Returns 200 after loading,
    ''' 0 for an empty or unknown symbol, 100 when fewer than 120 records exist, and Nothing on any
    ''' exception.
    ''' </summary>
    Public Function metadaily(stock As String, name As String, eoddir As String) As Object
        Dim dbLib As New TradingTools.MetaLib()
        Try
            If stock = "" Then
                Return 0
            End If
            dateList.Clear()
            d3dateList.Clear()
            timeList.Clear()
            openList.Clear()
            highList.Clear()
            lowList.Clear()
            closeList.Clear()
            volList.Clear()
            endList.Clear()
            dbLib.OpenDirectory(eoddir, IO.FileAccess.Read)
            If Not dbLib.OpenSecuritySymbol(stock) Then
                currentsymbol = ""
                currentname = ""
                dbLib.CloseDirectory()
                Return 0
            Else
                currentsymbol = stock
                currentname = name
                dbLib.SeekForFirstRecord()
                If dbLib.PriceRecordsLeft < 120 Then
                    Return 100
                End If
                ' With more than 1200 records, Seek is given the surplus over 1200, which is 300
                ' for a file of 1500 records.
                If dbLib.PriceRecordsLeft > 1200 Then
                    dbLib.Seek(dbLib.PriceRecordsLeft - 1200)
                End If
                While dbLib.PriceRecordsLeft > 0
                    Dim rec As TradingTools.PriceRecord = dbLib.ReadPriceRecord()
                    Dim ms = rec.Date.MLDate
                    Dim datstr As String() = {ms.Substring(0, 4), ms.Substring(4, 2), ms.Substring(6, 2)}
                    Dim fr As Date = CDate(Join(datstr, "-"))
                    Dim d3dateStr = ms.Substring(6, 2) & "-" & ms.Substring(4, 2) & "-" & ms.Substring(0, 4)
                    Dim dateStr = Join(datstr, "-")
                    ' Daily records carry no time of day, so each gets "091500", which keeps the
                    ' time parsing in PlotMetachart, d3datelists and datetimelists working.
                    Dim timeStr = "091500"
                    dateList.Add(dateStr)
                    d3dateList.Add(d3dateStr)
                    timeList.Add(timeStr)
                    openList.Add(rec.[Open])
                    closeList.Add(rec.[Close])
                    highList.Add(rec.High)
                    lowList.Add(rec.Low)
                    endList.Add(rec.Close)
                    volList.Add(rec.Volume)
                End While
                dbLib.CloseDirectory()
                Return 200
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Returns the number of rows, taken from endList; several functions use it as the row count,
    ''' so it reflects any trimming plotsetup has done.
    ''' </summary>
    Public Function countlist() As Object
        Dim recordcount As Integer = endList.Count
        Try
            Return recordcount
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Prepares Form1's chart for an intraday line of closes: styles the control, sets a manual
    ''' time axis for the last trading day, drops every row before that day from four of the lists,
    ''' and sets the value range from the remaining closes. Must run before PlotYahoo, which draws
    ''' from the trimmed lists.
    ''' </summary>
    Public Function plotsetup() As Object
        Dim fonttitle As New Font("Arial", 16, FontStyle.Bold Or FontStyle.Italic)
        Try
            ' findLastday is called before any trimming, so its count refers to the untrimmed
            ' rows.
            Dim dayminute = findLastday()
            Form1.XyChartNETCtl4.ClearChartData()
            With Form1.XyChartNETCtl4
                .LogEvent.DisplayErrorMsg = False 'suppress chart error messages
                .Title.Font = fonttitle
                .Title.Color = System.Drawing.Color.Blue
                .ZoomWindowColor = System.Drawing.Color.Yellow
                .Gradient.GradientOption = XYChartNETCtl.GradientOptions.LeftRight
                .Gradient.StartColor = System.Drawing.Color.White
                .Gradient.EndColor = System.Drawing.Color.White
                .Gradient.Orientation = XYChartNETCtl.OrientationOptions.Horizontal
                .Plot.Transparent = True
                .Plot.Border.LineOption = XYChartNet.XYChartNETCtl.LineOptions.None
                .Toolbar.Visible = True
                .Toolbar.BackColor = System.Drawing.Color.LightGray
                .Toolbar.Dock = XYChartNet.XYChartNETCtl.PositionOptions.Top
                .Legend.Visible = True
                .Legend.BorderVisible = False
                .Legend.YScaleVisible = False
                .Crosshairs.YCoordInLegend = True 'coord no longer on each xscale label
                .Crosshairs.Color = System.Drawing.Color.Lime
                .Crosshairs.Width = XYChartNETCtl.WidthOptions.Two
                .Crosshairs.CoordsBackcolor = System.Drawing.Color.Lime
                .Crosshairs.HorizontalVisible = True
                .Crosshairs.VerticalVisible = True
                With .XAxis(0).Grid
                    .LineOption = XYChartNETCtl.LineOptions.Solid
                    .LineColor = System.Drawing.Color.Green
                End With
                With .YAxis(0).Grid
                    .LineOption = XYChartNETCtl.LineOptions.Solid
                    .LineColor = System.Drawing.Color.Green
                End With
                With .Profile(0)
                    .XScale = 0
                    .YScale = 0
                    .LineOption = XYChartNETCtl.LineOptions.Solid
                    .LineWidth = XYChartNETCtl.WidthOptions.Three
                    .LineStyle = XYChartNETCtl.StyleOptions.Solid
                    .MarkerOption = XYChartNETCtl.LineOptions.None
                    .LineColor = System.Drawing.Color.Blue
                    .Label = " "
                End With
                With .XAxis(0).Scale
                    .DateTimeFormat = "h:mm"
                    .ScaleMode = XYChartNETCtl.ScaleModes.Manual
                    ' The axis starts at 9:00 on the last row's date and normally spans 23700
                    ' seconds, ending at 15:35.
                    Dim lastdatestr As String = dateList(dateList.Count - 1)
                    Dim sessionstart = DateTimeToUnixTimestamp(New Date(CInt(lastdatestr.Substring(0, 4)), CInt(lastdatestr.Substring(5, 2)), CInt(lastdatestr.Substring(8, 2)), 9, 0, 0).ToString)
                    Dim diff = 23700
                    Dim lasttimestr As String = timeList(timeList.Count - 1)
                    Dim lastbartime = DateTimeToUnixTimestamp(New Date(CInt(lastdatestr.Substring(0, 4)), CInt(lastdatestr.Substring(5, 2)), CInt(lastdatestr.Substring(8, 2)), CInt(lasttimestr.Substring(0, 2)), CInt(lasttimestr.Substring(2, 2)), CInt(lasttimestr.Substring(4, 2))).ToString)
                    ' A last bar past that end widens the span to the bar plus 1000 seconds: a bar
                    ' at 16:00 is 25200 seconds in, so diff becomes 26200 and the axis ends at
                    ' 16:16:40.
                    If lastbartime - sessionstart > diff Then
                        diff = lastbartime - sessionstart + 1000
                    End If
                    .ScaleManualMin = (UnixTimestampToDateTime(sessionstart)).ToOADate()
                    .ScaleManualMax = (UnixTimestampToDateTime(sessionstart + diff)).ToOADate()
                    .Label = "Intraday [" & UnixTimestampToDateTime(lastbartime) & "]"
                End With
                With .YAxis(0).Scale
                    .Visible = True
                    .LabelVertical = "Closing Value"
                    .LabelColor = System.Drawing.Color.Black
                    .TicksColor = System.Drawing.Color.Black
                    .ScaleMode = XYChartNETCtl.ScaleModes.Manual
                    ' Only endList, dateList, timeList and closeList are trimmed; the open, high,
                    ' low, volume and d3 lists keep their earlier rows, so their indexes no longer
                    ' match these four afterwards.
                    endList.RemoveRange(0, dayminute)
                    dateList.RemoveRange(0, dayminute)
                    timeList.RemoveRange(0, dayminute)
                    closeList.RemoveRange(0, dayminute)
                    ' Sorting puts the lowest close first and the highest last for the manual
                    ' value range; from here endList is in value order, not time order.
                    endList.Sort(byValue)
                    .ScaleManualMax = endList(endList.Count - 1)
                    .ScaleManualMin = endList(0)
                End With
                .NumProfiles = 1
                .Profile(0).NumSamples = endList.Count - 1
                .XAxis(0).Scale.FormatStyle = XYChartNETCtl.FormatStyles.DateTime
                .Title.Label = currentname
            End With
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Returns how many leading rows to drop: the rows before the last date. Days of 390, 390 and
    ''' 50 rows last change date after row 779, giving 780, which leaves the last 50. With no date
    ''' change it returns 0 and nothing is dropped.
    ''' </summary>
    Public Function findLastday()
        Dim count As Integer = 0
        Dim actual As Integer = 0
        Dim tmpValue = countlist() - 1 ' -1 keeps the last data point since you will always have an open and close
        Try
            While count < tmpValue ' cycle through each data point
                If CDate(dateList.Item(count)).ToOADate < CDate(dateList(count + 1)).ToOADate Then ' checks to see if the data is from 1 day to the next
                    actual = count + 1 ' sets the actual value for use when trimming data above.
                End If
                count += 1
            End While
            Return actual
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Sends the closes to Form1's chart as (OLE date, close) pairs, one per row, and redraws it.
    ''' It reads dateList, timeList and closeList by the same index, so it runs after plotsetup has
    ''' trimmed all three alike.
    ''' </summary>
    Public Function PlotYahoo()
        Dim indexdate As Integer = 0
        Dim indexplot As Integer = 0
        Try
            ' VB array bounds are upper bounds, so this array has countlist() + 1 rows and the
            ' last one stays at zero.
            Dim pricearray(countlist(), 1) As Double 'rows are defined as 0 to index 'm+numberadd' for count of records.
            While indexdate < countlist()
                Dim currentdate As String = dateList(indexdate)
                Dim currenttime As String = timeList(indexdate)
                ' Times are rebuilt as " HH:mm:ss": "93000" becomes "093000", then " 09:30:00", so
                ' CDate can parse the date and time joined together.
                If currenttime.Length = 5 Then
                    currenttime = currenttime.Insert(0, "0")
                End If
                currenttime = currenttime.Insert(2, ":")
                currenttime = currenttime.Insert(5, ":")
                currenttime = currenttime.Insert(0, " ")
                Dim datestring As Date = CDate(currentdate & currenttime)
                Dim datedouble = datestring.ToOADate()
                pricearray(indexplot, 0) = datedouble
                pricearray(indexplot, 1) = closeList(indexdate)
                indexdate += 1
                indexplot += 1
            End While
            Form1.XyChartNETCtl4.ChartData = pricearray
            Form1.XyChartNETCtl4.Refresh()
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Prepares Form4's chart the same way plotsetup prepares Form1's, trimming the same four
    ''' lists, and must run before PlotMetachart.
    ''' </summary>
    Public Function PlotMetasetup() As Object
        Dim fonttitle As New Font("Arial", 16, FontStyle.Bold Or FontStyle.Italic)
        Try
            Dim dayminute = findLastday()
            Form4.XyChartNETCtl4.ClearChartData()
            With Form4.XyChartNETCtl4
                .LogEvent.DisplayErrorMsg = False 'suppress chart error messages
                .Title.Font = fonttitle
                .Title.Color = System.Drawing.Color.Blue
                .ZoomWindowColor = System.Drawing.Color.Yellow
                .Gradient.GradientOption = XYChartNETCtl.GradientOptions.LeftRight
                .Gradient.StartColor = System.Drawing.Color.White
                .Gradient.EndColor = System.Drawing.Color.White
                .Gradient.Orientation = XYChartNETCtl.OrientationOptions.Horizontal
                .Plot.Transparent = True
                .Plot.Border.LineOption = XYChartNet.XYChartNETCtl.LineOptions.None
                .Toolbar.Visible = True
                .Toolbar.BackColor = System.Drawing.Color.LightGray
                .Toolbar.Dock = XYChartNet.XYChartNETCtl.PositionOptions.Top
                .Legend.Visible = True
                .Legend.BorderVisible = False
                .Legend.YScaleVisible = False
                .Crosshairs.YCoordInLegend = True 'coord no longer on each xscale label
                .Crosshairs.Color = System.Drawing.Color.Lime
                .Crosshairs.Width = XYChartNETCtl.WidthOptions.Two
                .Crosshairs.CoordsBackcolor = System.Drawing.Color.Lime
                .Crosshairs.HorizontalVisible = True
                .Crosshairs.VerticalVisible = True
                With .XAxis(0).Grid
                    .LineOption = XYChartNETCtl.LineOptions.Solid
                    .LineColor = System.Drawing.Color.Green
                End With
                With .YAxis(0).Grid
                    .LineOption = XYChartNETCtl.LineOptions.Solid
                    .LineColor = System.Drawing.Color.Green
                End With
                With .Profile(0)
                    .XScale = 0
                    .YScale = 0
                    .LineOption = XYChartNETCtl.LineOptions.Solid
                    .LineWidth = XYChartNETCtl.WidthOptions.Three
                    .LineStyle = XYChartNETCtl.StyleOptions.Solid
                    .MarkerOption = XYChartNETCtl.LineOptions.None
                    .LineColor = System.Drawing.Color.Blue
                    .Label = " "
                End With
                With .XAxis(0).Scale
                    .DateTimeFormat = "h:mm"
                    .ScaleMode = XYChartNETCtl.ScaleModes.Manual
                    Dim lastdatestr As String = dateList(dateList.Count - 1)
                    Dim sessionstart = DateTimeToUnixTimestamp(New Date(CInt(lastdatestr.Substring(0, 4)), CInt(lastdatestr.Substring(5, 2)), CInt(lastdatestr.Substring(8, 2)), 9, 0, 0).ToString)
                    Dim diff = 23700
                    Dim lasttimestr As String = timeList(timeList.Count - 1)
                    Dim lastbartime = DateTimeToUnixTimestamp(New Date(CInt(lastdatestr.Substring(0, 4)), CInt(lastdatestr.Substring(5, 2)), CInt(lastdatestr.Substring(8, 2)), CInt(lasttimestr.Substring(0, 2)), CInt(lasttimestr.Substring(2, 2)), CInt(lasttimestr.Substring(4, 2))).ToString)
                    If lastbartime - sessionstart > diff Then
                        diff = lastbartime - sessionstart + 1000
                    End If
                    .ScaleManualMin = (UnixTimestampToDateTime(sessionstart)).ToOADate()
                    .ScaleManualMax = (UnixTimestampToDateTime(sessionstart + diff)).ToOADate()
                    .Label = "Intraday [" & UnixTimestampToDateTime(lastbartime) & "]"
                End With
                With .YAxis(0).Scale
                    .Visible = True
                    .LabelVertical = "Closing Value"
                    .LabelColor = System.Drawing.Color.Black
                    .TicksColor = System.Drawing.Color.Black
                    .ScaleMode = XYChartNETCtl.ScaleModes.Manual
                    endList.RemoveRange(0, dayminute)
                    dateList.RemoveRange(0, dayminute)
                    timeList.RemoveRange(0, dayminute)
                    closeList.RemoveRange(0, dayminute)
                    ' Unlike plotsetup, this sort uses the default comparer rather than byValue.
                    endList.Sort()
                    .ScaleManualMax = endList(endList.Count - 1)
                    .ScaleManualMin = endList(0)
                End With
                .NumProfiles = 1
                .Profile(0).NumSamples = endList.Count - 1
                .XAxis(0).Scale.FormatStyle = XYChartNETCtl.FormatStyles.DateTime
                .Title.Label = currentname
            End With
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Sends the rows to Form4's chart as (OLE date, close) pairs the same way PlotYahoo does for
    ''' Form1; it runs after PlotMetasetup.
    ''' </summary>
    Public Function PlotMetachart()
        Dim indexdate As Integer = 0
        Dim indexplot As Integer = 0
        Try
            Dim pricearray(countlist(), 1) As Double 'rows are defined as 0 to index 'm+numberadd' for count of records.
            While indexdate < countlist()
                Dim currentdate As String = dateList(indexdate)
                Dim currenttime As String = timeList(indexdate)
                If currenttime.Length = 5 Then
                    currenttime = currenttime.Insert(0, "0")
                End If
                currenttime = currenttime.Insert(2, ":")
                currenttime = currenttime.Insert(5, ":")
                currenttime = currenttime.Insert(0, " ")
                Dim datestring As Date = CDate(currentdate & currenttime)
                Dim datedouble = datestring.ToOADate()
                pricearray(indexplot, 0) = datedouble
                pricearray(indexplot, 1) = closeList(indexdate)
                indexdate += 1
                indexplot += 1
            End While
            Form4.XyChartNETCtl4.ChartData = pricearray
            Form4.XyChartNETCtl4.Refresh()
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Loads two years of daily closes for stock from the spark endpoint. Returns 200 on success,
    ''' 500 when the answer is not 200 or fewer than 10 closes were parsed, and 501 when anything
    ''' throws, including an error status raised by GetResponse.
    ''' </summary>
    Public Function download(stock As String, name As String) As Object
        Dim status As Integer = 0
        Dim filetext As String = ""
        Try
            dateList.Clear()
            d3dateList.Clear()
            timeList.Clear()
            openList.Clear()
            highList.Clear()
            lowList.Clear()
            closeList.Clear()
            volList.Clear()
            endList.Clear()
            ' Unlike intraday, the symbol and name are recorded before the request, so they stay
            ' set even when the load fails.
            currentsymbol = stock
            currentname = name
            Dim request As HttpWebRequest
            request = DirectCast(WebRequest.Create("https://partner-query.finance.yahoo.com/v7/finance/spark?symbols=" & stock & "&range=2y&interval=1d&indicators=close&includeTimestamps=false&includePrePost=false&corsDomain=finance.yahoo.com"), HttpWebRequest)
            request.CookieContainer = cookiejar
            request.UserAgent = "Mozilla/5.0 (Windows NT 5.1; rv:2.0.1) Gecko/20100101 Firefox/4.0.1"
            request.Accept = "*/*"
            request.Referer = "https://finance.yahoo.com/quote/" & stock & "/history?p=" & stock
            request.Proxy = Nothing
            request.Timeout = 20000
            Dim response As HttpWebResponse = DirectCast(request.GetResponse(), HttpWebResponse)
            If Not response Is Nothing Then status = response.StatusCode
            If status = 200 Then
                Dim dataStream As New StreamReader(response.GetResponseStream)
                Dim lineIn = dataStream.ReadLine()
                Do Until lineIn Is Nothing
                    filetext = filetext & lineIn
                    lineIn = dataStream.ReadLine
                Loop
                Dim hi As XmlDocument = JsonConvert.DeserializeXmlNode(filetext, "result")
                Dim closing = hi.GetElementsByTagName("close")
                For Each node As XmlNode In closing
                    If Not node.InnerText Is "" Then
                        closeList.Add(node.InnerText)
                        endList.Add(node.InnerText)
                    Else
                        closeList.Add(If(closeList.Count > 0, closeList(closeList.Count - 1), closing.Cast(Of XmlNode).First(Function(n) n.InnerText <> "").InnerText))
                        endList.Add(closeList(closeList.Count - 1))
                    End If
                Next
                ' Open, high and low come from the unadjopen, unadjhigh and unadjlow elements; if
                ' the answer has none, those lists stay empty while the close list fills.
                Dim open = hi.GetElementsByTagName("unadjopen")
                For Each node As XmlNode In open
                    If IsNumeric(node.InnerText) Then
                        openList.Add(node.InnerText)
                    Else
                        openList.Add(closeList(openList.Count))
                    End If
                Next
                Dim high = hi.GetElementsByTagName("unadjhigh")
                For Each node As XmlNode In high
                    If IsNumeric(node.InnerText) Then
                        highList.Add(node.InnerText)
                    Else
                        highList.Add(closeList(highList.Count))
                    End If
                Next
                Dim low = hi.GetElementsByTagName("unadjlow")
                For Each node As XmlNode In low
                    If IsNumeric(node.InnerText) Then
                        lowList.Add(node.InnerText)
                    Else
                        lowList.Add(closeList(lowList.Count))
                    End If
                Next
                ' Each timestamp adds its dates, a constant time of "091500" and a volume of 0.
                Dim unix = hi.GetElementsByTagName("timestamp")
                For Each node As XmlNode In unix
                    Dim hu As Date = UnixTimestampToDateTime(node.InnerText).ToLocalTime()
                    Dim mo = CStr(hu.Month)
                    Dim da = CStr(hu.Day)
                    Dim yr = CStr(hu.Year)
                    Dim hh = CStr(hu.Hour)
                    Dim mi = CStr(hu.Minute)
                    Dim ss = CStr(hu.Second)
                    If mo.Length = 1 Then mo = mo.Insert(0, "0")
                    If da.Length = 1 Then da = da.Insert(0, "0")
                    If hh.Length = 1 Then hh = hh.Insert(0, "0")
                    If mi.Length = 1 Then mi = mi.Insert(0, "0")
                    If ss.Length = 1 Then ss = ss.Insert(0, "0")
                    Dim dateStr = yr & "-" & mo & "-" & da
                    Dim d3dateStr = da & "-" & mo & "-" & yr
                    Dim timeStr = hh & mi & ss
                    dateList.Add(dateStr)
                    d3dateList.Add(d3dateStr)
                    timeList.Add("091500")
                    volList.Add(0)
                Next
            Else
                status = 500
            End If
            request.Abort()
            ' Fewer than 10 closes count as a failed load even after a 200 answer; the lists keep
            ' whatever was parsed.
            If closeList.Count < 10 Then
                status = 500
            End If
            Return status
        Catch ex As Exception
            Return 501
        End Try
    End Function

    ''' <summary>
    ''' Loads bars of a day or longer for stock over a look-back set by timeinterval and
    ''' ichart.period; the interval argument picks the bar size and any value outside the mapped
    ''' ones keeps daily bars. Returns 200 after parsing, 500 for a non-200 answer and 501 when
    ''' anything throws. startdate and enddate are overwritten and used only by the fallback
    ''' request.
    ''' </summary>
    Public Function FetchYahooChart(stock As String, name As String, Optional interval As Integer = 1, Optional startdate As Integer = 0, Optional enddate As Integer = 0) As Object
        Dim filetext As String = ""
        Dim dataStream As StreamReader
        Dim request As HttpWebRequest
        Dim response As HttpWebResponse
        Dim status As Integer = 0
        Dim todaydate As Date = DateTime.Today
        Dim today = todaydate.ToOADate
        Dim period As String = "1d"
        If interval = 2 Then
            period = "5d"
        ElseIf interval = 5 Then
            period = "1wk"
        ElseIf interval = 20 Then
            period = "1mo"
        ElseIf interval = 60 Then
            period = "3mo"
        End If
        ' The look-back in days is timeinterval times ichart.period plus 74; the primary request
        ' rounds it to whole years: 400 days gives 1y, 730 gives 2y, and under 183 days gives 0y.
        Dim dayadd As Integer = (timeinterval * ichart.period) + 75 - 1
        Dim dateneeded = today - dayadd
        Dim dateinput = DateTime.FromOADate(dateneeded)
        Dim yr1 = dateinput.Year
        Dim mo1 = dateinput.Month
        Dim da1 = dateinput.Day
        Dim yr2 = todaydate.Year
        Dim mo2 = todaydate.Month
        Dim da2 = todaydate.Day
        Dim yeardif As Integer = CInt(Math.Round(dayadd / 365, 0))
        ' The fallback span runs from 01:00 on the first needed day to 22:00 today, as Unix
        ' seconds.
        startdate = DateTimeToUnixTimestamp(New Date(yr1, mo1, da1, 1, 0, 0).ToString)
        enddate = DateTimeToUnixTimestamp(New Date(yr2, mo2, da2, 22, 0, 0).ToString)
        dateList.Clear()
        d3dateList.Clear()
        timeList.Clear()
        openList.Clear()
        highList.Clear()
        lowList.Clear()
        closeList.Clear()
        volList.Clear()
        endList.Clear()

        Try
            ' Here period is passed as the bar interval, not as the range.
            request = DirectCast(WebRequest.Create("https://query1.finance.yahoo.com/v8/finance/chart/" & stock & "?region=US&lang=en-US&includePrePost=false&interval=" & period & "&useYfid=true&range=" & yeardif & "y&corsDomain=finance.yahoo.com&.tsrc=finance"), HttpWebRequest)
            request.CookieContainer = cookiejar
            request.UserAgent = "Mozilla/5.0 (Windows NT 5.1; rv:2.0.1) Gecko/20100101 Firefox/4.0.1"
            request.Accept = "*/*"
            request.Referer = "https://finance.yahoo.com/chart/" & stock & "?ltr=1"
            request.Proxy = Nothing
            request.Timeout = 25000
            Try
                response = DirectCast(request.GetResponse(), HttpWebResponse)
            Catch ex As Exception
                request.Abort()
                request = DirectCast(WebRequest.Create("https://query2.finance.yahoo.com/v8/finance/chart/" & stock & "?formatted=true&crumb=CRUMB_PLACEHOLDER&lang=en-US&region=US&period1=" & startdate & "&period2=" & enddate & "&interval=" & period & "&events=div%7Csplit&corsDomain=finance.yahoo.com"), HttpWebRequest)
                request.CookieContainer = cookiejar
                request.UserAgent = "Mozilla/5.0 (Windows NT 5.1; rv:2.0.1) Gecko/20100101 Firefox/4.0.1"
                request.Accept = "*/*"
                request.Referer = "https://finance.yahoo.com/chart/" & stock & "?ltr=1"
                request.Proxy = Nothing
                request.Timeout = 25000
                response = DirectCast(request.GetResponse(), HttpWebResponse)
            End Try
            If Not response Is Nothing Then status = response.StatusCode
            If status = 200 Then
                ' The symbol is recorded only on a 200 answer; a non-200 answer returns 500 and
                ' leaves the previous symbol and name in place.
                currentsymbol = stock
                currentname = name.Replace("'", "")
                dataStream = New StreamReader(response.GetResponseStream)
                Dim lineIn = dataStream.ReadLine()
                Do Until lineIn Is Nothing
                    filetext = filetext & lineIn
                    lineIn = dataStream.ReadLine
                Loop
                Dim hi As XmlDocument = JsonConvert.DeserializeXmlNode(filetext, "result")
                Dim closing = hi.GetElementsByTagName("close")
                For Each node As XmlNode In closing
                    If Not node.InnerText Is "" Then
                        closeList.Add(node.InnerText)
                        endList.Add(node.InnerText)
                    Else
                        closeList.Add(If(closeList.Count > 0, closeList(closeList.Count - 1), closing.Cast(Of XmlNode).First(Function(n) n.InnerText <> "").InnerText))
                        endList.Add(closeList(closeList.Count - 1))
                    End If
                Next
                ' Missing opens, highs and lows take the close of the same row, which is why the
                ' closes are read first.
                Dim open = hi.GetElementsByTagName("open")
                For Each node As XmlNode In open
                    If IsNumeric(node.InnerText) Then
                        openList.Add(node.InnerText)
                    Else
                        openList.Add(closeList(openList.Count))
                    End If
                Next
                Dim high = hi.GetElementsByTagName("high")
                For Each node As XmlNode In high
                    If IsNumeric(node.InnerText) Then
                        highList.Add(node.InnerText)
                    Else
                        highList.Add(closeList(highList.Count))
                    End If
                Next
                Dim low = hi.GetElementsByTagName("low")
                For Each node As XmlNode In low
                    If IsNumeric(node.InnerText) Then
                        lowList.Add(node.InnerText)
                    Else
                        lowList.Add(closeList(lowList.Count))
                    End If
                Next
                Dim vol = hi.GetElementsByTagName("volume")
                For Each node As XmlNode In vol
                    If node.InnerText <> "" Then
                        volList.Add(node.InnerText)
                    Else
                        volList.Add(0)
                    End If
                Next
                Dim unix = hi.GetElementsByTagName("timestamp")
                For Each node As XmlNode In unix
                    Dim hu As Date = UnixTimestampToDateTime(node.InnerText).ToLocalTime()
                    Dim mo = CStr(hu.Month)
                    Dim da = CStr(hu.Day)
                    Dim yr = CStr(hu.Year)
                    Dim hh = CStr(hu.Hour)
                    Dim mi = CStr(hu.Minute)
                    Dim ss = CStr(hu.Second)
                    If mo.Length = 1 Then mo = mo.Insert(0, "0")
                    If da.Length = 1 Then da = da.Insert(0, "0")
                    If hh.Length = 1 Then hh = hh.Insert(0, "0")
                    If mi.Length = 1 Then mi = mi.Insert(0, "0")
                    If ss.Length = 1 Then ss = ss.Insert(0, "0")
                    Dim dateStr = yr & "-" & mo & "-" & da
                    Dim d3dateStr = da & "-" & mo & "-" & yr
                    Dim timeStr = hh & mi & ss
                    dateList.Add(dateStr)
                    d3dateList.Add(d3dateStr)
                    ' Every bar gets the constant time "091500" whatever its timestamp, so later
                    ' code treats these rows like daily records.
                    timeList.Add("091500")
                Next
            Else
                status = 500
            End If
            request.Abort()
            Return status
        Catch ex As Exception
            Return 501
        End Try
    End Function

    ''' <summary>
    ''' Merges consecutive rows into bars of period rows: each bar takes the first row's open, the
    ''' highest high, the lowest low, the summed volume, and the last row's date, time, close and
    ''' end value. The results replace all nine lists through clearall. Leftover rows form a shorter
    ''' final bar: with 10 rows and period 3 the bars cover rows 0-2, 3-5, 6-8 and 9.
    ''' </summary>
    Public Function timeperiod(period As Integer, Optional intra As Integer = 1) 'creates the periods for data.  Also uses current data
        Dim datelist3 As New ArrayList
        Dim datelist4 As New ArrayList
        Dim timelist3 As New ArrayList
        Dim openlist3 As New ArrayList
        Dim highlist3 As New ArrayList
        Dim lowlist3 As New ArrayList
        Dim closelist3 As New ArrayList
        Dim vollist3 As New ArrayList
        Dim endlist3 As New ArrayList
        Dim count As Integer = 0
        Dim volCount As Integer = 0
        Try
            ' The loop bound and the shrink of period below use countlist(), which reads endList
            ' and stays unchanged until clearall runs.
            While count <= (countlist() - period)
                Dim periodcount As Integer = count + (period - 1)
                ' With intra = 1, a window whose last row has a later date than the previous bar
                ' is cut short to end on the first row of that date. Suppose the previous bar ends
                ' at row 4, period is 5, rows 5-6 are on the old date and rows 7-9 on the new one:
                ' adjust reaches 3, periodcount becomes 7, and the window is rows 5-7.
                If datelist3.Count > 0 And intra = 1 Then
                    ' datelist3 holds the text dates of bars already built; assigning it and
                    ' dateList(periodcount) to Date variables converts them through CDate.
                    Dim oldtime As Date = datelist3(datelist3.Count - 1)
                    Dim newtime As Date = dateList(periodcount)
                    If newtime.ToOADate > oldtime.ToOADate Then
                        Dim adjust As Integer = 0
                        While newtime.ToOADate > oldtime.ToOADate
                            adjust += 1
                            newtime = dateList(periodcount - adjust)
                        End While
                        periodcount = periodcount - (adjust - 1)
                    End If
                End If
                Dim highlist2 As New ArrayList
                Dim lowlist2 As New ArrayList
                datelist3.Add(dateList(periodcount))
                Dim stringlist As String = dateList(periodcount)
                Dim stringsplit As String() = stringlist.Split(New Char() {"-"c})
                ' The date is built from the "yyyy-MM-dd" parts and stored as a Date, unlike the
                ' loaders, which store strings.
                Dim dateorganized As Date = New Date(stringsplit(0), stringsplit(1), stringsplit(2))
                datelist4.Add(dateorganized)
                timelist3.Add(timeList(periodcount))
                openlist3.Add(openList(count)) 'adds the first open of the first day
                ' The window runs from count to periodcount, periodcount - count + 1 rows; sorting
                ' the copy with byValue puts the highest high last.
                For Each value In highlists(count, periodcount - count + 1)
                    highlist2.Add(value) 'setup for the easy list
                Next
                highlist2.Sort(byValue) 'sort the high and low lists
                highlist3.Add(highlist2(highlist2.Count - 1)) 'add the high for the period
                ' A zero low, or one whose comparison throws because it is not a number, is
                ' replaced by the close of the window's last row so it cannot pull the minimum to
                ' zero.
                For Each value In lowlists(count, periodcount - count + 1)
                    Try
                        If value <> 0 Then
                            lowlist2.Add(value)
                        Else
                            lowlist2.Add(closeList(periodcount))
                        End If
                    Catch ex As Exception
                        lowlist2.Add(closeList(periodcount))
                    End Try
                Next
                lowlist2.Sort(byValue) 'sort the high and low lists
                lowlist3.Add(lowlist2(0))
                closelist3.Add(closeList(periodcount)) 'adds last close of the period
                endlist3.Add(endList(periodcount))
                For Each value In vollists(count, periodcount - count + 1) 'adds all the volumes from the period must be adjusted 
                    ' Values that cannot be added are skipped by the inner catch, so the sum
                    ' covers the numeric volumes only.
                    Try
                        volCount += value
                    Catch ex As Exception
                    End Try
                Next
                vollist3.Add(volCount)
                volCount = 0
                highlist2.Clear()
                lowlist2.Clear()
                ' The next window starts after the last row used, which after an intra adjustment
                ' is earlier than count + period.
                count = periodcount + 1
                ' When fewer than period rows remain, period shrinks to the remainder so the last
                ' partial group still becomes one bar; when none remain the loop ends.
                If count > (countlist() - period) Then
                    If countlist() - count > 0 Then
                        period = countlist() - count 'should be 0 for daily data but for intraday it should not keep adding dates.
                    End If
                End If
            End While
            ' The aggregated bars replace the originals only after every window is built, so an
            ' exception earlier leaves the original lists untouched.
            clearall()
            dateList.AddRange(datelist3)
            d3dateList.AddRange(datelist4)
            timeList.AddRange(timelist3)
            openList.AddRange(openlist3)
            highList.AddRange(highlist3)
            lowList.AddRange(lowlist3)
            closeList.AddRange(closelist3)
            volList.AddRange(vollist3)
            endList.AddRange(endlist3)
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Empties all nine price lists; timeperiod calls it before refilling them with aggregated
    ''' bars.
    ''' </summary>
    Public Function clearall()
        dateList.Clear()
        d3dateList.Clear()
        timeList.Clear()
        openList.Clear()
        highList.Clear()
        lowList.Clear()
        closeList.Clear()
        volList.Clear()
        endList.Clear()
    End Function

    ''' <summary>
    ''' Returns n rows starting at row m; an out-of-range request is swallowed and Nothing is
    ''' returned. The single-list accessors below follow the same rule.
    ''' </summary>
    Public Function datelists(m As Integer, n As Integer)
        Try
            Return dateList.GetRange(m, n)
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Returns n display dates starting at row m, formatted by Form13.pdata: "dd MMM yyyy" for
    ''' "Daily", "dd-MMM-yyyy hh:mm.ss" plus " AM" or " PM" for "Intraday", and the stored d3 values
    ''' otherwise. These formats match the ones GetJsonString passes to DateTime.ParseExact.
    ''' </summary>
    Public Function d3datelists(m As Integer, n As Integer)
        Try
            Dim results = d3dateList.GetRange(m, n)
            If String.Equals(Form13.pdata, "Daily") Then
                results.Clear()
                Dim dates = dateList.GetRange(m, n)
                For Each prc In dates
                    Dim x As String = prc
                    x = x.Replace("-", "")
                    ' MonthName with True gives the abbreviated name, so a month field of 03
                    ' becomes Mar.
                    results.Add(x.Substring(6, 2) & " " & StrConv(MonthName(CInt(x.Substring(4, 2)), True), VbStrConv.ProperCase) & " " & x.Substring(0, 4))
                Next
            End If
            If String.Equals(Form13.pdata, "Intraday") Then
                results.Clear()
                Dim dates = dateList.GetRange(m, n)
                Dim time As ArrayList = timelists(m, n)
                Dim count As Integer = 0
                For Each prc In dates
                    Dim x As String = prc
                    Dim y As String = time(count)
                    x = x.Replace("-", "")
                    ' A non-numeric time defaults to "091500" and a five-digit one is padded,
                    ' keeping the substrings below in range.
                    If Not IsNumeric(y) Then y = "091500"
                    If y.Length = 5 Then y = y.Insert(0, "0")
                    Dim ssSplit As String() = {y.Substring(0, 2), y.Substring(2, 2)}
                    Dim ap As String
                    Dim hour As String
                    ' The hour text is compared as a number: "09" stays as AM hour 09, "14"
                    ' becomes PM hour 02, and "12" gives 0, which is shown as 12 PM; "00" stays as
                    ' 00 AM.
                    If y.Substring(0, 2) < 12 Then
                        ap = " AM"
                        hour = y.Substring(0, 2)
                    Else
                        ap = " PM"
                        hour = y.Substring(0, 2) - 12
                        If hour = 0 Then
                            hour = 12
                        End If
                        If hour.Length = 1 Then
                            hour = hour.Insert(0, "0")
                        End If
                    End If
                    ' A time of "143005" gives "02:30.05 PM" after the date, matching the
                    ' "hh:mm.ss tt" part of the format GetJsonString parses.
                    results.Add(x.Substring(6, 2) & "-" & StrConv(MonthName(CInt(x.Substring(4, 2)), True), VbStrConv.ProperCase) & "-" & x.Substring(0, 4) & " " & hour & ":" & y.Substring(2, 2) & "." & y.Substring(4, 2) & ap)
                    count += 1
                Next
            End If
            Return results
        Catch ex As Exception
        End Try
    End Function

    Public Function timelists(m As Integer, n As Integer)
        Try
            Return timeList.GetRange(m, n)
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Builds one instant string per row for n rows from m, joining date, hours, minutes, seconds
    ''' and close with dashes: a row at "093000" closing at 12.5 gives the date followed by
    ''' "-09-30-00-12.5". A time shorter than six characters throws and the result is Nothing.
    ''' </summary>
    Public Function datetimelists(m As Integer, n As Integer)
        Dim datelists As New ArrayList
        Dim timelists As New ArrayList
        Dim closelists As New ArrayList
        Dim resultlist As New ArrayList
        Try
            datelists = dateList.GetRange(m, n)
            timelists = timeList.GetRange(m, n)
            closelists = closeList.GetRange(m, n)
            Dim counter As Integer = 0
            For Each settime In timelists
                Dim y As String = settime
                resultlist.Add(datelists(counter) & "-" & y.Substring(0, 2) & "-" & y.Substring(2, 2) & "-" & y.Substring(4, 2) & "-" & closelists(counter))
                counter += 1
            Next
            Return resultlist
        Catch ex As Exception
        End Try
    End Function

    Public Function openlists(m As Integer, n As Integer)
        Try
            Return openList.GetRange(m, n)
        Catch ex As Exception
        End Try
    End Function

    Public Function closelists(m As Integer, n As Integer)
        Try
            Return closeList.GetRange(m, n)
        Catch ex As Exception
        End Try
    End Function

    Public Function highlists(m As Integer, n As Integer)
        Try
            Return highList.GetRange(m, n)
        Catch ex As Exception
        End Try
    End Function

    Public Function lowlists(m As Integer, n As Integer)
        Try
            Return lowList.GetRange(m, n)
        Catch ex As Exception
        End Try
    End Function

    Public Function endlists(m As Integer, n As Integer)
        Try
            Return endList.GetRange(m, n)
        Catch ex As Exception
        End Try
    End Function

    Public Function vollists(m As Integer, n As Integer)
        Try
            Return volList.GetRange(m, n)
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Builds four row-aligned series from the closes: a weighted moving average over wma rows, its
    ''' EMA over ma values, the percentage gap between the two, and an EMA of that gap over pop
    ''' values. Positions without enough history hold 1.79E+308. Must run after the lists are loaded
    ''' and before franklin, franklinema and findpeaks are used.
    ''' </summary>
    Public Function create(wma As Integer, ma As Integer, pop As Integer)
        Dim wmacount As Integer = 0
        Dim count As Integer = 0
        Dim poppercount As Integer = 1
        Dim popcount As Integer = 1
        Dim poptot As Integer = 0
        Dim poptotcount As Double = 0
        Dim popperfinal As Integer = 0
        Dim wmatot As Double = 0
        Dim emaval As Object
        Dim wmaPer As Object
        Dim wmapercent As Object
        Dim empty As Object
        Dim poplist As New ArrayList
        Dim frankcount As Integer = 0
        Dim franktot As Double = 0
        Dim frankval As Object
        Dim frank2Per As Object
        Dim frankquick As Object
        Dim ema2Per As Object
        Try
            wmalist.Clear()
            wmaema.Clear()
            poplist.Clear()
            frankema.Clear()
            frankarray.Clear()
            ' The smoothing factor 2 / (ma + 1) is 0.2 for ma = 9.
            wmaPer = 2 / (ma + 1)
            ' poptot is the sum of the weights 1 to wma, the divisor of each weighted average: 10
            ' for wma = 4.
            While popcount < wma + 1
                poptot = poptot + popcount
                popcount = popcount + 1
            End While
            ' wma - 1 padding values put the first average at index wma - 1, the row its window
            ' ends on.
            While wmacount < wma - 1
                wmalist.Add(1.79E+308)
                wmacount += 1
            End While
            Dim multiplier As Integer = 1
            ' The factor is chosen from the final close only and then applied to every row.
            ' The percentage in poplist divides by wmalist itself, so the factor cancels there.
            If closeList(countlist() - 1) < 100 Then
                multiplier = 10
            End If
            ' Each window weights its oldest close by 1 and its newest by wma. With closes 1, 2,
            ' 3, 4, wma = 4 and multiplier 10, the weighted sum is 300 and the value 30, ten times
            ' the unscaled average of 3.
            While wmacount < countlist()
                For Each price In closelists(count, wma)
                    poptotcount += (price * poppercount * multiplier)
                    poppercount += 1
                Next
                wmalist.Add(poptotcount / poptot)
                poptotcount = 0
                poppercount = 1
                wmacount += 1
                count += 1
            End While
            ' wmaema and poplist are padded up to index wma + ma - 2, where the EMA's seed goes.
            While popperfinal < wma - 1 + (ma - 1)
                wmaema.Add(1.79E+308)
                poplist.Add(1.79E+308)
                popperfinal += 1
            End While
            ' The seed is the plain mean of the first ma real averages, at indexes wma - 1 through
            ' wma + ma - 2; poplist gets padding at the seed's index instead of a percentage.
            For Each price In wmalist.GetRange(wma - 1, ma)
                wmatot = wmatot + price
            Next
            emaval = wmatot / ma
            wmaema.Add(emaval)
            poplist.Add(1.79E+308)
            popperfinal += 1
            ' Each later EMA value is wmaPer times the new average plus 1 - wmaPer times the
            ' previous EMA; the gap is (average - EMA) / average * 100, so an average of 30 over
            ' an EMA of 29.7 gives 1.
            While popperfinal < wmalist.Count
                wmapercent = wmalist(popperfinal)
                empty = (wmapercent * wmaPer) + (wmaema(popperfinal - 1) * (1 - wmaPer))
                wmaema.Add(empty)
                'this creates the percentage
                wmapercent = ((wmapercent - empty) / wmapercent) * 100
                poplist.Add(wmapercent)
                popperfinal += 1
            End While
            frankarray.AddRange(poplist)
            ' frankema is padded to index wma + ma + pop - 2 and seeded there with the mean of the
            ' first pop real percentages, from index wma + ma - 1; later values follow the same
            ' EMA rule with 2 / (pop + 1).
            While (frankcount < wma + (ma - 1) + (pop - 1))
                frankema.Add(1.79E+308)
                frankcount += 1
            End While
            For Each price In poplist.GetRange(wma + ma - 1, pop)
                franktot = franktot + price
            Next
            frankval = franktot / pop
            frankema.Add(frankval)
            frankcount += 1
            frank2Per = 2 / (pop + 1)
            While frankcount < poplist.Count
                frankquick = poplist(frankcount)
                ema2Per = (frankquick * frank2Per) + (frankema(frankcount - 1) * (1 - frank2Per))
                frankema.Add(ema2Per)
                frankcount += 1
            End While
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Returns the percentage gap between the weighted average and its EMA at row n, the value
    ''' create stores in poplist after the seed. A padded row gives 0 when both lists hold
    ''' 1.79E+308; an index past the end is swallowed and returns Nothing.
    ''' </summary>
    Public Function franklin(n As Integer)
        Try
            Return (((wmalist(n) - wmaema(n)) / wmalist(n)) * 100)
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Returns the EMA of the gap at row n, or Nothing when n is out of range.
    ''' </summary>
    Public Function franklinema(n As Integer)
        Try
            Return frankema(n)
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Returns m marker codes, position k belonging to row n + k: 0 for none, otherwise a buy or
    ''' sell code where the oscillator chosen by Form13.tradetype turns. A band that follows the
    ''' oscillator supplies the first markers, and tradetype 0, 3, 4 and 5 then replace or prune
    ''' them.
    ''' </summary>
    Public Function findpeaks(n As Integer, m As Integer, peakdetect As Double)
        Try
            Dim count As Integer = 0
            Dim oscvalues As New ArrayList
            Dim frankposlist As New ArrayList
            Dim histpos As New ArrayList
            Dim upperarray As New ArrayList
            Dim buysell As New ArrayList
            Dim disabletallied As Integer = -1
            'Sets up which array is being used and calculates the data into howmanypeak.  Franklinposlist is just a helper in pushing the data.
            If Form13.tradetype = 2 Then 'this allows for the index to work with the most up to date data when using the day before
                ' tradetype 2 uses the running integral from franklinintegral; every other type
                ' reads the gap from franklin, and tradetype 0 also sets peakdetect to 1.
                Dim findex As New ArrayList
                findex.AddRange(franklinintegral(n, m))
                While count < m
                    oscvalues.Add(findex(count))
                    frankposlist.Add(findex(count))
                    histpos.Add(findex(count))
                    count += 1
                End While
            Else
                If Form13.tradetype = 0 Then
                    peakdetect = 1
                    While count < m
                        oscvalues.Add(franklin(n + count))
                        frankposlist.Add(franklinema(n + count))
                        histpos.Add(franklin(n + count))
                        count += 1
                    End While
                Else
                    While count < m
                        oscvalues.Add(franklin(n + count))
                        frankposlist.Add(franklinema(n + count))
                        histpos.Add(franklin(n + count))
                        count += 1
                    End While
                End If
            End If
            'Here is where the logic gets started.
            count = 0
            ' Sorting this copy puts the minimum at 0 and the maximum at m - 1, while oscvalues
            ' keeps time order.
            histpos.Sort() 'this makes sure that at the end of the 'n' the value is a postive or negative number
            Dim minvalue As Object = histpos(0) 'this gets the negative number
            Dim maxvalue As Object = histpos(m - 1) 'this gets the positive number
            ' The first band is centred on the first value with a half-width of peakdetect times
            ' the full range: min -2, max 4 and peakdetect 0.25 give 1.5.
            Dim halfwidth As Object = (maxvalue - minvalue) * peakdetect
            Dim t As Object
            Dim b As Object = oscvalues(0) - halfwidth
            Dim s As Object = oscvalues(0) + halfwidth
            Dim buylabel As String
            Dim selllabel As String
            Dim highvalue As Object
            Dim lowvalue As Object
            Dim highindex As Object
            Dim lowindex As Object
            ' The code in buylabel (1 or 3) is placed at the lowest point after a downward break, and
            ' GetJsonString draws 1 and 3 as buys. The code in selllabel (2 or 5) goes at the highest
            ' point after an upward break and is drawn as a sell.
            If peakdetect = 0.01 Then
                buylabel = ",1"
                selllabel = ",2"
            Else
                buylabel = ",3"
                selllabel = ",5"
            End If
            While count < m
                t = oscvalues(count)
                ' Inside the loop the half-width follows the sign of the value: with the same
                ' numbers a positive value uses 4 × 0.25 = 1 and a negative one 2 × 0.25 = 0.5.
                If t > 0 Then
                    halfwidth = maxvalue * peakdetect
                Else
                    halfwidth = ((0 - minvalue) * peakdetect)
                End If
                ' Rising above the upper band re-centres the band on this value and starts
                ' tracking the running maximum (highvalue, highindex) for the next marker.
                If t > s Then
                    ' disabletallied starts at -1, so the first break in either direction records
                    ' nothing. With a constant half-width of 1 and values 0, 2, -2, 1, the band is
                    ' -1 to 1, the 2 breaks upward silently, the -2 writes a sell at index 1, and
                    ' the 1 writes a buy at index 2.
                    If disabletallied = 1 Then
                        Dim buytext As String = lowindex & buylabel
                        upperarray.Add(buytext)
                    End If
                    b = t - halfwidth
                    s = t + halfwidth
                    disabletallied = 0
                    highvalue = t
                    highindex = count
                End If
                If highvalue <= t Then
                    highvalue = t
                    highindex = count
                End If
                ' Falling below the lower band re-centres the band and starts tracking the running
                ' minimum (lowvalue, lowindex).
                If t < b Then
                    If disabletallied = 0 Then
                        Dim selltext As String = highindex & selllabel
                        upperarray.Add(selltext)
                    End If
                    s = t + halfwidth
                    b = t - halfwidth
                    disabletallied = 1
                    lowvalue = t
                    lowindex = count
                End If
                If lowvalue >= t Then
                    lowvalue = t
                    lowindex = count
                End If
                buysell.Add(0) 'sets up the array with 0's
                count += 1
            End While
            ' Each "index,code" entry overwrites the zero at its index with the code as text; a
            ' later entry for the same index wins.
            For Each number In upperarray
                Dim acc As String = number
                Dim splitcount As String() = acc.Split(","c)
                buysell.RemoveAt(splitcount(0))
                buysell.Insert(splitcount(0), splitcount(1))
            Next
            ' tradetype 0 discards the band markers and uses the turning-point finder on the gap
            ' values, the constant-period version for Daily data and the adaptive one otherwise;
            ' those return integer codes 3 and 5.
            If Form13.tradetype = 0 Then
                'bounces
                buysell.Clear()
                If Form13.pdata = "Daily" Then
                    buysell.AddRange(FindPeaksAndTroughs(oscvalues))
                Else
                    buysell.AddRange(FindPeaksAndTroughsDynamic(oscvalues))
                End If
            End If
            ' tradetype 3 rewrites every index from 1 onward from the integral's sign changes, so
            ' only index 0 can keep a band marker: below zero to above gives 3, the reverse 5,
            ' anything else 0.
            If Form13.tradetype = 3 Then
                'two line cross
                Dim doublepeak As New ArrayList
                doublepeak.AddRange(franklinintegral(n, m))
                Dim c As Integer = 1
                While c < doublepeak.Count
                    Try
                        If doublepeak(c - 1) < 0 And doublepeak(c) > 0 Then
                            buysell.RemoveAt(c)
                            buysell.Insert(c, "3")
                        Else
                            If doublepeak(c - 1) > 0 And doublepeak(c) < 0 Then
                                buysell.RemoveAt(c)
                                buysell.Insert(c, "5")
                            Else
                                buysell.RemoveAt(c)
                                buysell.Insert(c, "0")
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                    c += 1
                End While
            End If
            ' tradetype 4 marks the integral's local minima with 3 and local maxima with 5 and
            ' sets other indexes to 0. At the last index the look-ahead past the end throws before
            ' any change, so that index and index 0 keep their band markers.
            If Form13.tradetype = 4 Then
                'macd histogram change direction
                Dim c As Integer = 1
                Dim doubledirect As New ArrayList
                doubledirect.AddRange(franklinintegral(n, m))
                While c < doubledirect.Count
                    Try
                        If doubledirect(c - 1) > doubledirect(c) And doubledirect(c) < doubledirect(c + 1) Then
                            buysell.RemoveAt(c)
                            buysell.Insert(c, "3")
                        Else
                            If doubledirect(c - 1) < doubledirect(c) And doubledirect(c) > doubledirect(c + 1) Then
                                buysell.RemoveAt(c)
                                buysell.Insert(c, "5")
                            Else
                                buysell.RemoveAt(c)
                                buysell.Insert(c, "0")
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                    c += 1
                End While
            End If
            ' tradetype 5 keeps band buys (code 3) only where the gap is zero or below, drops
            ' every band sell (code 5), then marks each local maximum of the integral with 5; the
            ' look-ahead at the last index throws and ends that loop. Band codes 1 and 2, used
            ' when peakdetect is 0.01, are left alone.
            If Form13.tradetype = 5 Then
                'macd histogram change from positive to negative or vice verse
                Dim c As Integer = 1
                Dim doubledirect2 As New ArrayList
                doubledirect2.AddRange(franklinintegral(n, m))
                For Each number In upperarray
                    Dim acc As String = number
                    Dim splitcount As String()
                    Try
                        splitcount = acc.Split(","c)
                        If CDbl(splitcount(1)) = 3 Then 'buy sell on macd
                            If oscvalues(CInt(splitcount(0))) > 0 Then
                                buysell.RemoveAt(CInt(splitcount(0)))
                                buysell.Insert(CInt(splitcount(0)), "0")
                            End If
                        End If
                        If CDbl(splitcount(1)) = 5 Then 'buy sell on macd
                            buysell.RemoveAt(CInt(splitcount(0)))
                            buysell.Insert(CInt(splitcount(0)), "0")
                        End If
                    Catch ex As Exception
                    End Try
                Next
                Try
                    While c < doubledirect2.Count
                        If doubledirect2(c - 1) < doubledirect2(c) And doubledirect2(c) > doubledirect2(c + 1) Then
                            buysell.RemoveAt(c)
                            buysell.Insert(c, "5")
                        End If
                        c += 1
                    End While
                Catch ex As Exception
                End Try
            End If
            Return buysell
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Returns a running trapezoid sum of m gap values from row n: the first output is the first
    ''' value itself, the second the mean of the first two, and each later output adds the mean of
    ''' its value and the one before to the previous output. Gaps 2, 4, 6, 8 give 2, 3, 8, 15. Fewer
    ''' than three values make the reads throw and Nothing is returned.
    ''' </summary>
    Public Function franklinintegral(n As Integer, m As Integer)
        Try
            Dim fran2 As New ArrayList
            Dim frank2 As New ArrayList
            Dim midpoint As Object
            Dim secondpoint As Object
            fran2.AddRange(franklinlists(n, m))
            midpoint = (fran2(1) + fran2(0)) / 2
            secondpoint = ((fran2(2) + fran2(1)) / 2) + midpoint
            frank2.Add(fran2(0))
            frank2.Add(midpoint)
            frank2.Add(secondpoint)
            midpoint = secondpoint
            Dim count As Integer = 3
            While count < m
                secondpoint = ((fran2(count) + fran2(count - 1)) / 2) + midpoint
                frank2.Add(secondpoint)
                midpoint = secondpoint
                count += 1
            End While
            Return frank2
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Returns the gap from franklin for m rows from n, with any value of 100 or more replaced by
    ''' 0.
    ''' </summary>
    Public Function franklinlists(n As Integer, m As Integer)
        Try
            Dim count As Integer = 0
            Dim frank As New ArrayList
            While count < m
                If franklin(n + count) < 100 Then
                    frank.Add(franklin(n + count))
                Else
                    frank.Add(0)
                End If
                count += 1
            End While
            Return frank
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Builds the text of a JavaScript array of bar objects for the loaded rows, plus the marker
    ''' arrays in tradedata and supportdata, and records the final date and closes. It relies on
    ''' create having filled the averages, because findpeaks reads them. Any exception is swallowed
    ''' and Nothing is returned.
    ''' </summary>
    Public Function GetJsonString()
        Try
            If Form13.loader = 1 Then
                Return data
            End If
            Dim datelist5 As New ArrayList
            Dim d3datelist5 As New ArrayList
            Dim openlist5 As New ArrayList
            Dim highlist5 As New ArrayList
            Dim lowlist5 As New ArrayList
            Dim closelist5 As New ArrayList
            Dim vollist5 As New ArrayList
            Dim resultlist As New ArrayList
            Dim increment As Integer = 80 'decreases the output for testing purposes
            ' Every slice and findpeaks start at row 80 and take the remaining rows, so index k in
            ' each slice is row 80 + k; 500 rows give slices of 420.
            Dim startinglist As Integer = countlist() - increment
            resultlist.Clear()
            datelist5.AddRange(datetimelists(increment, startinglist))
            d3datelist5.AddRange(d3datelists(increment, startinglist))
            openlist5.AddRange(openlists(increment, startinglist))
            highlist5.AddRange(highlists(increment, startinglist))
            lowlist5.AddRange(lowlists(increment, startinglist))
            closelist5.AddRange(closelists(increment, startinglist))
            vollist5.AddRange(vollists(increment, startinglist))
            resultlist.AddRange(findpeaks(increment, startinglist, Form13.peakdetect))
            ' These formats match what d3datelists produces for Intraday and Daily data; date text
            ' that does not match makes ParseExact throw and ends the whole build.
            Dim timeformat As String = "dd-MMM-yyyy hh:mm.ss tt"
            If Form13.pdata = "Daily" Then
                timeformat = "dd MMM yyyy"
            End If
            ' The symbol becomes a variable name by dropping spaces, ampersands, dots and carets,
            ' turning dashes into underscores and prefixing D: "AB-C.D" becomes "DAB_CD".
            Dim symbolname As String = currentsymbol.Replace(" ", "").Replace("-", "_").Replace("&", "").Replace(".", "").Replace("^", "").Insert(0, "D")
            data = "var " & symbolname & " = ["
            tradedata = "var " & symbolname & "_T = ["
            supportdata = "var " & symbolname & "_S = ["
            Dim count As Integer = 0
            ' Daily output is the last 300 rows unless fewer than 400 exist, in which case all are
            ' kept: 350 rows start at 0, 450 at 150. Intraday output is the last 400 rows unless
            ' fewer than 760 exist.
            If (String.Equals(Form13.pdata, "Daily")) Then
                count = d3datelist5.Count - 300
                If count < 100 Then count = 0
            Else
                count = d3datelist5.Count - 400
                If count < 360 Then count = 0
            End If
            Dim counttotal As Integer = 0
            While (count < d3datelist5.Count)
                Dim add1 As String
                ' A bar whose high equals its low is written with all four prices set to the
                ' close. Each object ends with a comma, which a JavaScript array literal accepts
                ' after its last item.
                If (highlist5(count) <> lowlist5(count)) Then
                    add1 = "{ID:'" & count & "',Instant:'" & datelist5(count) & "',Date:'" & d3datelist5(count) & "',Open:'" & Decimal.Round(openlist5(count), 2) & "',High:'" & Decimal.Round(highlist5(count), 2) & "',Low:'" & Decimal.Round(lowlist5(count), 2) & "',Close:'" & Decimal.Round(closelist5(count), 2) & "',Volume:'" & vollist5(count) & "'},"
                Else
                    add1 = "{ID:'" & count & "',Instant:'" & datelist5(count) & "',Date:'" & d3datelist5(count) & "',Open:'" & Decimal.Round(closelist5(count), 2) & "',High:'" & Decimal.Round(closelist5(count), 2) & "',Low:'" & Decimal.Round(closelist5(count), 2) & "',Close:'" & Decimal.Round(closelist5(count), 2) & "',Volume:'" & vollist5(count) & "'},"
                End If
                ' Codes 1 and 2 go to the support array and 3, 4 and 5 to the trade array; buys
                ' and holds are priced at the row's low, sells at its high. The stored codes may
                ' be text, which these comparisons convert to numbers.
                If resultlist(count) > 0 Then
                    Dim trade = resultlist(count)
                    Dim tradefix As String
                    Select Case trade
                        Case 1
                            tradefix = "{ date: parseDate('" & d3datelist5(count) & "'), type: 'buy', price: '" & Decimal.Round(lowlist5(count), 2) & "' },"
                            supportdata += tradefix
                            lastbuytime = DateTime.ParseExact(CStr(d3datelist5(count)), timeformat, CultureInfo.InvariantCulture)
                        Case 2
                            tradefix = "{ date: parseDate('" & d3datelist5(count) & "'), type: 'sell', price: '" & Decimal.Round(highlist5(count), 2) & "' },"
                            supportdata += tradefix
                            lastselltime = DateTime.ParseExact(CStr(d3datelist5(count)), timeformat, CultureInfo.InvariantCulture)
                        Case 3
                            tradefix = "{ date: parseDate('" & d3datelist5(count) & "'), type: 'buy', price: '" & Decimal.Round(lowlist5(count), 2) & "' },"
                            tradedata += tradefix
                            lastbuytime = DateTime.ParseExact(CStr(d3datelist5(count)), timeformat, CultureInfo.InvariantCulture)
                        Case 4
                            tradefix = "{ date: parseDate('" & d3datelist5(count) & "'), type: 'hold', price: '" & Decimal.Round(lowlist5(count), 2) & "' },"
                            tradedata += tradefix
                        Case 5
                            tradefix = "{ date: parseDate('" & d3datelist5(count) & "'), type: 'sell', price: '" & Decimal.Round(highlist5(count), 2) & "' },"
                            tradedata += tradefix
                            lastselltime = DateTime.ParseExact(CStr(d3datelist5(count)), timeformat, CultureInfo.InvariantCulture)
                    End Select
                End If
                data += add1
                count += 1
                counttotal += 1
            End While
            data += "];"
            ' When Form13.buysell or Form13.supportresistance is not 1, the matching array is
            ' emitted empty, though its markers have still set lastbuytime and lastselltime.
            If Form13.buysell = 1 Then
                tradedata += "];"
            Else
                tradedata = "var " & symbolname & "_T = [];"
            End If
            If Form13.supportresistance = 1 Then
                supportdata += "];"
            Else
                supportdata = "var " & symbolname & "_S = [];"
            End If
            totalrecords = counttotal
            ' After the loop count equals the number of dates, so these read the last and
            ' second-to-last rows; fewer than two rows throw and Nothing is returned.
            finaldate = CStr(d3datelist5(count - 1))
            finalclose = CStr(closelist5(count - 1))
            previousclose = CStr(closelist5(count - 2))
            Return data
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Returns one code per price, found on an EMA of the prices: 5 at a confirmed peak, 3 at a
    ''' confirmed trough, 0 elsewhere. Nothing or fewer than three prices return an empty list, and
    ''' a non-numeric price ends the scan with the codes found so far.
    ''' </summary>
    Public Function FindPeaksAndTroughs(prices As ArrayList, Optional emaPeriod As Integer = 3, Optional minSwing As Double = 0.15, Optional confirmBars As Integer = 1, Optional breakoutBars As Integer = 10) As ArrayList
        Dim tradeMarkers As New ArrayList()
        If prices Is Nothing OrElse prices.Count < 3 Then Return tradeMarkers
        Dim n As Integer = prices.Count
        For i As Integer = 0 To n - 1
            tradeMarkers.Add(0)
        Next
        Try
            Dim ema(n - 1) As Double
            ' alpha is 2 / (emaPeriod + 1), 0.5 for the default of 3, and the EMA starts at the
            ' first price.
            Dim alpha = 2 / (emaPeriod + 1)
            ema(0) = CDbl(prices(0))
            For i As Integer = 1 To n - 1
                ema(i) = alpha * CDbl(prices(i)) + (1 - alpha) * ema(i - 1)
            Next
            ' lastPivot starts at the first smoothed value, so the first turn must lie at least
            ' minSwing from it.
            Dim lastPivot As Double = ema(0)
            Dim lastPivotIndex As Integer = 0
            Dim trend As Integer = 0
            For i As Integer = 2 To n - 1
                Dim slopeDir = ema(i - 1) - ema(i - 2)
                Dim newDir = ema(i) - ema(i - 1)
                ' A peak is the smoothed value at i - 1 when it rose into i - 1 and did not rise
                ' at i: 1.0, 1.2, 1.1 gives a peak of 1.2, kept if it is at least minSwing (0.15
                ' by default) from the last pivot, and marked at i.
                If slopeDir > 0 AndAlso newDir <= 0 Then
                    Dim pivotPrice = ema(i - 1)
                    If Math.Abs(pivotPrice - lastPivot) >= minSwing Then
                        Dim confirmed = True
                        ' The check reads ema(i) through ema(i + confirmBars - 1); with the
                        ' default of 1 it reads only ema(i), which has already not risen, so every
                        ' peak of swing size is confirmed.
                        For j As Integer = 1 To confirmBars
                            If i + j - 1 < n Then
                                If ema(i + j - 1) > pivotPrice Then
                                    confirmed = False
                                    Exit For
                                End If
                            End If
                        Next
                        If confirmed Then
                            tradeMarkers(i) = 5
                            lastPivot = pivotPrice
                            lastPivotIndex = i
                            trend = 5
                        End If
                    End If
                End If
                If slopeDir < 0 AndAlso newDir >= 0 Then
                    Dim pivotPrice = ema(i - 1)
                    If Math.Abs(pivotPrice - lastPivot) >= minSwing Then
                        Dim confirmed = True
                        For j As Integer = 1 To confirmBars
                            If i + j - 1 < n Then
                                If ema(i + j - 1) < pivotPrice Then
                                    confirmed = False
                                    Exit For
                                End If
                            End If
                        Next
                        If confirmed Then
                            tradeMarkers(i) = 3
                            lastPivot = pivotPrice
                            lastPivotIndex = i
                            trend = 3
                        End If
                    End If
                End If
                ' After a trough, if breakoutBars bars pass without a new pivot and the smoothed
                ' value drops below the trough's level, a sell code is forced and that value
                ' becomes the pivot; the next block does the reverse after a peak. With
                ' breakoutBars above 0, a pivot set at i cannot also break out at i.
                If trend = 3 Then
                    If i - lastPivotIndex >= breakoutBars Then
                        If ema(i) < lastPivot Then
                            tradeMarkers(i) = 5
                            lastPivot = ema(i)
                            lastPivotIndex = i
                            trend = 5
                        End If
                    End If
                End If
                If trend = 5 Then
                    If i - lastPivotIndex >= breakoutBars Then
                        If ema(i) > lastPivot Then
                            tradeMarkers(i) = 3
                            lastPivot = ema(i)
                            lastPivotIndex = i
                            trend = 3
                        End If
                    End If
                End If
            Next
        Catch
        End Try
        Return tradeMarkers
    End Function
    ''' <summary>
    ''' Works like FindPeaksAndTroughs but adapts two settings to the smoothed series: the EMA
    ''' period lengthens while the series is flat and near zero, and the swing a pivot needs grows
    ''' with the recent slope.
    ''' </summary>
    Public Function FindPeaksAndTroughsDynamic(prices As ArrayList, Optional baseEmaPeriod As Integer = 3, Optional maxEmaPeriod As Integer = 12, Optional minMinSwing As Double = 0.03, Optional maxMinSwing As Double = 0.1, Optional slopeLookback As Integer = 5, Optional confirmBars As Integer = 1, Optional breakoutBars As Integer = 10, Optional weakSlopeThreshold As Double = 0.02, Optional zeroProximityThreshold As Double = 0.15) As ArrayList
        Dim tradeMarkers As New ArrayList()
        If prices Is Nothing OrElse prices.Count < 3 Then Return tradeMarkers
        Dim n As Integer = prices.Count
        For i As Integer = 0 To n - 1
            tradeMarkers.Add(0)
        Next
        Try
            Dim data(n - 1) As Double
            For i As Integer = 0 To n - 1
                data(i) = CDbl(prices(i))
            Next
            Dim ema(n - 1) As Double
            ema(0) = data(0)
            Dim lastPivot As Double = ema(0)
            Dim lastPivotIndex As Integer = 0
            Dim trend As Integer = 0
            For i As Integer = 1 To n - 1
                Dim slopeAvg As Double = 0
                ' slopeAvg is the mean absolute step of the smoothed series over the slopeLookback
                ' - 1 steps before i, 4 steps by default; before slopeLookback rows it stays 0.
                If i >= slopeLookback Then
                    Dim sum As Double = 0
                    For j As Integer = i - slopeLookback + 1 To i - 1
                        sum += Math.Abs(ema(j) - ema(j - 1))
                    Next
                    slopeAvg = sum / (slopeLookback - 1)
                End If
                Dim adjEmaPeriod As Integer = baseEmaPeriod
                ' A flat stretch near zero stretches the period from 3 toward 12: slopeAvg 0.01
                ' gives factor 0.5 and 3 + CInt(4.5) = 7, since CInt rounds halves to even, so
                ' alpha is 0.25. Early rows with slopeAvg 0 and a value near zero get period 12.
                If slopeAvg < weakSlopeThreshold AndAlso Math.Abs(ema(i - 1)) < zeroProximityThreshold Then
                    Dim factor = 1 - (slopeAvg / weakSlopeThreshold)
                    If factor < 0 Then factor = 0
                    If factor > 1 Then factor = 1
                    adjEmaPeriod = baseEmaPeriod + CInt((maxEmaPeriod - baseEmaPeriod) * factor)
                End If
                Dim alphaDynamic = 2 / (adjEmaPeriod + 1)
                ema(i) = alphaDynamic * data(i) + (1 - alphaDynamic) * ema(i - 1)
            Next
            For i As Integer = 2 To n - 1
                Dim minSwingDynamic = minMinSwing
                ' The swing threshold moves from 0.03 toward 0.1 with the mean absolute step over
                ' the last slopeLookback steps, divided by 0.1 and capped at 1: a mean step of
                ' 0.05 gives 0.065. Before slopeLookback rows it stays 0.03.
                If i >= slopeLookback Then
                    Dim sumSlope As Double = 0
                    For j As Integer = i - slopeLookback + 1 To i
                        sumSlope += Math.Abs(ema(j) - ema(j - 1))
                    Next
                    Dim currentSlopeAvg = sumSlope / slopeLookback
                    Dim normalized = currentSlopeAvg / maxMinSwing
                    If normalized > 1 Then normalized = 1
                    If normalized < 0 Then normalized = 0
                    minSwingDynamic = minMinSwing + (maxMinSwing - minMinSwing) * normalized
                End If
                ' From here the peak, trough, confirmation and breakout rules match
                ' FindPeaksAndTroughs, with minSwingDynamic as the swing size.
                Dim slopeDir = ema(i - 1) - ema(i - 2)
                Dim newDir = ema(i) - ema(i - 1)
                If slopeDir > 0 AndAlso newDir <= 0 Then
                    Dim pivotPrice = ema(i - 1)
                    If Math.Abs(pivotPrice - lastPivot) >= minSwingDynamic Then
                        Dim confirmed = True
                        For j As Integer = 1 To confirmBars
                            If i + j - 1 < n Then
                                If ema(i + j - 1) > pivotPrice Then
                                    confirmed = False
                                    Exit For
                                End If
                            End If
                        Next
                        If confirmed Then
                            tradeMarkers(i) = 5
                            lastPivot = pivotPrice
                            lastPivotIndex = i
                            trend = 5
                        End If
                    End If
                End If
                If slopeDir < 0 AndAlso newDir >= 0 Then
                    Dim pivotPrice = ema(i - 1)
                    If Math.Abs(pivotPrice - lastPivot) >= minSwingDynamic Then
                        Dim confirmed = True
                        For j As Integer = 1 To confirmBars
                            If i + j - 1 < n Then
                                If ema(i + j - 1) < pivotPrice Then
                                    confirmed = False
                                    Exit For
                                End If
                            End If
                        Next
                        If confirmed Then
                            tradeMarkers(i) = 3
                            lastPivot = pivotPrice
                            lastPivotIndex = i
                            trend = 3
                        End If
                    End If
                End If
                If trend = 3 Then
                    If i - lastPivotIndex >= breakoutBars Then
                        If ema(i) < lastPivot Then
                            tradeMarkers(i) = 5
                            lastPivot = ema(i)
                            lastPivotIndex = i
                            trend = 5
                        End If
                    End If
                End If
                If trend = 5 Then
                    If i - lastPivotIndex >= breakoutBars Then
                        If ema(i) > lastPivot Then
                            tradeMarkers(i) = 3
                            lastPivot = ema(i)
                            lastPivotIndex = i
                            trend = 3
                        End If
                    End If
                End If
            Next
        Catch
        End Try
        Return tradeMarkers
    End Function
End Module
