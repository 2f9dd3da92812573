' Loads price bars for one symbol into module-level ArrayLists of date, time, open, high, low,
' close and volume, plus endList, a second copy of the closes. The bars come either from a web
' chart service as JSON or from a TradingTools MetaLib directory. Every loader clears all these
' lists first, and every later step reads them by a shared bar index, so they must be filled and
' trimmed together. timeperiod merges bars into longer ones; create derives a weighted average,
' its EMA, a percent-gap oscillator and a signal line; findpeaks turns those into per-bar marker
' codes, which GetJsonString writes out with the bars as JavaScript array text. plotsetup or
' PlotMetasetup trim the lists to the last day and must run before PlotYahoo or PlotMetachart draw
' them.
Imports System.IO
Imports System.Net
Imports Newtonsoft.Json
Imports System.Xml
Imports XYChartNet
Imports TradingTools

Module splitchart3
    ' Web prices arrive as text, so the price sorts compare them by value.
    Dim byValue As IComparer = Comparer(Of Object).Create(Function(a, b) CDbl(a).CompareTo(CDbl(b)))

    ''' <summary>
    ''' Holds the last text built by GetJsonString, which returns it unchanged when Form13.loader is
    ''' 1, so it only has content after a full build has run.
    ''' </summary>
    Dim data As String
    ''' <summary>
    ''' Set to the symbol and name on a successful load and cleared to empty on failure; the web
    ''' loaders store the name with apostrophes removed, and the chart setup methods use it as the
    ''' title.
    ''' </summary>
    Public currentsymbol, currentname As String
    ''' <summary>
    ''' Filled at the end of GetJsonString from the last two rows it wrote: the last date label, the
    ''' last close and the close before it.
    ''' </summary>
    Public finaldate, finalclose, previousclose As String
    ''' <summary>
    ''' Number of rows GetJsonString wrote into data on its last full build.
    ''' </summary>
    Public totalrecords As Integer
    ''' <summary>
    ''' JavaScript array text built next to data by GetJsonString: trade markers for codes 3, 4 and
    ''' 5, support markers for codes 1 and 2. Each becomes an empty array declaration when
    ''' Form13.buysell or Form13.supportresistance is not 1.
    ''' </summary>
    Public tradedata, supportdata As String

    ''' <summary>
    ''' Filled by create with one slot per bar. wmalist holds the weighted moving average of closes,
    ''' wmaema its EMA, frankarray the percent gap between them and frankema the signal EMA of that
    ''' gap. Slots before a series has enough data hold 1.79E+308, so index i still means bar i.
    ''' </summary>
    Dim wmalist As New ArrayList
    Dim wmaema As New ArrayList
    Dim frankema As New ArrayList
    Dim frankarray As New ArrayList
    ''' <summary>
    ''' Dates of the last buy and sell markers written by GetJsonString, parsed from the label text
    ''' with the pattern for the current data mode.
    ''' </summary>
    Public lastbuytime As Date
    Public lastselltime As Date

    'Intraday Time
    Dim dateList As New ArrayList
    ''' <summary>
    ''' Same dates as dateList but written dd-MM-yyyy; timeperiod replaces them with Date values.
    ''' </summary>
    Dim d3dateList As New ArrayList
    ''' <summary>
    ''' Bar times as HHmmss text; the daily loaders store the fixed 091500 so that code taking the
    ''' time apart by position still finds six digits.
    ''' </summary>
    Dim timeList As New ArrayList

    'Price
    Dim openList As New ArrayList
    Dim highList As New ArrayList
    Dim lowList As New ArrayList
    ''' <summary>
    ''' closeList and endList start as the same closes. plotsetup and PlotMetasetup sort endList by
    ''' value to find the axis range, after which only its count, not its order, matches the bars.
    ''' </summary>
    Dim closeList As New ArrayList
    ''' <summary>
    ''' Volumes may be text from the web or values from MetaLib records; missing web volumes are
    ''' stored as 0.
    ''' </summary>
    Dim volList As New ArrayList

    'Final
    Public endList As New ArrayList

    'Intraday Force Reload
    Public Function intraday(ByVal stock As String, ByVal name As String, Optional ByVal interval As String = "1m")

        ' Returns the HTTP status, 200 when the lists were filled, 0 for an empty symbol, or
        ' Nothing when an exception escapes, because the outer Catch has no Return. All lists are
        ' cleared before any request is made.
        Try
            If stock = "" Then
                Return 0

            Else
                dateList.Clear()
                d3dateList.Clear()
                timeList.Clear()
                openList.Clear()
                highList.Clear()
                lowList.Clear()
                closeList.Clear()
                volList.Clear()
                endList.Clear()

                Dim intra As String
                ' Each bar interval is paired with a range for the request; any interval other
                ' than these five leaves intra unset.
                If interval = "1m" Then
                    intra = "3d"
                ElseIf interval = "2m" Then
                    intra = "5d"
                ElseIf interval = "5m" Then
                    intra = "6d"
                ElseIf interval = "15m" Then
                    intra = "1mo"
                ElseIf interval = "60m" Then
                    intra = "3mo"
                End If

                Dim http As HttpWebRequest = WebRequest.Create("https://query1.finance.yahoo.com/v8/finance/chart/" & stock & "?region=US&lang=en-US&includePrePost=false&interval=" & interval & "&useYfid=true&range=" & intra & "&corsDomain=finance.yahoo.com&.tsrc=finance")
                ' Requests share ichart.cookiejar, so cookies from earlier requests in the program
                ' are sent again here; the proxy is disabled and the timeout is 25 seconds.
                http.CookieContainer = ichart.cookiejar
                http.UserAgent = "Mozilla/5.0 (Windows NT 5.1; rv:2.0.1) Gecko/20100101 Firefox/4.0.1"
                http.Accept = "*/*"
                http.Referer = "https://finance.yahoo.com/chart/" & stock & "?ltr=1"
                http.Proxy = Nothing
                http.Timeout = 25000

                Dim WebResponse As HttpWebResponse
                Try
                    ' HttpWebRequest.GetResponse throws a WebException for error statuses as well
                    ' as network failures, so the Catch below handles both by trying a second
                    ' host.
                    WebResponse = http.GetResponse()
                Catch e As Exception
                    http.Abort()
                    ' Before the retry, equity_backfill is called, and the retry then builds its
                    ' period1 and period2 query values from ichart.dtstart and ichart.dtend.
                    ichart.equity_backfill(stock, "3d", "1m")

                    Dim startdate, enddate
                    startdate = ichart.dtstart
                    enddate = ichart.dtend

                    http = WebRequest.Create("https://query2.finance.yahoo.com/v8/finance/chart/" & stock & "?formatted=true&crumb=YOUR_CRUMB&lang=en-US&region=US&period1=" & startdate & "&period2=" & enddate & "&interval=" & interval & "&events=div%7Csplit&corsDomain=finance.yahoo.com")
                    http.CookieContainer = ichart.cookiejar
                    http.UserAgent = "Mozilla/5.0 (Windows NT 5.1; rv:2.0.1) Gecko/20100101 Firefox/4.0.1"
                    http.Accept = "*/*"
                    http.Referer = "https://finance.yahoo.com/chart/" & stock & "?ltr=1"
                    http.Proxy = Nothing
                    http.Timeout = 25000

                    ' The retry has no Try of its own, so if it also throws, control goes to the
                    ' outer Catch and the function returns Nothing with the lists still empty.
                    WebResponse = http.GetResponse()
                End Try

                Dim StatusCode As Integer = 0
                If Not WebResponse Is Nothing Then
                    StatusCode = CType(WebResponse.StatusCode, HttpStatusCode)
                End If

                If (StatusCode = 200) Then
                    currentsymbol = stock
                    currentname = name.Replace("'", "")

                    ' The body is read line by line and joined with no separator; JSON does not
                    ' depend on its line breaks, so the joined text parses the same.
                    Dim stream1 As New IO.StreamReader(WebResponse.GetResponseStream)
                    Dim line = stream1.ReadLine
                    Dim result As String = ""

                    Do While line IsNot Nothing
                        result = result & line
                        line = stream1.ReadLine()
                    Loop

                    ' DeserializeXmlNode wraps the JSON in a root element named result, and each
                    ' JSON array becomes repeated elements named after the array, so
                    ' GetElementsByTagName returns one node per bar, in order. Null entries arrive
                    ' as nodes with empty text, which the loops below fill in.
                    Dim doc As XmlDocument = JsonConvert.DeserializeXmlNode(result, "result")

                    Dim closelistX As XmlNodeList = doc.GetElementsByTagName("close")
                    For Each node As XmlNode In closelistX
                        ' An empty close repeats the previous one; an empty first close takes the
                        ' first close that follows.
                        If Not node.InnerText Is "" Then
                            closeList.Add(node.InnerText)
                            endList.Add(node.InnerText)
                        Else
                            ' Example: closes empty, 5, empty, 7 become 5, 5, 5, 7. If every close
                            ' is empty, First throws and the outer Catch ends the call.
                            closeList.Add(If(closeList.Count > 0, closeList.Item(closeList.Count - 1), closelistX.Cast(Of XmlNode).First(Function(n) n.InnerText <> "").InnerText))
                            endList.Add(closeList.Item(closeList.Count - 1))
                        End If
                    Next

                    ' Closes must load first. A non-numeric open, high or low takes the close of
                    ' its own bar from closeList, which is complete by now.
                    Dim openlistX As XmlNodeList = doc.GetElementsByTagName("open")
                    For Each node As XmlNode In openlistX
                        If IsNumeric(node.InnerText) Then
                            openList.Add(node.InnerText)
                        Else
                            ' openList.Count equals the index of the bar being read, since one
                            ' entry is added per node; for a missing third open, closeList(2) is
                            ' used. The high and low loops work the same way.
                            openList.Add(closeList.Item(openList.Count))
                        End If
                    Next

                    Dim highlistX As XmlNodeList = doc.GetElementsByTagName("high")
                    For Each node As XmlNode In highlistX
                        If IsNumeric(node.InnerText) Then
                            highList.Add(node.InnerText)
                        Else
                            highList.Add(closeList.Item(highList.Count))
                        End If
                    Next

                    Dim lowlistX As XmlNodeList = doc.GetElementsByTagName("low")
                    For Each node As XmlNode In lowlistX
                        If IsNumeric(node.InnerText) Then
                            lowList.Add(node.InnerText)
                        Else
                            lowList.Add(closeList.Item(lowList.Count))
                        End If
                    Next

                    Dim volumelistx As XmlNodeList = doc.GetElementsByTagName("volume")
                    For Each node As XmlNode In volumelistx
                        ' Only empty text is replaced by 0; any other value is stored as text
                        ' exactly as the service sent it.
                        If node.InnerText <> "" Then
                            volList.Add(node.InnerText)
                        Else
                            volList.Add(0)
                        End If
                    Next

                    Dim timelistX As XmlNodeList = doc.GetElementsByTagName("timestamp")
                    For Each node As XmlNode In timelistX
                        ' The timestamps are converted and then moved into this machine's time
                        ' zone by ToLocalTime, so the date a bar lands on depends on where the
                        ' program runs.
                        Dim DateTimeResult As DateTime = ichart.UnixTimestampToDateTime(node.InnerText).ToLocalTime
                        Dim mm As String = DateTimeResult.Month
                        Dim dd As String = DateTimeResult.Day
                        Dim h As String = DateTimeResult.Hour
                        Dim m As String = DateTimeResult.Minute
                        Dim s As String = DateTimeResult.Second

                        ' Each part is padded to two digits: month 3, day 7 and 9:05:00 give mm
                        ' 03, dd 07 and timeX 090500. This keeps the Substring positions used by
                        ' every consumer fixed.
                        If (mm.Length = 1) Then
                            mm = mm.Insert(0, "0")
                        End If
                        If (dd.Length = 1) Then
                            dd = dd.Insert(0, "0")
                        End If
                        If (h.Length = 1) Then
                            h = h.Insert(0, "0")
                        End If
                        If (m.Length = 1) Then
                            m = m.Insert(0, "0")
                        End If
                        If (s.Length = 1) Then
                            s = s.Insert(0, "0")
                        End If

                        ' dateList uses yyyy-MM-dd, which findLastday, PlotYahoo, timeperiod and
                        ' d3datelists take apart by position or by the dash separator.
                        Dim dateX As String = DateTimeResult.Year & "-" & mm & "-" & dd
                        Dim d3dateX As String = dd & "-" & mm & "-" & DateTimeResult.Year
                        Dim timeX As String = h & m & s
                        dateList.Add(dateX)
                        d3dateList.Add(d3dateX)
                        timeList.Add(timeX)

                    Next
                Else
                    ' A non-200 status keeps the cleared lists and blanks the symbol and name, so
                    ' other code sees no loaded symbol.
                    currentsymbol = ""
                    currentname = ""
                End If
                http.Abort()
                Return StatusCode
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Loads intraday records for the symbol from the MetaLib directory realdir, keeping only the
    ''' last few days. Returns 200 on success; 0 for an empty or unknown symbol or any exception;
    ''' and 100 when the file is judged too short. The lists are cleared before the directory is
    ''' opened.
    ''' </summary>
    Public Function metaday(ByVal stock As String, ByVal name As String, ByVal realdir As String)

        Dim objMetaLib As New TradingTools.MetaLib
        Try
            If stock = "" Then
                Return 0

            Else
                dateList.Clear()
                d3dateList.Clear()
                timeList.Clear()
                openList.Clear()
                highList.Clear()
                lowList.Clear()
                closeList.Clear()
                volList.Clear()
                endList.Clear()

                objMetaLib.OpenDirectory(realdir, IO.FileAccess.Read)

                If Not objMetaLib.OpenSecuritySymbol(stock) Then
                    currentsymbol = ""
                    currentname = ""
                    objMetaLib.CloseDirectory()
                    Return 0
                End If

                currentsymbol = stock
                currentname = name

                objMetaLib.SeekForLastRecord()
                Dim objPriceRecord As TradingTools.PriceRecord = objMetaLib.ReadPriceRecord()
                Dim lastDate As String = objPriceRecord.Date.MLDate
                ' MLDate is read as yyyyMMdd digits; the three parts are joined with dashes and
                ' converted to Date by Visual Basic's string conversion.
                Dim yestdate() As String = {lastDate.Substring(0, 4), lastDate.Substring(4, 2), lastDate.Substring(6, 2)}
                Dim yestdate_2 As Date = Join(yestdate, "-")

                objMetaLib.SeekForFirstRecord()
                ' Right after SeekForFirstRecord, PriceRecordsLeft is the number of records in the
                ' file, despite the name firstDate.
                Dim firstDate As Integer = objMetaLib.PriceRecordsLeft
                objMetaLib.Seek(1)
                Dim objPriceRecord1 As TradingTools.PriceRecord = objMetaLib.ReadPriceRecord

                Dim checkDate As String = objPriceRecord1.Date.MLDate
                ' Returns 100 when the record read after Seek(1) has the same date as the last
                ' record and the file holds fewer than 120 records.
                If checkDate = lastDate And firstDate < 120 Then
                    Return 100
                End If
                objMetaLib.Seek(-1)


                While objMetaLib.PriceRecordsLeft > 0

                    Dim objPriceRecord2 As TradingTools.PriceRecord = objMetaLib.ReadPriceRecord
                    Dim nowDate = objPriceRecord2.Date.MLDate
                    Dim ndate() As String = {nowDate.Substring(0, 4), nowDate.Substring(4, 2), nowDate.Substring(6, 2)}
                    Dim ndate_2 As Date = Join(ndate, "-")

                    Dim d3dateX As String = nowDate.Substring(6, 2) & "-" & nowDate.Substring(4, 2) & "-" & nowDate.Substring(0, 4)
                    Dim dateX As String = Join(ndate, "-")
                    Dim timeX As String = objPriceRecord2.Time
                    ' A time stored with a single-digit hour has five characters, such as 91500,
                    ' and gets a leading zero to match the HHmmss form used by the web loaders.
                    If timeX.Length = 5 Then
                        timeX = timeX.Insert(0, "0")
                    End If

                    ' Keeps bars dated less than five days before the last record. With the last
                    ' record on day D, days D-4 through D pass and D-5 does not, because the test
                    ' is strictly greater.
                    If (ndate_2.ToOADate > (yestdate_2.ToOADate - 5)) Then
                        dateList.Add(dateX)
                        d3dateList.Add(d3dateX)
                        timeList.Add(timeX)
                        openList.Add(objPriceRecord2.Open)
                        closeList.Add(objPriceRecord2.Close)
                        highList.Add(objPriceRecord2.High)
                        lowList.Add(objPriceRecord2.Low)
                        endList.Add(objPriceRecord2.Close)
                        volList.Add(objPriceRecord2.Volume)
                    End If

                End While
                objMetaLib.CloseDirectory()
                Return 200

            End If
        Catch e As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Loads daily records for the symbol from eoddir and gives each bar the fixed time 091500 so
    ''' it fits the HHmmss layout. Return codes follow metaday: 200 on success, 0 for an empty or
    ''' unknown symbol or an exception, and 100 for a short file.
    ''' </summary>
    Public Function metadaily(ByVal stock As String, ByVal name As String, ByVal eoddir As String)

        Dim objMetaLib As New TradingTools.MetaLib
        Try
            If stock = "" Then
                Return 0

            Else
                dateList.Clear()
                d3dateList.Clear()
                timeList.Clear()
                openList.Clear()
                highList.Clear()
                lowList.Clear()
                closeList.Clear()
                volList.Clear()
                endList.Clear()

                objMetaLib.OpenDirectory(eoddir, IO.FileAccess.Read)

                If Not objMetaLib.OpenSecuritySymbol(stock) Then
                    currentsymbol = ""
                    currentname = ""
                    objMetaLib.CloseDirectory()
                    Return 0
                End If

                currentsymbol = stock
                currentname = name

                objMetaLib.SeekForFirstRecord()
                ' A file with fewer than 120 records returns 100 without filling any list.
                If objMetaLib.PriceRecordsLeft < 120 Then
                    Return 100
                End If
                ' When more than 1200 records exist, the surplus is passed to Seek before reading;
                ' for example, 1500 records give Seek(300).
                If objMetaLib.PriceRecordsLeft > (120 * 10) Then
                    objMetaLib.Seek(objMetaLib.PriceRecordsLeft - (120 * 10))
                End If
                While objMetaLib.PriceRecordsLeft > 0

                    Dim objPriceRecord3 As TradingTools.PriceRecord = objMetaLib.ReadPriceRecord
                    Dim nowDate = objPriceRecord3.Date.MLDate
                    Dim ndate() As String = {nowDate.Substring(0, 4), nowDate.Substring(4, 2), nowDate.Substring(6, 2)}
                    Dim ndate_2 As Date = Join(ndate, "-")

                    Dim d3dateX As String = nowDate.Substring(6, 2) & "-" & nowDate.Substring(4, 2) & "-" & nowDate.Substring(0, 4)
                    Dim dateX As String = Join(ndate, "-")
                    dateList.Add(dateX)
                    d3dateList.Add(d3dateX)
                    timeList.Add("091500")
                    openList.Add(objPriceRecord3.Open)
                    closeList.Add(objPriceRecord3.Close)
                    highList.Add(objPriceRecord3.High)
                    lowList.Add(objPriceRecord3.Low)
                    endList.Add(objPriceRecord3.Close)
                    volList.Add(objPriceRecord3.Volume)

                End While
                objMetaLib.CloseDirectory()
                Return 200

            End If
        Catch e As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Bar count used as the loop bound by the plot, merge and indicator code. It reads endList, so
    ''' it follows any trimming of endList, such as the RemoveRange in the plot setup methods.
    ''' </summary>
    Public Function countlist()
        Dim listcount As Integer = endList.Count
        Try
            Return listcount
        Catch e As Exception

        End Try
    End Function

    ''' <summary>
    ''' Styles the chart on Form1 and fixes its axes for the last day of data. findLastday runs
    ''' first, on the untrimmed lists. The x axis then starts at 09:00 on the last date, and the y
    ''' axis spans the lowest to the highest close of that day. Exceptions are caught and ignored.
    ''' </summary>
    Public Function plotsetup()
        Dim allday_font As New Font("Arial", 16, FontStyle.Bold Or FontStyle.Italic)
        Try
            Dim lastdayposition = findLastday()
            Form1.XyChartNETCtl3.ClearChartData()

            With Form1.XyChartNETCtl3
                .LogEvent.DisplayErrorMsg = False
                .Title.Font = allday_font
                .Title.Color = Color.Blue
                .ZoomWindowColor = Color.Yellow

                .Gradient.GradientOption = 1
                .Gradient.StartColor = Color.White
                .Gradient.EndColor = Color.White
                .Gradient.Orientation = XYChartNet.XYChartNETCtl.OrientationOptions.Horizontal

                .Plot.Transparent = True
                .Plot.Border.LineOption = XYChartNet.XYChartNETCtl.LineOptions.Off

                .Toolbar.Visible = True
                .Toolbar.BackColor = Color.LightGray
                .Toolbar.Dock = XYChartNet.XYChartNETCtl.PositionOptions.Top

                .Legend.Visible = True
                .Legend.BorderVisible = False
                .Legend.YScaleVisible = False

                With .Crosshairs
                    .YCoordInLegend = True
                    .Color = Color.Lime
                    .Width = XYChartNet.XYChartNETCtl.WidthOptions.Thin2
                    .CoordsBackcolor = Color.Lime
                    .HorizontalVisible = True
                    .VerticalVisible = True
                End With

                With .XAxis(0).Grid
                    .LineOption = 1
                    .LineColor = Color.Green
                End With

                With .YAxis(0).Grid
                    .LineOption = 1
                    .LineColor = Color.Green
                End With

                With .Profile(0)
                    .XScale = 0
                    .YScale = 0
                    .LineOption = 1
                    .LineWidth = 3
                    .LineStyle = 1
                    .MarkerOption = False
                    .LineColor = Color.Blue
                    .Label = " "
                End With

                With .XAxis(0).Scale
                    .DateTimeFormat = "h:mm"
                    .ScaleMode = 1

                    ' dateX is the last bar's yyyy-MM-dd date, which the DateTime constructors
                    ' below split by fixed positions into year, month and day.
                    Dim dateX As String = dateList(dateList.Count - 1)

                    ' x is the Unix time of 09:00 on that date. The DateTime is passed through
                    ' ToString before conversion, so ichart.DateTimeToUnixTimestamp receives text.
                    Dim x As Long = ichart.DateTimeToUnixTimestamp(New DateTime(dateX.Substring(0, 4), dateX.Substring(5, 2), dateX.Substring(8, 2), "09", "00", "00").ToString)
                    Dim y As Int32 = 23700

                    Dim timeX As String = timeList(timeList.Count - 1)
                    Dim z As Int64 = ichart.DateTimeToUnixTimestamp(New DateTime(dateX.Substring(0, 4), dateX.Substring(5, 2), dateX.Substring(8, 2), timeX.Substring(0, 2), timeX.Substring(2, 2), timeX.Substring(4, 2)).ToString)

                    ' y is the window length in seconds and grows only when the last bar z falls
                    ' past it. Example: a last bar 25000 seconds after 09:00 makes y = 25000 +
                    ' 1000 = 26000.
                    If z - x > y Then
                        y = z - x + 1000
                    End If

                    .ScaleManualMin = ichart.UnixTimestampToDateTime(x).ToOADate
                    .ScaleManualMax = ichart.UnixTimestampToDateTime(x + y).ToOADate
                    .Label = "Intraday [" & ichart.UnixTimestampToDateTime(z) & "]"

                End With

                With .YAxis(0).Scale
                    .Visible = True
                    .LabelVertical = "Closing Value"
                    .LabelColor = Color.Black
                    .TicksColor = Color.Black
                    .ScaleMode = 1

                    ' Dropping the first lastdayposition entries leaves only the last day in these
                    ' four lists; openList, highList, lowList and volList keep their earlier
                    ' length.
                    endList.RemoveRange(0, lastdayposition)
                    dateList.RemoveRange(0, lastdayposition)
                    timeList.RemoveRange(0, lastdayposition)
                    closeList.RemoveRange(0, lastdayposition)
                    ' Sorting endList by value puts the lowest close first and the highest last,
                    ' which sets the y range; endList is no longer in time order after this.
                    endList.Sort(byValue)

                    .ScaleManualMax = endList.Item(endList.Count - 1)
                    .ScaleManualMin = endList.Item(0)
                End With

                .NumProfiles = 1
                .Profile(0).NumSamples = endList.Count - 1

                .XAxis(0).Scale.FormatStyle = XYChartNet.XYChartNETCtl.FormatStyles.Notation
                .Title.Label = currentname

            End With

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Returns 1 plus the index of the last bar whose next bar has a later date, the number of bars
    ''' before the last day, or 0 with no change. Dates A, A, A, B, B give 3.
    ''' </summary>
    Public Function findLastday()
        Dim serialstockprice As Integer = 0
        Dim lastdayposition As Integer = 0
        Dim y As Integer = countlist() - 1

        Try
            While serialstockprice < y

                ' Each neighbouring pair of yyyy-MM-dd strings is converted to Date by Visual
                ' Basic's conversion. An empty list makes y = -1, so the loop never runs and 0 is
                ' returned.
                Dim olddate1 As Date = dateList(serialstockprice)
                Dim newdate1 As Date = dateList(serialstockprice + 1)

                If olddate1.ToOADate < newdate1.ToOADate Then
                    lastdayposition = serialstockprice + 1
                End If

                serialstockprice = serialstockprice + 1
            End While
            Return lastdayposition
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Sends the loaded bars to the Form1 chart as rows of OLE Automation date and close. It loops
    ''' countlist() times over dateList, timeList and closeList, so after plotsetup it draws only
    ''' the last day.
    ''' </summary>
    Public Function PlotYahoo()
        Try

            ' Visual Basic array bounds are upper bounds, so the array has countlist() + 1 rows;
            ' the final row is never written and holds 0, 0.
            Dim OneD_series(countlist(), 1) As Double
            Dim index As Integer = 0
            Dim index2 As Integer = 0
            While index < countlist()

                Dim DateX As String = dateList(index)
                Dim timeX As String = timeList(index)
                If timeX.Length = 5 Then
                    timeX = timeX.Insert(0, "0")
                End If
                timeX = timeX.Insert(2, ":")
                timeX = timeX.Insert(5, ":")
                timeX = timeX.Insert(0, " ")
                ' Example: time 093000 becomes " 09:30:00" after the inserts, giving the text
                ' yyyy-MM-dd 09:30:00. Visual Basic converts that to a DateTime before ToOADate
                ' gives the x value.
                Dim dtX As DateTime = DateX & timeX
                OneD_series(index2, 0) = dtX.ToOADate
                OneD_series(index2, 1) = closeList(index)
                index = index + 1
                index2 = index2 + 1
            End While

            ' Assigning ChartData replaces the whole series, and Refresh redraws the control with
            ' it.
            Form1.XyChartNETCtl3.ChartData = OneD_series
            Form1.XyChartNETCtl3.Refresh()
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Same chart setup as plotsetup, applied to the chart on Form4 for MetaLib data. Like
    ''' plotsetup, it trims dateList, timeList, closeList and endList to the last day, so
    ''' PlotMetachart must run after it.
    ''' </summary>
    Public Function PlotMetasetup()
        Dim allday_font As New Font("Arial", 16, FontStyle.Bold Or FontStyle.Italic)
        Try
            Dim lastdayposition = findLastday()
            Form4.XyChartNETCtl3.ClearChartData()

            With Form4.XyChartNETCtl3
                .LogEvent.DisplayErrorMsg = False
                .Title.Font = allday_font
                .Title.Color = Color.Blue
                .ZoomWindowColor = Color.Yellow

                .Gradient.GradientOption = 1
                .Gradient.StartColor = Color.White
                .Gradient.EndColor = Color.White
                .Gradient.Orientation = XYChartNet.XYChartNETCtl.OrientationOptions.Horizontal

                .Plot.Transparent = True
                .Plot.Border.LineOption = XYChartNet.XYChartNETCtl.LineOptions.Off

                .Toolbar.Visible = True
                .Toolbar.BackColor = Color.LightGray
                .Toolbar.Dock = XYChartNet.XYChartNETCtl.PositionOptions.Top

                .Legend.Visible = True
                .Legend.BorderVisible = False
                .Legend.YScaleVisible = False

                With .Crosshairs
                    .YCoordInLegend = True
                    .Color = Color.Lime
                    .Width = XYChartNet.XYChartNETCtl.WidthOptions.Thin2
                    .CoordsBackcolor = Color.Lime
                    .HorizontalVisible = True
                    .VerticalVisible = True
                End With

                With .XAxis(0).Grid
                    .LineOption = 1
                    .LineColor = Color.Green
                End With

                With .YAxis(0).Grid
                    .LineOption = 1
                    .LineColor = Color.Green
                End With

                With .Profile(0)
                    .XScale = 0
                    .YScale = 0
                    .LineOption = 1
                    .LineWidth = 3
                    .LineStyle = 1
                    .MarkerOption = False
                    .LineColor = Color.Blue
                    .Label = " "
                End With

                With .XAxis(0).Scale
                    .DateTimeFormat = "h:mm"
                    .ScaleMode = 1

                    Dim dateX As String = dateList(dateList.Count - 1)
                    Dim x As Long = ichart.DateTimeToUnixTimestamp(New DateTime(dateX.Substring(0, 4), dateX.Substring(5, 2), dateX.Substring(8, 2), "09", "00", "00").ToString)
                    Dim y As Int32 = 23700

                    Dim timeX As String = timeList(timeList.Count - 1)
                    Dim z As Int64 = ichart.DateTimeToUnixTimestamp(New DateTime(dateX.Substring(0, 4), dateX.Substring(5, 2), dateX.Substring(8, 2), timeX.Substring(0, 2), timeX.Substring(2, 2), timeX.Substring(4, 2)).ToString)

                    If z - x > y Then
                        y = z - x + 1000
                    End If

                    .ScaleManualMin = ichart.UnixTimestampToDateTime(x).ToOADate
                    .ScaleManualMax = ichart.UnixTimestampToDateTime(x + y).ToOADate
                    .Label = "Intraday [" & ichart.UnixTimestampToDateTime(z) & "]"

                End With

                With .YAxis(0).Scale
                    .Visible = True
                    .LabelVertical = "Closing Value"
                    .LabelColor = Color.Black
                    .TicksColor = Color.Black
                    .ScaleMode = 1

                    endList.RemoveRange(0, lastdayposition)
                    dateList.RemoveRange(0, lastdayposition)
                    timeList.RemoveRange(0, lastdayposition)
                    closeList.RemoveRange(0, lastdayposition)
                    ' Sort() uses the default comparer instead of byValue, so it relies on every
                    ' close in endList being of one mutually comparable type.
                    endList.Sort()

                    .ScaleManualMax = endList.Item(endList.Count - 1)
                    .ScaleManualMin = endList.Item(0)
                End With

                .NumProfiles = 1
                .Profile(0).NumSamples = endList.Count - 1

                .XAxis(0).Scale.FormatStyle = XYChartNet.XYChartNETCtl.FormatStyles.Notation
                .Title.Label = currentname

            End With

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Draws the trimmed bars on the Form4 chart in the same row layout as PlotYahoo: OLE date in
    ''' column 0, close in column 1.
    ''' </summary>
    Public Function PlotMetachart()
        Try

            Dim OneD_series(countlist(), 1) As Double
            Dim index As Integer = 0
            Dim index2 As Integer = 0
            While index < countlist()

                Dim DateX As String = dateList(index)
                Dim timeX As String = timeList(index)
                If timeX.Length = 5 Then
                    timeX = timeX.Insert(0, "0")
                End If
                timeX = timeX.Insert(2, ":")
                timeX = timeX.Insert(5, ":")
                timeX = timeX.Insert(0, " ")
                Dim dtX As DateTime = DateX & timeX
                OneD_series(index2, 0) = dtX.ToOADate
                OneD_series(index2, 1) = closeList(index)
                index = index + 1
                index2 = index2 + 1
            End While

            Form4.XyChartNETCtl3.ChartData = OneD_series
            Form4.XyChartNETCtl3.Refresh()
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Fetches two years of daily closes plus unadjusted open, high and low from the spark
    ''' endpoint. Returns 200 on success; 500 for a non-200 status or fewer than 10 closes; and 501
    ''' when any exception is raised. The symbol and name are stored before the request, so they
    ''' stay set even when it fails.
    ''' </summary>
    Public Function download(ByVal stock As String, ByVal name As String)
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

            currentsymbol = stock
            currentname = name

            Dim http As HttpWebRequest = WebRequest.Create("https://partner-query.finance.yahoo.com/v7/finance/spark?symbols=" & stock & "&range=2y&interval=1d&indicators=close&includeTimestamps=false&includePrePost=false&corsDomain=finance.yahoo.com")
            http.CookieContainer = ichart.cookiejar
            http.UserAgent = "Mozilla/5.0 (Windows NT 5.1; rv:2.0.1) Gecko/20100101 Firefox/4.0.1"
            http.Accept = "*/*"
            http.Referer = "https://finance.yahoo.com/quote/" & stock & "/history?p=" & stock
            http.Proxy = Nothing
            http.Timeout = 20000
            ' There is no fallback request here; an error status throws from GetResponse and leads
            ' to the 501 return.
            Dim WebResponse As HttpWebResponse = http.GetResponse()
            Dim StatusCode As Integer = 0
            If Not WebResponse Is Nothing Then
                StatusCode = CType(WebResponse.StatusCode, HttpStatusCode)
            End If

            If (StatusCode = 200) Then

                Dim stream1 As New IO.StreamReader(WebResponse.GetResponseStream)
                Dim line = stream1.ReadLine
                Dim result As String = ""

                Do While Not line Is Nothing

                    result = result & line
                    line = stream1.ReadLine()

                Loop

                Dim doc As XmlDocument = JsonConvert.DeserializeXmlNode(result, "result")
                Dim closelistX As XmlNodeList = doc.GetElementsByTagName("close")
                For Each node As XmlNode In closelistX
                    If Not node.InnerText Is "" Then
                        closeList.Add(node.InnerText)
                        endList.Add(node.InnerText)
                    Else
                        closeList.Add(If(closeList.Count > 0, closeList.Item(closeList.Count - 1), closelistX.Cast(Of XmlNode).First(Function(n) n.InnerText <> "").InnerText))
                        endList.Add(closeList.Item(closeList.Count - 1))
                    End If
                Next

                ' Open, high and low come from the unadjopen, unadjhigh and unadjlow arrays, while
                ' close comes from the close array read above.
                Dim openlistX As XmlNodeList = doc.GetElementsByTagName("unadjopen")
                For Each node As XmlNode In openlistX
                    If IsNumeric(node.InnerText) Then
                        openList.Add(node.InnerText)
                    Else
                        openList.Add(closeList.Item(openList.Count))
                    End If
                Next

                Dim highlistX As XmlNodeList = doc.GetElementsByTagName("unadjhigh")
                For Each node As XmlNode In highlistX
                    If IsNumeric(node.InnerText) Then
                        highList.Add(node.InnerText)
                    Else
                        highList.Add(closeList.Item(highList.Count))
                    End If
                Next

                Dim lowlistX As XmlNodeList = doc.GetElementsByTagName("unadjlow")
                For Each node As XmlNode In lowlistX
                    If IsNumeric(node.InnerText) Then
                        lowList.Add(node.InnerText)
                    Else
                        lowList.Add(closeList.Item(lowList.Count))
                    End If
                Next

                Dim timelistX As XmlNodeList = doc.GetElementsByTagName("timestamp")
                For Each node As XmlNode In timelistX
                    Dim DateTimeResult As DateTime = ichart.UnixTimestampToDateTime(node.InnerText).ToLocalTime
                    Dim mm As String = DateTimeResult.Month
                    Dim dd As String = DateTimeResult.Day
                    Dim h As String = DateTimeResult.Hour
                    Dim m As String = DateTimeResult.Minute
                    Dim s As String = DateTimeResult.Second

                    If (mm.Length = 1) Then
                        mm = mm.Insert(0, "0")
                    End If
                    If (dd.Length = 1) Then
                        dd = dd.Insert(0, "0")
                    End If
                    If (h.Length = 1) Then
                        h = h.Insert(0, "0")
                    End If
                    If (m.Length = 1) Then
                        m = m.Insert(0, "0")
                    End If
                    If (s.Length = 1) Then
                        s = s.Insert(0, "0")
                    End If

                    Dim dateX As String = DateTimeResult.Year & "-" & mm & "-" & dd
                    Dim d3dateX As String = dd & "-" & mm & "-" & DateTimeResult.Year
                    Dim timeX As String = h & m & s
                    dateList.Add(dateX)
                    d3dateList.Add(d3dateX)
                    ' Every daily bar gets the fixed time 091500 and a volume of 0, one of each
                    ' per timestamp, so timeList and volList keep the same length as dateList.
                    timeList.Add("091500")
                    volList.Add(0)
                Next
            Else
                StatusCode = 500

            End If
            http.Abort()
            ' Fewer than 10 closes turns even a 200 response into 500.
            If (closeList.Count < 10) Then
                StatusCode = 500
            End If
            Return StatusCode

        Catch ex As Exception
            Return 501
        End Try

    End Function

    ''' <summary>
    ''' Fetches bars covering ichart.timeinterval * ichart.period days plus 74 more. Returns 200 on
    ''' success, 500 for a non-200 status and 501 on any exception. The startdate and enddate
    ''' parameters are always overwritten before use, so values passed in have no effect.
    ''' </summary>
    Public Function DownloadChartHistory(ByVal stock As String, ByVal name As String, Optional ByVal interval As Integer = 1, Optional ByVal startdate As Integer = 0, Optional ByVal enddate As Integer = 0)

        Dim result As String = ""

        Dim sr As StreamReader
        Dim http As HttpWebRequest
        Dim WebResponse As HttpWebResponse
        Dim StatusCode As Integer = 0

        Dim todaydate As Date = Date.Today
        Dim todaydouble As Double = todaydate.ToOADate

        Dim y, m, d, dayofyear, currentmonth, currentday As Integer
        Dim currentyear As Integer = todaydate.Year
        dayofyear = todaydate.DayOfYear
        Dim months, days

        Dim intra As String = "1d"

        ' Maps the interval codes 1, 2, 5, 20 and 60 to the service's interval text; any other
        ' value keeps 1d.
        If (interval = 2) Then
            intra = "5d"
        ElseIf (interval = 5) Then
            intra = "1wk"
        ElseIf (interval = 20) Then
            intra = "1mo"
        ElseIf (interval = 60) Then
            intra = "3mo"
        End If

        ' Example: timeinterval 1 and period 300 give days = 300 + 74 = 374, so the start date is
        ' 374 days before today and years = Math.Round(374 / 365) = 1, and the first request asks
        ' for range 1y.
        days = (ichart.timeinterval * ichart.period) + 75 - 1
        months = todaydouble - days
        Dim monthsX As Date = Date.FromOADate(months)
        y = monthsX.Year
        m = monthsX.Month
        d = monthsX.Day

        currentyear = todaydate.Year
        currentmonth = todaydate.Month
        currentday = todaydate.Day

        ' Math.Round uses banker's rounding by default, so 2.5 years becomes 2 and 1.5 becomes 2.
        Dim years As Integer = Math.Round(days / 365, 0)

        ' period1 starts at 01:00 on the start date and period2 ends at 22:00 today; only the
        ' fallback request uses them.
        startdate = ichart.DateTimeToUnixTimestamp(New DateTime(y, m, d, "01", "00", "00").ToString)
        enddate = ichart.DateTimeToUnixTimestamp(New DateTime(currentyear, currentmonth, currentday, "22", "00", "00").ToString)

        ' The lists are cleared only after the dates are worked out and before any request is
        ' made.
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
            http = WebRequest.Create("https://query1.finance.yahoo.com/v8/finance/chart/" & stock & "?region=US&lang=en-US&includePrePost=false&interval=" & intra & "&useYfid=true&range=" & years & "y&corsDomain=finance.yahoo.com&.tsrc=finance")
            http.CookieContainer = ichart.cookiejar
            http.UserAgent = "Mozilla/5.0 (Windows NT 5.1; rv:2.0.1) Gecko/20100101 Firefox/4.0.1"
            http.Accept = "*/*"
            http.Referer = "https://finance.yahoo.com/chart/" & stock & "?ltr=1"
            http.Proxy = Nothing
            http.Timeout = 25000
            Try
                WebResponse = http.GetResponse()
            Catch e As Exception
                http.Abort()

                http = WebRequest.Create("https://query2.finance.yahoo.com/v8/finance/chart/" & stock & "?formatted=true&crumb=YOUR_CRUMB&lang=en-US&region=US&period1=" & startdate & "&period2=" & enddate & "&interval=" & intra & "&events=div%7Csplit&corsDomain=finance.yahoo.com")
                http.CookieContainer = ichart.cookiejar
                http.UserAgent = "Mozilla/5.0 (Windows NT 5.1; rv:2.0.1) Gecko/20100101 Firefox/4.0.1"
                http.Accept = "*/*"
                http.Referer = "https://finance.yahoo.com/chart/" & stock & "?ltr=1"
                http.Proxy = Nothing
                http.Timeout = 25000
                WebResponse = http.GetResponse()
            End Try


            If Not WebResponse Is Nothing Then
                StatusCode = CType(WebResponse.StatusCode, HttpStatusCode)
            End If

            If (StatusCode = 200) Then
                currentsymbol = stock
                currentname = name.Replace("'", "")

                sr = New IO.StreamReader(WebResponse.GetResponseStream)
                Dim line = sr.ReadLine

                Do While line IsNot Nothing
                    result = result & line
                    line = sr.ReadLine()
                Loop

                Dim doc As XmlDocument = JsonConvert.DeserializeXmlNode(result, "result")

                Dim closelistX As XmlNodeList = doc.GetElementsByTagName("close")
                For Each node As XmlNode In closelistX
                    If Not node.InnerText Is "" Then
                        closeList.Add(node.InnerText)
                        endList.Add(node.InnerText)
                    Else
                        closeList.Add(If(closeList.Count > 0, closeList.Item(closeList.Count - 1), closelistX.Cast(Of XmlNode).First(Function(n) n.InnerText <> "").InnerText))
                        endList.Add(closeList.Item(closeList.Count - 1))
                    End If
                Next

                Dim openlistX As XmlNodeList = doc.GetElementsByTagName("open")
                For Each node As XmlNode In openlistX
                    If IsNumeric(node.InnerText) Then
                        openList.Add(node.InnerText)
                    Else
                        openList.Add(closeList.Item(openList.Count))
                    End If
                Next

                Dim highlistX As XmlNodeList = doc.GetElementsByTagName("high")
                For Each node As XmlNode In highlistX
                    If IsNumeric(node.InnerText) Then
                        highList.Add(node.InnerText)
                    Else
                        highList.Add(closeList.Item(highList.Count))
                    End If
                Next

                Dim lowlistX As XmlNodeList = doc.GetElementsByTagName("low")
                For Each node As XmlNode In lowlistX
                    If IsNumeric(node.InnerText) Then
                        lowList.Add(node.InnerText)
                    Else
                        lowList.Add(closeList.Item(lowList.Count))
                    End If
                Next

                Dim volumelistx As XmlNodeList = doc.GetElementsByTagName("volume")
                For Each node As XmlNode In volumelistx
                    If node.InnerText <> "" Then
                        volList.Add(node.InnerText)
                    Else
                        volList.Add(0)
                    End If
                Next

                Dim timelistX As XmlNodeList = doc.GetElementsByTagName("timestamp")
                For Each node As XmlNode In timelistX
                    Dim DateTimeResult As DateTime = ichart.UnixTimestampToDateTime(node.InnerText).ToLocalTime
                    Dim mm As String = DateTimeResult.Month
                    Dim dd As String = DateTimeResult.Day
                    Dim h As String = DateTimeResult.Hour
                    Dim m1 As String = DateTimeResult.Minute
                    Dim s As String = DateTimeResult.Second

                    If (mm.Length = 1) Then
                        mm = mm.Insert(0, "0")
                    End If
                    If (dd.Length = 1) Then
                        dd = dd.Insert(0, "0")
                    End If
                    If (h.Length = 1) Then
                        h = h.Insert(0, "0")
                    End If
                    If (m1.Length = 1) Then
                        m1 = m1.Insert(0, "0")
                    End If
                    If (s.Length = 1) Then
                        s = s.Insert(0, "0")
                    End If

                    Dim dateX As String = DateTimeResult.Year & "-" & mm & "-" & dd
                    Dim d3dateX As String = dd & "-" & mm & "-" & DateTimeResult.Year
                    Dim timeX As String = h & m1 & s
                    dateList.Add(dateX)
                    d3dateList.Add(d3dateX)
                    ' Every bar gets the fixed time 091500, so the timestamp supplies only the
                    ' date; volumes go to volList in the loop above.
                    timeList.Add("091500")
                Next

            Else
                StatusCode = 500
            End If
            http.Abort()
            Return StatusCode

        Catch ex As Exception
            Return 501
        End Try

    End Function

    ''' <summary>
    ''' Merges consecutive bars into groups of period bars and replaces every list with the merged
    ''' bars. Open comes from the first bar, high is the largest, low the smallest and volume the
    ''' sum. Date, time, close and end come from the group's last bar. Results go into local lists
    ''' and replace the module lists only at the end, so an exception leaves the old bars in place.
    ''' </summary>
    Public Function timeperiod(ByVal period As Integer, Optional ByVal intra As Integer = 1)

        Dim datelistB As New ArrayList
        Dim d3datelistB As New ArrayList
        Dim timelistB As New ArrayList
        Dim openlistB As New ArrayList
        Dim highlistB As New ArrayList
        Dim lowlistB As New ArrayList
        Dim closelistB As New ArrayList
        Dim vollistB As New ArrayList
        Dim endlistB As New ArrayList

        Dim d As Integer = 0
        Dim volume As Integer = 0

        Try
            ' The loop runs while a full group of period bars remains from d; the tail is handled
            ' by shrinking period at the end of each pass.
            While d <= countlist() - period
                Dim headindex As Integer = d + (period - 1)

                ' Walks back from the chunk's last bar until one is dated no later than the
                ' previous merged bar. The chunk then ends z - 1 bars earlier.
                If datelistB.Count > 0 And intra = 1 Then
                    Dim headdate As Date = datelistB(datelistB.Count - 1)
                    Dim testdate As Date = dateList(headindex)

                    If testdate.ToOADate > headdate.ToOADate Then

                        Dim z As Integer = 0

                        ' Example: previous merged date A, period 3, dates from d are A, B, B.
                        ' testdate at d + 2 is B; z = 1 finds B, z = 2 finds A and stops, so
                        ' headindex becomes d + 1 and the group is d to d + 1.
                        While testdate.ToOADate > headdate.ToOADate
                            z = z + 1
                            testdate = dateList(headindex - z)
                        End While
                        headindex = headindex - (z - 1)
                    End If
                End If

                Dim highlistC As New ArrayList
                Dim lowlistC As New ArrayList

                datelistB.Add(dateList(headindex))
                Dim datefinal As String = dateList(headindex)
                Dim datefinale() As String = datefinal.Split("-")
                ' The date is built from the yyyy-MM-dd parts, whatever the culture.
                Dim newdate As Date = New Date(datefinale(0), datefinale(1), datefinale(2))
                d3datelistB.Add(newdate)

                timelistB.Add(timeList(headindex))

                openlistB.Add(openList(d))

                For Each vbList In highlists(d, headindex - d + 1)
                    highlistC.Add(vbList)
                Next

                highlistC.Sort(byValue)
                ' Sorted ascending with byValue, the last entry is the group's highest high.
                highlistB.Add(highlistC(highlistC.Count - 1))

                For Each vblist In lowlists(d, headindex - d + 1)
                    Try
                        ' A low of 0, or one that cannot be compared with 0, is replaced by the
                        ' group's last close before the minimum is taken.
                        If vblist <> 0 Then
                            lowlistC.Add(vblist)
                        Else
                            lowlistC.Add(closeList(headindex))
                        End If
                    Catch ex As Exception
                        lowlistC.Add(closeList(headindex))
                    End Try
                Next

                lowlistC.Sort(byValue)
                lowlistB.Add(lowlistC.Item(0))

                closelistB.Add(closeList(headindex))
                endlistB.Add(endList(headindex))

                For Each vblist In vollists(d, headindex - d + 1)
                    Try
                        ' Volumes are summed with late binding; entries that cannot be added are
                        ' skipped without affecting the rest.
                        volume = volume + vblist
                    Catch ex As Exception

                    End Try
                Next
                vollistB.Add(volume)
                volume = 0

                highlistC.Clear()
                lowlistC.Clear()

                ' The next group starts right after this group's last bar, so no bar is counted
                ' twice.
                d = headindex + 1

                ' When fewer than period bars remain, period shrinks to the rest so the tail
                ' becomes one last group. Example: 10 bars with period 3 give groups 0-2, 3-5 and
                ' 6-8; then d = 9 sets period to 1 and bar 9 forms the final group.
                If d > countlist() - period Then

                    If countlist() - d > 0 Then

                        period = countlist() - d

                    End If
                End If
            End While

            ' clearall empties every list before the merged bars are copied in, keeping all lists
            ' the same length.
            clearall()

            dateList.AddRange(datelistB)
            d3dateList.AddRange(d3datelistB)

            timeList.AddRange(timelistB)
            openList.AddRange(openlistB)
            highList.AddRange(highlistB)
            lowList.AddRange(lowlistB)
            closeList.AddRange(closelistB)
            volList.AddRange(vollistB)
            endList.AddRange(endlistB)

        Catch e As Exception

        End Try
    End Function

    ''' <summary>
    ''' Empties all nine bar lists; the indicator lists filled by create are left as they are.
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
    ''' Returns entries m through m + n - 1. GetRange throws when that span leaves the list, and the
    ''' Catch then makes the function return Nothing. The other range accessors below follow the
    ''' same rule for their lists.
    ''' </summary>
    Public Function datelists(ByVal m As Integer, ByVal n As Integer)
        Try
            Return dateList.GetRange(m, n)
        Catch e As Exception

        End Try
    End Function

    ''' <summary>
    ''' Returns n date labels from m in the format chosen by Form13.pdata: dd Mon yyyy for Daily, or
    ''' dd-Mon-yyyy hh:mm.ss AM or PM for Intraday. These are the patterns GetJsonString parses
    ''' back. For any other mode, the stored d3dateList entries are returned.
    ''' </summary>
    Public Function d3datelists(ByVal m As Integer, ByVal n As Integer)
        Try
            Dim d3datelist2 As ArrayList = d3dateList.GetRange(m, n)

            If (String.Equals(Form13.pdata, "Daily") = True) Then
                d3datelist2.Clear()
                Dim datelist2 As ArrayList = dateList.GetRange(m, n)
                For Each listx As String In datelist2
                    listx = listx.Replace("-", "")
                    ' MonthName with True gives the abbreviated month name of the current culture,
                    ' which StrConv puts into proper case.
                    d3datelist2.Add(listx.Substring(6, 2) & " " & StrConv(MonthName(listx.Substring(4, 2), True), Microsoft.VisualBasic.VbStrConv.ProperCase) & " " & listx.Substring(0, 4))
                Next
            End If

            If (String.Equals(Form13.pdata, "Intraday") = True) Then
                d3datelist2.Clear()
                Dim datelist2 As ArrayList = dateList.GetRange(m, n)
                Dim timelist2 As ArrayList = timelists(m, n)
                Dim timec As Integer = 0
                For Each listx As String In datelist2
                    listx = listx.Replace("-", "")
                    Dim timex As String = timelist2(timec)
                    ' A time that is not numeric is shown as 09:15.00 AM, and a five-digit time
                    ' gets its leading zero back first.
                    If Not IsNumeric(timex) Then
                        timex = "091500"
                    End If
                    If timex.Length = 5 Then
                        timex = timex.Insert(0, "0")
                    End If

                    Dim hours() As String = {timex.Substring(0, 2), timex.Substring(2, 2)}
                    Dim ampm As String
                    Dim hour2 As String
                    ' The two-digit hour text is compared as a number. Examples: 091500 gives
                    ' 09:15.00 AM, 143005 gives 02:30.05 PM, and 120000 gives hour 0, shown as 12,
                    ' so 12:00.00 PM.
                    If timex.Substring(0, 2) < 12 Then
                        ampm = " AM"
                        hour2 = timex.Substring(0, 2)
                    Else
                        ampm = " PM"
                        hour2 = timex.Substring(0, 2) - 12
                        If hour2 = 0 Then
                            hour2 = 12
                        End If
                        If (hour2.Length = 1) Then
                            hour2 = hour2.Insert(0, "0")
                        End If
                    End If


                    d3datelist2.Add(listx.Substring(6, 2) & "-" & StrConv(MonthName(listx.Substring(4, 2), True), Microsoft.VisualBasic.VbStrConv.ProperCase) & "-" & listx.Substring(0, 4) & " " & hour2 & ":" & timex.Substring(2, 2) & "." & timex.Substring(4, 2) & ampm)
                    timec = timec + 1
                Next

            End If

            Return d3datelist2
        Catch e As Exception

        End Try
    End Function

    Public Function timelists(ByVal m As Integer, ByVal n As Integer)
        Try
            Return timeList.GetRange(m, n)
        Catch e As Exception

        End Try
    End Function

    ''' <summary>
    ''' Returns n strings from m, each joining the date, the time parts and the close with dashes.
    ''' Example: time 093000 and close 12.5 give the date followed by -09-30-00-12.5. Times must
    ''' have six characters.
    ''' </summary>
    Public Function datetimelists(ByVal m As Integer, ByVal n As Integer)
        Dim datelistX, timelistX, datetime4, pricelist As New ArrayList
        Try
            datelistX = dateList.GetRange(m, n)
            timelistX = timeList.GetRange(m, n)
            pricelist = closeList.GetRange(m, n)

            Dim index = 0

            For Each vblist As String In timelistX
                datetime4.Add(datelistX(index) & "-" & vblist.Substring(0, 2) & "-" & vblist.Substring(2, 2) & "-" & vblist.Substring(4, 2) & "-" & pricelist(index))
                index = index + 1
            Next
            Return datetime4

        Catch e As Exception

        End Try
    End Function

    Public Function openlists(ByVal m As Integer, ByVal n As Integer)
        Try
            Return openList.GetRange(m, n)
        Catch e As Exception

        End Try
    End Function

    Public Function closelists(ByVal m As Integer, ByVal n As Integer)
        Try
            Return closeList.GetRange(m, n)
        Catch e As Exception

        End Try
    End Function

    Public Function highlists(ByVal m As Integer, ByVal n As Integer)
        Try
            Return highList.GetRange(m, n)
        Catch e As Exception

        End Try
    End Function

    Public Function lowlists(ByVal m As Integer, ByVal n As Integer)
        Try
            Return lowList.GetRange(m, n)
        Catch e As Exception

        End Try
    End Function

    Public Function endlists(ByVal m As Integer, ByVal n As Integer)

        Try
            Return endList.GetRange(m, n)
        Catch e As Exception
        End Try
    End Function

    Public Function vollists(ByVal m As Integer, ByVal n As Integer)
        Try
            Return volList.GetRange(m, n)
        Catch e As Exception
        End Try
    End Function

    ''' <summary>
    ''' Computes the indicator series from the closes: an m-bar weighted moving average, an n-bar
    ''' EMA of that average, the percent gap between them, and a p-bar EMA of the gap as the signal
    ''' line. franklin and franklinema read these lists by bar index. closeList must hold at least m
    ''' + n + p - 1 bars, otherwise a GetRange fails and the Catch stops the build partway.
    ''' </summary>
    Public Function create(ByVal m As Integer, ByVal n As Integer, ByVal p As Integer)

        Dim mcount As Integer = 0
        Dim mvalue As Integer = 0
        Dim valuecount As Integer = 1
        Dim nvalue As Integer = 1
        Dim nsum As Integer = 0
        Dim incarray As Double = 0
        Dim seedsum As Double = 0
        Dim pivalue As Double = 0
        Dim newfrankarray As New ArrayList
        Dim frankcount As Integer = 0
        Dim franksum As Double = 0

        Try
            wmalist.Clear()
            wmaema.Clear()
            newfrankarray.Clear()
            frankema.Clear()
            frankarray.Clear()

            ' alpha is the EMA weight; n = 9 gives 0.2, so each new WMA value counts one fifth.
            Dim alpha As Double = 2 / (n + 1) '' Multiply

            Dim multiplier As Integer
            ' nsum is 1 + 2 + ... + m, the sum of the weights; m = 3 gives 6.
            While nvalue < (m + 1)
                nsum = nsum + nvalue
                nvalue = nvalue + 1
            End While

            ' m - 1 leading slots are filled, because the first full m-bar window ends at bar m -
            ' 1.
            While mcount < m - 1
                wmalist.Add(1.79E+308)
                mcount = mcount + 1
            End While

            multiplier = 1

            ' When the last close is under 100, every close is scaled by 10 before summing.
            ' The percent gap computed below does not depend on the scale.
            If closeList(countlist() - 1) < 100 Then
                multiplier = 10
            End If

            ' mcount continues from m - 1 while mvalue starts at 0, so wmalist slot i holds the
            ' average of closes i - m + 1 through i.
            While mcount < countlist()
                For Each vblist In closelists(mvalue, m)
                    ' The oldest close gets weight 1 and the newest weight m. With m = 3, multiplier = 1
                    ' and closes 10, 11, 12 the result is (10 + 22 + 36) / 6 = 11.33.
                    incarray = incarray + (vblist * valuecount * multiplier) ' average * i * 1 + 0 * i * 2 + .......
                    valuecount = valuecount + 1
                Next
                wmalist.Add(incarray / nsum)
                incarray = 0
                valuecount = 1
                mcount = mcount + 1
                mvalue = mvalue + 1
            End While

            ' incarray was reset to 0 after the last window and is reused here as the slot
            ' counter; m + n - 2 filler slots lead up to the seed.
            While (incarray < (m - 1 + (n - 1)))
                wmaema.Add(1.79E+308)
                newfrankarray.Add(1.79E+308)
                incarray = incarray + 1
            End While

            Dim wmaema1, frank1, frank2 As Double

            ' The EMA is seeded with the plain mean of the first n real WMA values.
            For Each wmalist1 In wmalist.GetRange(m - 1, n)
                seedsum = seedsum + wmalist1
            Next

            ' The seed lands at slot m + n - 2, the last of the n averaged values. The oscillator
            ' also gets a filler there, so both lists reach m + n - 1 entries before the update
            ' loop.
            wmaema1 = seedsum / n
            wmaema.Add(wmaema1)
            newfrankarray.Add(1.79E+308)

            incarray = incarray + 1

            While incarray < wmalist.Count
                Dim pid As Double = wmalist.Item(incarray)
                ' Example with alpha 0.2: WMA 110 and previous EMA 100 give 0.2 * 110 + 0.8 * 100
                ' = 102, and the gap is (110 - 102) / 110 * 100 = 7.27.
                pivalue = pid * alpha + wmaema.Item(incarray - 1) * (1 - alpha)
                wmaema.Add(pivalue)
                frank1 = (((pid - pivalue) / pid) * 100)
                newfrankarray.Add(frank1)
                incarray = incarray + 1
            End While

            frankarray.AddRange(newfrankarray)

            ' The signal line starts p - 1 slots after the first oscillator value.
            While (frankcount < (m + (n - 1) + (p - 1)))
                frankema.Add(1.79E+308)
                frankcount = frankcount + 1
            End While

            ' The signal seed is the mean of the first p real oscillator values, at slots m + n -
            ' 1 through m + n + p - 2, and is stored at that last slot. Example: m = 3, n = 2, p =
            ' 2 put the first oscillator value at slot 4 and the signal seed at slot 5.
            For Each frankarray1 In newfrankarray.GetRange(m + n - 1, p)
                franksum = franksum + frankarray1
            Next

            frank2 = (franksum / p)
            frankema.Add(frank2)
            frankcount = frankcount + 1

            ' Same EMA update as for wmaema, with weight 2 / (p + 1); p = 9 gives 0.2.
            Dim frankemasum As Double = 2 / (p + 1)

            While frankcount < newfrankarray.Count

                Dim pid As Double = newfrankarray.Item(frankcount)
                Dim newfrank2 As Double = (pid * frankemasum) + (frankema.Item(frankcount - 1) * (1 - frankemasum))
                frankema.Add(newfrank2)

                frankcount = frankcount + 1

            End While

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Recomputes the percent gap for bar n from wmalist and wmaema instead of reading the stored
    ''' oscillator, giving the same value at real slots; it returns Nothing when n is outside the
    ''' lists.
    ''' </summary>
    Public Function franklin(ByVal n As Integer)
        Try

            Return (((wmalist.Item(n) - wmaema.Item(n)) / wmalist.Item(n)) * 100)

        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Returns the stored signal value for bar n, or Nothing when n is out of range.
    ''' </summary>
    Public Function franklinema(ByVal n As Integer)

        Try
            Return frankema.Item(n)

        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Builds one marker code per bar for the m bars starting at bar n, using Form13.tradetype to
    ''' pick the series and the rule. Codes are 0 for none, 1 and 2 for lows and highs on the
    ''' support list, 3 for buy and 5 for sell, as GetJsonString reads them. The lists filled by
    ''' create must cover bars n through n + m - 1.
    ''' </summary>
    Public Function findpeaks(ByVal n As Integer, ByVal m As Integer, ByVal peakdetect As Double)

        Dim maxvalue, maxindex, minvalue, minindex As Object

        Try

            Dim id As Integer = 0
            Dim pid1 As New ArrayList
            Dim pid2 As New ArrayList
            Dim pid3 As New ArrayList
            Dim peaklist As New ArrayList
            Dim slope As New ArrayList
            Dim comment As String
            Dim comment1 As String
            Dim slopetrue As Integer = -1

            ' tradetype 2 uses the running integral of the oscillator for all three series. Every
            ' other type uses the oscillator for pid1 and pid3, while pid2 takes the signal line.
            If Form13.tradetype = 2 Then

                Dim classicx As New ArrayList
                classicx.AddRange(franklinintegral(n, m)) '50 = number of candlesticks, n = initial search displacement (0 = current candlestick, 5 = search starting from 5 candlesticks onward)

                While id < m
                    pid1.Add(classicx(id)) 'ema, white line
                    pid2.Add(classicx(id)) 'classical line
                    pid3.Add(classicx(id)) 'pivot
                    id = id + 1
                End While

            ElseIf Form13.tradetype = 0 Then

                'buy only

                peakdetect = 1
                ' Type 0 forces peakdetect to 1 here, though its markers are later replaced by the
                ' swing finders.
                While id < m
                    pid1.Add(franklin(n + id)) 'ema, white line
                    pid2.Add(franklinema(n + id)) 'classical line
                    pid3.Add(franklin(n + id)) 'pivot
                    id = id + 1
                End While


            Else
                While id < m
                    pid1.Add(franklin(n + id)) 'ema, white line
                    pid2.Add(franklinema(n + id)) 'classical line
                    pid3.Add(franklin(n + id)) 'pivot
                    id = id + 1
                End While

            End If

            id = 0
            ' After sorting, pid3(0) and pid3(m - 1) are the smallest and largest values of the
            ' window.
            pid3.Sort()
            Dim pid3min As Double = pid3(0)
            Dim pid3max As Double = pid3(m - 1)
            ' The first band around pid1(0) is the whole range times peakdetect; inside the loop
            ' the width is recomputed from the side of zero each value lies on. Example: values
            ' from -2 to 3 with peakdetect 0.1 start with width 0.5, then use 0.3 for positive
            ' values and 0.2 for negative ones.
            Dim pid4 As Double = (pid3max - pid3min) * peakdetect
            Dim pid5 As Double = pid1(0) - pid4
            Dim pid6 As Double = pid1(0) + pid4

            ' peakdetect 0.01 marks troughs 1 and peaks 2, which GetJsonString sends to the
            ' support list; any other value uses 3 and 5, the trade markers.
            If peakdetect = 0.01 Then
                comment = ",1"
                comment1 = ",2"
            Else
                comment = ",3"
                comment1 = ",5"
            End If

            While id < m
                Dim idval As Double = pid1.Item(id)

                If idval > 0 Then
                    pid4 = pid3max * peakdetect
                Else
                    pid4 = (0 - pid3min) * peakdetect
                End If

                ' A value above the band means a rise. If the last move was down, the lowest point
                ' since then is marked; the band is then recentred on this value and tracking
                ' switches to the high.
                If (idval > pid6) Then
                    If (slopetrue = 1) Then
                        Dim justX As String = minindex & comment
                        peaklist.Add(justX)
                    End If
                    pid5 = idval - pid4
                    pid6 = idval + pid4
                    slopetrue = 0
                    maxvalue = idval
                    maxindex = id
                End If
                If maxvalue <= idval Then
                    maxvalue = idval
                    maxindex = id
                End If
                ' A value below the band mirrors that: after a rise, the highest point is marked
                ' and tracking switches to the low. slopetrue starts at -1, so the first crossing
                ' in either direction marks nothing.
                If idval < pid5 Then
                    If slopetrue = 0 Then
                        Dim justX As String = maxindex & comment1
                        peaklist.Add(justX)
                    End If
                    pid6 = idval + pid4
                    pid5 = idval - pid4
                    slopetrue = 1
                    minvalue = idval
                    minindex = id
                End If
                If minvalue >= idval Then
                    minvalue = idval
                    minindex = id
                End If
                slope.Add(0)
                id = id + 1
            End While

            ' Each entry is index,code; the 0 at that index is replaced with the code as text,
            ' keeping the list length at m.
            For Each aid As String In peaklist
                Dim arrayX() As String = aid.Split(",")
                slope.RemoveAt(arrayX(0))
                slope.Insert(arrayX(0), arrayX(1))
            Next

            ' For type 0, all markers so far are discarded and the swing finders run on the
            ' oscillator, with fixed settings for Daily data and adaptive ones otherwise.
            If Form13.tradetype = 0 Then

                slope.Clear()

                If Form13.pdata = "Daily" Then

                    slope.AddRange(FindPeaksAndTroughs(pid1, 3, 0.15, 1, 10))
                Else
                    slope.AddRange(FindPeaksAndTroughsDynamic(
                    pid1,          ' List of prices
                    3,             ' Minimum EMA period (baseEmaPeriod)
                    12,            ' Maximum EMA period (maxEmaPeriod)
                    0.03,          ' Minimum swing percentage (minMinSwing)
                    0.1,           ' Maximum swing percentage (maxMinSwing)
                    5,             ' Lookback for slope (slopeLookback)
                    1,             ' Confirmation bars (confirmBars)
                    10,            ' Breakout bars (breakoutBars)
                    0.02,          ' Threshold for weak slope (weakSlopeThreshold)
                    0.15))         ' Proximity to zero for background market (zeroProximityThreshold)
                End If


            End If

            ' Type 3 marks where the integral crosses zero: negative to positive as 3, positive to
            ' negative as 5. Every other slot from index 1 onward is set to 0, overwriting the
            ' zigzag markers.
            If Form13.tradetype = 3 Then

                Dim slopefran As New ArrayList
                slopefran.AddRange(franklinintegral(n, m))

                Dim index As Integer = 1

                While index < slopefran.Count

                    Try
                        If slopefran(index - 1) < 0 And slopefran(index) > 0 Then
                            slope.RemoveAt(index)
                            slope.Insert(index, "3")
                        ElseIf slopefran(index - 1) > 0 And slopefran(index) < 0 Then
                            slope.RemoveAt(index)
                            slope.Insert(index, "5")
                        Else
                            slope.RemoveAt(index)
                            slope.Insert(index, "0")
                        End If

                    Catch ex As Exception

                    End Try

                    index = index + 1
                End While

            End If

            ' Type 4 marks local lows of the integral as 3 and local highs as 5, and clears the
            ' rest. At the last index, index + 1 is past the end; the exception is caught and that
            ' slot keeps its earlier value.
            If Form13.tradetype = 4 Then
                Dim index As Integer = 1
                Dim slopefran As New ArrayList
                slopefran.AddRange(franklinintegral(n, m))

                While index < slopefran.Count
                    Try
                        If (slopefran(index - 1) > slopefran(index) And slopefran(index) < slopefran(index + 1)) Then
                            slope.RemoveAt(index)
                            slope.Insert(index, "3")
                        ElseIf slopefran(index - 1) < slopefran(index) And slopefran(index) > slopefran(index + 1) Then
                            slope.RemoveAt(index)
                            slope.Insert(index, "5")
                        Else
                            slope.RemoveAt(index)
                            slope.Insert(index, "0")
                        End If
                    Catch ex As Exception

                    End Try

                    index = index + 1
                End While

            End If

            ' Type 5 keeps zigzag buys only where the oscillator is not positive and drops every
            ' zigzag sell, then marks each local high of the integral as 5. The loop stops when
            ' index + 1 passes the end, which throws into the surrounding Try after the last full
            ' check.
            If Form13.tradetype = 5 Then
                Dim index As Integer = 1
                Dim slopefran As New ArrayList
                slopefran.AddRange(franklinintegral(n, m))

                For Each vbpid As String In peaklist
                    Try
                        Dim arrayx As String() = vbpid.Split(",")
                        If arrayx(1) = 3 Then
                            If pid1(arrayx(0)) > 0 Then
                                slope.RemoveAt(arrayx(0))
                                slope.Insert(arrayx(0), "0")
                            End If
                        End If
                        If arrayx(1) = 5 Then
                            slope.RemoveAt(arrayx(0))
                            slope.Insert(arrayx(0), "0")
                        End If
                    Catch ex As Exception

                    End Try
                Next

                Try
                    While index < slopefran.Count
                        If (slopefran(index - 1) < slopefran(index) And slopefran(index) > slopefran(index + 1)) Then
                            slope.RemoveAt(index)
                            slope.Insert(index, "5")
                        End If
                        index = index + 1
                    End While
                Catch ex As Exception

                End Try
            End If

            Return slope

        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Returns a running trapezoid sum of the first m oscillator values from bar n, started from
    ''' the first value itself; entry k adds the average of values k - 1 and k to entry k - 1.
    ''' Example: 2, 4, 6 give 2, 3, 8. An m below 3 makes the index reads fail and the function
    ''' return Nothing.
    ''' </summary>
    Public Function franklinintegral(ByVal n As Integer, ByVal m As Integer)

        Try
            Dim data1, data2 As Object

            Dim franklist As New ArrayList
            Dim franklistx As New ArrayList

            franklist.AddRange(franklinlists(n, m))

            data1 = (franklist(1) + franklist(0)) / 2
            data2 = ((franklist(2) + franklist(1)) / 2) + data1

            franklistx.Add(franklist(0))
            franklistx.Add(data1)
            franklistx.Add(data2)

            data1 = data2
            For b = 3 To (m - 1)
                data2 = ((franklist(b) + franklist(b - 1)) / 2) + data1
                franklistx.Add(data2)
                data1 = data2
            Next

            Return franklistx

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Collects franklin values for bars n through n + m - 1, with any value of 100 or more
    ''' replaced by 0.
    ''' </summary>
    Public Function franklinlists(ByVal n As Integer, ByVal m As Integer)
        Try
            Dim id As Integer = 0
            Dim newfrank As New ArrayList

            While id < m
                If (franklin(n + id) < 100) Then
                    newfrank.Add(franklin(n + id))
                Else
                    newfrank.Add(0)
                End If

                id = id + 1
            End While
            Return newfrank
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Builds the JavaScript text for the chart page: data holds one object per bar, and tradedata
    ''' and supportdata hold the markers. With Form13.loader = 1 the last built text is returned as
    ''' is. Otherwise the bars from index 80 to the end are sliced, markers come from findpeaks, and
    ''' the last rows fill finaldate, finalclose and previousclose.
    ''' </summary>
    Public Function GetJsonString()
        Try
            If Form13.loader = 1 Then
                Return data
            Else
                Dim pid1 As New ArrayList
                Dim pid2 As New ArrayList
                Dim pid3 As New ArrayList
                Dim pid4 As New ArrayList
                Dim pid5 As New ArrayList
                Dim pid6 As New ArrayList
                Dim pid7 As New ArrayList
                Dim pid8 As New ArrayList

                Dim numberofprevcharts As Integer
                Dim lastposition
                numberofprevcharts = 80
                ' Every slice starts at bar 80 and takes countlist() - 80 entries, so it always
                ' reaches the last bar. With fewer than 80 bars the count is negative, the slices
                ' fail and the function returns Nothing.
                lastposition = countlist() - numberofprevcharts

                pid8.Clear()

                pid1.AddRange(datetimelists(numberofprevcharts, lastposition))

                pid2.AddRange(d3datelists(numberofprevcharts, lastposition))

                pid3.AddRange(openlists(numberofprevcharts, lastposition))

                pid4.AddRange(highlists(numberofprevcharts, lastposition))

                pid5.AddRange(lowlists(numberofprevcharts, lastposition))

                pid6.AddRange(closelists(numberofprevcharts, lastposition))

                pid7.AddRange(vollists(numberofprevcharts, lastposition))

                ' findpeaks gets the same start and count, so marker i lines up with row i of the
                ' other slices.
                pid8.AddRange(findpeaks(numberofprevcharts, lastposition, Form13.peakdetect))

                ' These patterns match the labels from d3datelists, so ParseExact with the
                ' invariant culture can read the marker dates back.
                Dim datapattern As String = "dd-MMM-yyyy hh:mm.ss tt"
                If Form13.pdata = "Daily" Then
                    datapattern = "dd MMM yyyy"
                End If

                ' The variable name is the symbol with spaces, &, . and ^ removed, dashes turned
                ' into underscores and D put in front; AB-C.D becomes DAB_CD.
                Dim name1 As String = currentsymbol.Replace(" ", "")
                Dim name2 As String = name1.Replace("-", "_")
                Dim name3 As String = name2.Replace("&", "")
                Dim name4 As String = name3.Replace(".", "")
                Dim name5 As String = name4.Replace("^", "")
                Dim name As String = name5.Insert(0, "D")

                data = "var " & name & " = ["
                tradedata = "var " & name & "_T = ["
                supportdata = "var " & name & "_S = ["

                Dim index As Integer = 0

                ' Daily output keeps the last 300 rows when at least 400 are available, otherwise
                ' all rows; intraday output keeps the last 400 when at least 760 are available.
                If (String.Equals(Form13.pdata, "Daily") = True) Then

                    index = pid2.Count - 300

                    If index < 100 Then
                        index = 0
                    End If
                Else
                    index = pid2.Count - 400

                    If index < (9 * 40) Then
                        index = 0
                    End If

                End If

                Dim rindex As Integer = 0

                While index < pid2.Count

                    Dim datasaved As String
                    Dim datasupport As String

                    ' When high equals low, the bar is written with the close in all four price
                    ' fields.
                    If (pid4(index) <> pid5(index)) Then
                        datasaved = "{ID:'" & index & "',Instant:'" & pid1(index) & "',Date:'" & pid2(index) & "',Open:'" & Decimal.Round(pid3(index), 2) & "',High:'" & Decimal.Round(pid4(index), 2) & "',Low:'" & Decimal.Round(pid5(index), 2) & "',Close:'" & Decimal.Round(pid6(index), 2) & "',Volume:'" & pid7(index) & "'},"
                    Else
                        datasaved = "{ID:'" & index & "',Instant:'" & pid1(index) & "',Date:'" & pid2(index) & "',Open:'" & Decimal.Round(pid6(index), 2) & "',High:'" & Decimal.Round(pid6(index), 2) & "',Low:'" & Decimal.Round(pid6(index), 2) & "',Close:'" & Decimal.Round(pid6(index), 2) & "',Volume:'" & pid7(index) & "'},"
                    End If

                    ' Codes 1 and 2 go to the support list, and 3, 4 and 5 to the trade list. Buys
                    ' and holds are priced at the bar's low and sells at its high; each buy or
                    ' sell also updates lastbuytime or lastselltime.
                    If pid8(index) > 0 Then
                        Select Case pid8(index)
                            Case 1
                                datasupport = "{ date: parseDate('" & pid2(index) & "'), type: 'buy', price: '" & Decimal.Round(pid5(index), 2) & "' },"
                                supportdata = supportdata & datasupport
                                lastbuytime = DateTime.ParseExact(pid2(index), datapattern, System.Globalization.CultureInfo.InvariantCulture)
                            Case 2
                                datasupport = "{ date: parseDate('" & pid2(index) & "'), type: 'sell', price: '" & Decimal.Round(pid4(index), 2) & "' },"
                                supportdata = supportdata & datasupport
                                lastselltime = DateTime.ParseExact(pid2(index), datapattern, System.Globalization.CultureInfo.InvariantCulture)
                            Case 3
                                datasupport = "{ date: parseDate('" & pid2(index) & "'), type: 'buy', price: '" & Decimal.Round(pid5(index), 2) & "' },"
                                tradedata = tradedata & datasupport
                                lastbuytime = DateTime.ParseExact(pid2(index), datapattern, System.Globalization.CultureInfo.InvariantCulture)
                            Case 4
                                datasupport = "{ date: parseDate('" & pid2(index) & "'), type: 'hold', price: '" & Decimal.Round(pid5(index), 2) & "' },"
                                tradedata = tradedata & datasupport
                            Case 5
                                datasupport = "{ date: parseDate('" & pid2(index) & "'), type: 'sell', price: '" & Decimal.Round(pid4(index), 2) & "' },"
                                tradedata = tradedata & datasupport
                                lastselltime = DateTime.ParseExact(pid2(index), datapattern, System.Globalization.CultureInfo.InvariantCulture)
                        End Select

                    End If

                    data = data & datasaved
                    index = index + 1
                    rindex = rindex + 1
                End While

                data = data & "];"

                ' When a flag is off, the marker text is replaced with an empty array declaration,
                ' so the page still gets both variables.
                If Form13.buysell = 1 Then
                    tradedata = tradedata & "];"
                Else
                    tradedata = "var " & name & "_T = [];"
                End If

                If Form13.supportresistance = 1 Then
                    supportdata = supportdata & "];"
                Else
                    supportdata = "var " & name & "_S = [];"
                End If

                totalrecords = rindex
                ' index has stopped at pid2.Count, so these read the last row and the one before;
                ' fewer than two rows throws and the function returns Nothing.
                finaldate = pid2(index - 1)
                finalclose = pid6(index - 1)
                previousclose = pid6(index - 2)

                Return data

            End If

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Marks swing points in prices: 5 where a peak is confirmed, 3 where a trough is, 0 elsewhere,
    ''' in a list of the same length. It smooths prices with an EMA, looks for turns in the smoothed
    ''' slope, and keeps a turn only if it lies at least minSwing from the last swing. Fewer than 3
    ''' prices, or Nothing, return an empty list.
    ''' </summary>
    Public Function FindPeaksAndTroughs(ByVal prices As ArrayList, Optional ByVal emaPeriod As Integer = 3, Optional ByVal minSwing As Double = 0.15, Optional ByVal confirmBars As Integer = 1, Optional ByVal breakoutBars As Integer = 10) As ArrayList
        ' The price data is passed, along with additional parameters like EMA period, swing threshold, confirmation bars, and breakout bars.

        Dim slope As ArrayList = New ArrayList
        If prices Is Nothing OrElse prices.Count < 3 Then
            Return slope
        End If

        Dim total As Integer = prices.Count
        Dim lastIndex As Integer = total - 1
        Dim i As Integer

        ' Initialize slope list with zeros to match the original data length.
        For i = 0 To lastIndex
            slope.Add(0)
        Next

        Try
            ' Block Level 1:
            ' This block contains the core logic for detecting peaks and troughs (swing points) in the price data.
            ' Sub-blocks include calculating the EMA, detecting peaks, detecting troughs, and resetting the state after a breakout.

            ' Sub-Block Level 2: Calculate EMA
            ' The EMA is calculated to smooth the price data and reduce noise.
            Dim smooth(lastIndex) As Double
            Dim multiplier As Double = 2 / (emaPeriod + 1)
            ' The EMA starts from the first price; emaPeriod 3 gives multiplier 0.5, so each
            ' smoothed value is the mean of the price and the previous smoothed value.
            smooth(0) = prices(0)
            For i = 1 To lastIndex
                smooth(i) = multiplier * CDbl(prices(i)) + (1 - multiplier) * smooth(i - 1)
            Next

            ' Value and index of the last confirmed swing point:
            Dim lastSwing As Double = smooth(0)
            Dim lastSwingIndex As Integer = 0

            ' State variable: 0 = no defined swing; 3 = trough confirmed; 5 = peak confirmed.
            Dim state As Integer = 0

            ' Main Loop to detect peaks and troughs:
            For i = 2 To lastIndex

                Dim slopePrev As Double = smooth(i - 1) - smooth(i - 2)
                Dim slopeCurr As Double = smooth(i) - smooth(i - 1)

                ' Sub-Block Level 3: Detect Peak
                If slopePrev > 0 AndAlso slopeCurr <= 0 Then
                    ' The turn happened at smooth(i - 1), but the marker is written at slot i.
                    ' minSwing is compared with an absolute difference in the units of the prices.
                    Dim candidate As Double = smooth(i - 1)
                    Dim candidateDiff As Double = Math.Abs(candidate - lastSwing)
                    If candidateDiff >= minSwing Then
                        Dim confirmed As Boolean = True
                        ' With confirmBars 1, only smooth(i) is checked, and it cannot exceed the
                        ' candidate because slopeCurr <= 0, so every large enough turn is
                        ' confirmed. Larger values also check the later bars that exist.
                        For j = 1 To confirmBars
                            If i + j - 1 < total Then
                                If smooth(i + j - 1) > candidate Then
                                    confirmed = False
                                    Exit For
                                End If
                            End If
                        Next
                        If confirmed Then
                            slope(i) = 5
                            lastSwing = candidate
                            lastSwingIndex = i
                            state = 5
                        End If
                    End If

                    ' Sub-Block Level 3: Detect Trough
                ElseIf slopePrev < 0 AndAlso slopeCurr >= 0 Then
                    Dim candidate As Double = smooth(i - 1)
                    Dim candidateDiff As Double = Math.Abs(candidate - lastSwing)
                    If candidateDiff >= minSwing Then
                        Dim confirmed As Boolean = True
                        For j = 1 To confirmBars
                            If i + j - 1 < total Then
                                If smooth(i + j - 1) < candidate Then
                                    confirmed = False
                                    Exit For
                                End If
                            End If
                        Next
                        If confirmed Then
                            slope(i) = 3
                            lastSwing = candidate
                            lastSwingIndex = i
                            state = 3
                        End If
                    End If
                End If

                ' Sub-Block Level 3: Reset State based on Breakout Bars
                If state = 3 Then
                    ' When breakoutBars bars have passed since a trough and smooth(i) is below the
                    ' trough value, a peak is forced at i; the next block mirrors this for rises.
                    ' A forced swing resets lastSwingIndex to i, so the second block cannot fire
                    ' in the same pass when breakoutBars is above 0.
                    If i - lastSwingIndex >= breakoutBars Then
                        If smooth(i) < lastSwing Then
                            slope(i) = 5
                            lastSwing = smooth(i)
                            lastSwingIndex = i
                            state = 5
                        End If
                    End If
                End If
                If state = 5 Then
                    If i - lastSwingIndex >= breakoutBars Then
                        If smooth(i) > lastSwing Then
                            slope(i) = 3
                            lastSwing = smooth(i)
                            lastSwingIndex = i
                            state = 3
                        End If
                    End If
                End If

            Next
        Catch ex As Exception

        End Try

        Return slope
    End Function

    ''' <summary>
    ''' Marks swings with the same rules as FindPeaksAndTroughs, but the EMA period and minSwing
    ''' change bar by bar. The EMA lengthens toward maxEmaPeriod when recent smoothed steps are
    ''' small and the smoothed value is near zero. minSwing grows from minMinSwing toward
    ''' maxMinSwing as the average step grows.
    ''' </summary>
    Public Function FindPeaksAndTroughsDynamic(
        ByVal prices As ArrayList,
        Optional ByVal baseEmaPeriod As Integer = 3,      ' Minimum EMA period for aggressive detection
        Optional ByVal maxEmaPeriod As Integer = 12,      ' Maximum EMA period when market is weak (zero-like)
        Optional ByVal minMinSwing As Double = 0.03,      ' Minimum swing percentage threshold for large moves
        Optional ByVal maxMinSwing As Double = 0.1,       ' Maximum swing percentage threshold for small moves
        Optional ByVal slopeLookback As Integer = 5,      ' Lookback period for slope calculation
        Optional ByVal confirmBars As Integer = 1,        ' Number of bars to confirm a swing point
        Optional ByVal breakoutBars As Integer = 10,      ' Number of bars before a swing is reset after breakout
        Optional ByVal weakSlopeThreshold As Double = 0.02, ' Threshold for defining a "weak" slope (market air)
        Optional ByVal zeroProximityThreshold As Double = 0.15 ' Maximum proximity to zero to qualify as "background market" air
    ) As ArrayList

        ' This function dynamically calculates the parameters based on the current slope and the price data.
        Dim slope As ArrayList = New ArrayList
        If prices Is Nothing OrElse prices.Count < 3 Then
            Return slope
        End If

        Dim total As Integer = prices.Count
        Dim lastIndex As Integer = total - 1
        Dim i As Integer

        ' Initialize slope as a list of 0's
        For i = 0 To lastIndex
            slope.Add(0)
        Next

        Try
            ' Calculate the EMA dynamically
            Dim ema(lastIndex) As Double
            Dim smooth(lastIndex) As Double

            ' Initialize EMA with the price data
            For i = 0 To lastIndex
                ' ema holds the raw prices as Doubles; only smooth is actually averaged, in the
                ' loop below.
                ema(i) = prices(i)
            Next

            ' Dynamically handle EMA period adjustments while iterating
            smooth(0) = ema(0)

            ' Value, index and type of the last confirmed swing point
            Dim lastSwing As Double = smooth(0)
            Dim lastSwingIndex As Integer = 0
            Dim state As Integer = 0

            Dim currentEmaPeriod As Integer
            Dim multiplier As Double

            For i = 1 To lastIndex
                currentEmaPeriod = baseEmaPeriod
                Dim slopeValue As Double = 0
                ' slopeValue averages the absolute steps from smooth(i - slopeLookback) to
                ' smooth(i - 1), slopeLookback - 1 steps in all; before bar slopeLookback it stays
                ' 0.
                If (i >= slopeLookback) Then
                    For j = (i - slopeLookback + 1) To i - 1
                        slopeValue += Math.Abs(smooth(j) - smooth(j - 1))
                    Next
                    slopeValue /= (slopeLookback - 1)
                End If

                ' Calculate dynamic EMA period based on slope and zero proximity
                If slopeValue < weakSlopeThreshold AndAlso Math.Abs(smooth(i - 1)) < zeroProximityThreshold Then
                    ' Example: slopeValue 0.005 with threshold 0.02 gives scaleFactor 0.75 and
                    ' period 3 + CInt(9 * 0.75) = 3 + 7 = 10. On early bars slopeValue is 0, so a
                    ' smoothed value within 0.15 of zero uses the full period 12.
                    Dim scaleFactor As Double = 1 - (slopeValue / weakSlopeThreshold)
                    If scaleFactor < 0 Then scaleFactor = 0
                    If scaleFactor > 1 Then scaleFactor = 1
                    currentEmaPeriod = baseEmaPeriod + CInt((maxEmaPeriod - baseEmaPeriod) * scaleFactor)
                End If

                multiplier = 2 / (currentEmaPeriod + 1)
                smooth(i) = multiplier * ema(i) + (1 - multiplier) * smooth(i - 1)
            Next

            ' Calculate dynamic slope and minimum swing threshold
            For i = 2 To lastIndex
                Dim minSwing As Double = minMinSwing
                Dim slopeLookbackValue As Double = 0
                Dim slopePrev As Double
                Dim slopeCurr As Double

                ' Calculate slopes for the current bar
                If (i >= slopeLookback) Then
                    ' Here the average covers slopeLookback steps up to bar i. Example: an average
                    ' of 0.05 with maxMinSwing 0.1 gives scaleFactor 0.5 and minSwing 0.03 + 0.07
                    ' * 0.5 = 0.065; before bar slopeLookback, minSwing stays 0.03.
                    For j = (i - slopeLookback + 1) To i
                        slopeLookbackValue += Math.Abs(smooth(j) - smooth(j - 1))
                    Next
                    Dim averageSlope As Double = slopeLookbackValue / slopeLookback
                    Dim scaleFactor As Double = averageSlope / maxMinSwing
                    If scaleFactor > 1 Then scaleFactor = 1
                    If scaleFactor < 0 Then scaleFactor = 0
                    minSwing = minMinSwing + (maxMinSwing - minMinSwing) * scaleFactor
                End If

                ' The peak and trough rules, confirmation and breakout resets below match
                ' FindPeaksAndTroughs, applied with this bar's minSwing to the adaptive smooth
                ' series.
                slopePrev = smooth(i - 1) - smooth(i - 2)
                slopeCurr = smooth(i) - smooth(i - 1)

                ' Peak detection logic
                If slopePrev > 0 AndAlso slopeCurr <= 0 Then
                    Dim candidate As Double = smooth(i - 1)
                    If Math.Abs(candidate - lastSwing) >= minSwing Then
                        Dim confirmed As Boolean = True
                        For j = 1 To confirmBars
                            If i + j - 1 < total Then
                                If smooth(i + j - 1) > candidate Then
                                    confirmed = False
                                    Exit For
                                End If
                            End If
                        Next
                        If confirmed Then
                            slope(i) = 5
                            lastSwing = candidate
                            lastSwingIndex = i
                            state = 5
                        End If
                    End If
                ElseIf slopePrev < 0 AndAlso slopeCurr >= 0 Then
                    ' Trough detection logic
                    Dim candidate As Double = smooth(i - 1)
                    If Math.Abs(candidate - lastSwing) >= minSwing Then
                        Dim confirmed As Boolean = True
                        For j = 1 To confirmBars
                            If i + j - 1 < total Then
                                If smooth(i + j - 1) < candidate Then
                                    confirmed = False
                                    Exit For
                                End If
                            End If
                        Next
                        If confirmed Then
                            slope(i) = 3
                            lastSwing = candidate
                            lastSwingIndex = i
                            state = 3
                        End If
                    End If
                End If

                ' Breakout bar check to reset swing points
                If state = 3 Then
                    If i - lastSwingIndex >= breakoutBars Then
                        If smooth(i) < lastSwing Then
                            slope(i) = 5
                            lastSwing = smooth(i)
                            lastSwingIndex = i
                            state = 5
                        End If
                    End If
                End If
                If state = 5 Then
                    If i - lastSwingIndex >= breakoutBars Then
                        If smooth(i) > lastSwing Then
                            slope(i) = 3
                            lastSwing = smooth(i)
                            lastSwingIndex = i
                            state = 3
                        End If
                    End If
                End If
            Next
        Catch ex As Exception

        End Try

        Return slope
    End Function
End Module
