' Loads price bars for one symbol into module-level parallel lists, charts them, resamples them,
' derives a gap indicator from them and writes the result as JavaScript array text. The loaders
' (intraday, download and DownloadYahooChart from the Yahoo chart service; metaday and metadaily
' from a local MetaLib directory) each clear the nine bar lists and then add one entry per bar to
' each, so index k refers to the same bar in every list. timeperiod can merge those bars into
' groups. create fills the weighted-average, EMA and gap series that franklin, franklinema,
' franklinintegral and findpeaks read. GetJsonString slices everything from bar 80 onward and
' emits the data, trade and support arrays. The plot setups cut the lists down to the last trading
' day and sort endList, so anything that reads the lists after them sees only that day.
Imports System.DirectoryServices
Imports XYChartNet
Imports System.IO
Imports System.Xml
Imports Newtonsoft.Json
Imports System.Math
Imports System.Globalization

''' <summary>
''' All state lives in module fields, so every caller shares one loaded symbol, and loading another
''' one replaces the bars everywhere.
''' </summary>
Module splitchart2
    ' Web prices arrive as text, so the price sorts compare them by value.
    Dim byValue As IComparer = Comparer(Of Object).Create(Function(a, b) CDbl(a).CompareTo(CDbl(b)))
    ''' <summary>
    ''' intraday and DownloadYahooChart set these only on status 200, and metaday and metadaily
    ''' clear them when the symbol cannot be opened. GetJsonString builds its JavaScript variable
    ''' names from currentsymbol, and the plot setups use currentname as the chart title.
    ''' </summary>
    Public currentsymbol As String
    Public currentname As String
    ''' <summary>
    ''' Filled at the end of GetJsonString from the last and second-last rows of the exported slice.
    ''' </summary>
    Public finaldate As String
    Public finalclose As String
    Public previousclose As String
    ''' <summary>
    ''' Number of rows GetJsonString wrote into data, which is smaller than the bar count once the
    ''' export is cut to the last 300 or 400 rows.
    ''' </summary>
    Public totalrecords As Integer
    ''' <summary>
    ''' JavaScript array text built alongside data: findpeaks codes 3, 4 and 5 are written here, and
    ''' codes 1 and 2 go to supportdata.
    ''' </summary>
    Public tradedata As String
    Public supportdata As String
    ''' <summary>
    ''' Times of the latest buy and sell markers written by GetJsonString, parsed back from the
    ''' formatted date text.
    ''' </summary>
    Public lastbuytime As DateTime
    Public lastselltime As DateTime
    ''' <summary>
    ''' Indicator series filled by create, each indexed by bar like closeList, with the filler
    ''' 1.79E+308 in slots that do not have enough history yet.
    ''' </summary>
    Dim wmalist As New ArrayList
    Dim wmaema As New ArrayList
    Dim frankema As New ArrayList
    Dim frankarray As New ArrayList
    ''' <summary>
    ''' Bar dates as yyyy-MM-dd text; timeperiod, findLastday and the plot routines convert them
    ''' with CDate.
    ''' </summary>
    Dim dateList As New ArrayList
    ''' <summary>
    ''' Bar dates as dd-MM-yyyy text from the loaders; after timeperiod they are Date values, and
    ''' d3datelists can overwrite a slice with display strings.
    ''' </summary>
    Dim d3dateList As New ArrayList
    ''' <summary>
    ''' Bar times as HHmmss text; the daily loaders store a fixed 091500 so every bar has a time in
    ''' the same form.
    ''' </summary>
    Dim timeList As New ArrayList
    Dim openList As New ArrayList
    Dim highList As New ArrayList
    Dim lowList As New ArrayList
    ''' <summary>
    ''' Closing prices, kept as text by the web loaders. The open, high and low loops borrow from
    ''' this list when a value is missing, so it is always filled first.
    ''' </summary>
    Dim closeList As New ArrayList
    Dim volList As New ArrayList
    ''' <summary>
    ''' A second copy of the closes. countlist reports its size as the bar count, and the plot
    ''' setups sort it to find the price range.
    ''' </summary>
    Public endList As New ArrayList
    ''' <summary>
    ''' The last JavaScript text built by GetJsonString, returned as is when Form13.loader is 1.
    ''' </summary>
    Dim data As String
    ''' <summary>
    ''' Returns 0 for an empty symbol and otherwise the HTTP status of whichever request answered.
    ''' On status 200 the shared lists hold the parsed bars; any exception is swallowed and leaves
    ''' the return value unset.
    ''' </summary>
    Public Function intraday(ByVal stock As String, ByVal name As String, Optional ByVal interval As String = "1m") 'routine for intraday data
        Dim response As System.Net.HttpWebResponse
        Dim request As System.Net.HttpWebRequest
        Dim responseData As String = ""
        Dim reader As StreamReader
        Dim status As Integer = 0
        Dim periodstart As Object
        Dim periodend As Object
        Try
            If stock = "" Then ' if ticker is not available
                Return (0)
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
            Dim qinterval As String
            ' Each bar size is paired with a look-back range, from 3 days of 1-minute bars up to 3
            ' months of 60-minute bars.
            If interval = "1m" Then
                qinterval = "3d"
            ElseIf interval = "2m" Then
                qinterval = "5d"
            ElseIf interval = "5m" Then
                qinterval = "6d"
            ElseIf interval = "15m" Then
                qinterval = "1mo"
            ElseIf interval = "60m" Then
                qinterval = "3mo"
            End If
            ' The first request asks for a relative range. If it throws, the Catch below sends a
            ' second request with explicit period1 and period2 bounds instead.
            request = Net.WebRequest.Create("https://query1.finance.yahoo.com/v8/finance/chart/" + stock + "?region=US&lang=en-US&includePrePost=false&interval=" + interval + "&useYfid=true&range=" + qinterval + "&corsDomain=finance.yahoo.com&.tsrc=finance")
            request.CookieContainer = cookiejar
            request.UserAgent = "Mozilla/5.0 (Windows NT 5.1; rv:2.0.1) Gecko/20100101 Firefox/4.0.1"
            request.Accept = "*/*"
            request.Referer = "https://finance.yahoo.com/chart/" + stock + "?ltr=1"
            request.Proxy = Nothing
            request.Timeout = 25000
            Try
                response = CType(request.GetResponse, System.Net.HttpWebResponse)
            Catch ex As Exception
                request.Abort()
                ' equity_backfill is called here so that dtstart and dtend are available as the
                ' bounds of the fallback request; an error in the fallback falls through to the
                ' outer Catch.
                equity_backfill(stock, "3d", "1m")
                periodstart = dtstart
                periodend = dtend
                request = Net.WebRequest.Create("https://query2.finance.yahoo.com/v8/finance/chart/" + stock + "?formatted=true&crumb=YOUR_CRUMB&lang=en-US&region=US&period1=" & periodstart & "&period2=" & periodend & "&interval=" & interval & "&events=div%7Csplit&corsDomain=finance.yahoo.com")
                request.CookieContainer = cookiejar
                request.UserAgent = "Mozilla/5.0 (Windows NT 5.1; rv:2.0.1) Gecko/20100101 Firefox/4.0.1"
                request.Accept = "*/*"
                request.Referer = "https://finance.yahoo.com/chart/" + stock + "?ltr=1"
                request.Proxy = Nothing
                request.Timeout = 25000
                response = CType(request.GetResponse, System.Net.HttpWebResponse)
            End Try
            ' status stays 0 when no response arrives, which takes the Else branch and clears the
            ' current symbol and name.
            If Not response Is Nothing Then
                status = CType(response.StatusCode, Integer)
            End If
            If status = 200 Then
                currentsymbol = stock
                ' Apostrophes are stripped from the display name, which plotsetup later uses as
                ' the chart title.
                currentname = name.Replace("'", "")
                reader = New StreamReader(response.GetResponseStream)
                Dim textvalues As String
                textvalues = reader.ReadLine
                While textvalues IsNot Nothing
                    responseData = responseData + textvalues
                    textvalues = reader.ReadLine
                End While
                ' DeserializeXmlNode wraps the JSON in a root element named result and turns each
                ' JSON array item into a repeated element. GetElementsByTagName therefore returns
                ' every close value in the document, in order.
                Dim doc = JsonConvert.DeserializeXmlNode(responseData, "result")
                Dim closenodes As XmlNodeList = doc.GetElementsByTagName("close")
                For Each close As XmlNode In closenodes
                    If close.InnerText IsNot "" Then
                        closeList.Add(close.InnerText)
                        endList.Add(close.InnerText)
                    Else
                        ' The Else branch keeps one entry per close node: a gap repeats the
                        ' previous close or, for a gap before any value, uses the first non-empty
                        ' close in the response. Example: closes '', 5, '', 7 become 5, 5, 5, 7.
                        closeList.Add(If(closeList.Count > 0, closeList(closeList.Count - 1), closenodes.Cast(Of XmlNode).First(Function(n) n.InnerText <> "").InnerText))
                        endList.Add(closeList(closeList.Count - 1))
                    End If
                Next
                Dim opennodes As XmlNodeList = doc.GetElementsByTagName("open")
                For Each open As XmlNode In opennodes
                    If IsNumeric(open.InnerText) Then
                        openList.Add(open.InnerText)
                    Else
                        ' A non-numeric open takes the close at the same index, and openList.Count
                        ' is the index of the bar being added. This is why the closes are parsed
                        ' first; the high and low loops below follow the same rule.
                        openList.Add(closeList(openList.Count))
                    End If
                Next
                Dim highnodes As XmlNodeList = doc.GetElementsByTagName("high")
                For Each high As XmlNode In highnodes
                    If IsNumeric(high.InnerText) Then
                        highList.Add(high.InnerText)
                    Else
                        highList.Add(closeList(highList.Count))
                    End If
                Next
                Dim lownodes As XmlNodeList = doc.GetElementsByTagName("low")
                For Each low As XmlNode In lownodes
                    If IsNumeric(low.InnerText) Then
                        lowList.Add(low.InnerText)
                    Else
                        lowList.Add(closeList(lowList.Count))
                    End If
                Next
                Dim volnodes As XmlNodeList = doc.GetElementsByTagName("volume")
                For Each vol As XmlNode In volnodes
                    If vol.InnerText <> "" Then
                        volList.Add(vol.InnerText)
                    Else
                        ' A missing volume becomes 0 so that volList keeps one entry per bar.
                        volList.Add(0)
                    End If
                Next
                Dim timestampes As XmlNodeList = doc.GetElementsByTagName("timestamp")
                For Each timestamp As XmlNode In timestampes
                    ' The timestamp goes through UnixTimestampToDateTime and then ToLocalTime, so
                    ' the stored date and time depend on the machine's time zone.
                    Dim dt As Date = UnixTimestampToDateTime(timestamp.InnerText).ToLocalTime
                    Dim m As String = dt.Month
                    Dim d As String = dt.Day
                    Dim h As String = dt.Hour
                    Dim min As String = dt.Minute
                    Dim s As String = dt.Second
                    ' Each part is padded to two digits; for example, month 3 becomes 03 and a bar
                    ' at 9:05:00 gets the time 090500.
                    If m.Length = 1 Then
                        m = m.Insert(0, "0")
                    End If
                    If d.Length = 1 Then
                        d = d.Insert(0, "0")
                    End If
                    If h.Length = 1 Then
                        h = h.Insert(0, "0")
                    End If
                    If min.Length = 1 Then
                        min = min.Insert(0, "0")
                    End If
                    If s.Length = 1 Then
                        s = s.Insert(0, "0")
                    End If
                    ' dateList gets yyyy-MM-dd, d3dateList gets dd-MM-yyyy and timeList gets
                    ' HHmmss with a 24-hour hour, the forms that PlotYahoo, d3datelists and
                    ' datetimelists take apart by position.
                    Dim outputdate1 As String = dt.Year & "-" & m & "-" & d
                    Dim outputdate2 As String = d & "-" & m & "-" & dt.Year
                    Dim outputtime As String = h & min & s
                    dateList.Add(outputdate1)
                    d3dateList.Add(outputdate2)
                    timeList.Add(outputtime)
                Next
            Else
                currentsymbol = ""
                currentname = ""
            End If
            ' The request is aborted before the status becomes the return value.
            request.Abort()
            intraday = status
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Loads the bars of the last five calendar days for a symbol from a local MetaLib directory.
    ''' Returns 0 for an empty symbol or one that cannot be opened, and 100 when the first and last
    ''' records share a date and there are fewer than 120 records. Returns 200 after loading.
    ''' </summary>
    Public Function metaday(ByVal stock As String, ByVal name As String, ByVal realdir As String)
        Dim metalib As New TradingTools.MetaLib
        Try
            If stock = "" Then
                Return (0)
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
            ' The directory is opened for reading, and each return path after this point closes it
            ' again.
            metalib.OpenDirectory(realdir, FileAccess.Read)
            If Not metalib.OpenSecuritySymbol(stock) Then
                currentsymbol = ""
                currentname = ""
                metalib.CloseDirectory()
                Return (0)
            End If
            currentsymbol = stock
            currentname = name
            ' The date of the last record sets the window. MLDate is read by position as yyyyMMdd
            ' and joined as yyyy-MM-dd before it is converted to Date.
            metalib.SeekForLastRecord()
            Dim lastpricerecord As TradingTools.PriceRecord = metalib.ReadPriceRecord
            Dim pricerecorddate As String = lastpricerecord.Date().MLDate
            Dim pricerecordarray() As String = {pricerecorddate.Substring(0, 4), pricerecorddate.Substring(4, 2), pricerecorddate.Substring(6, 2)}
            Dim lastdate As Date = Join(pricerecordarray, "-")
            metalib.SeekForFirstRecord()
            Dim pricerecordnumbers As Integer = metalib.PriceRecordsLeft
            metalib.Seek(1)
            Dim firstpricerecord As TradingTools.PriceRecord = metalib.ReadPriceRecord

            Dim firstpricerecorddate As String = firstpricerecord.Date().MLDate
            ' With 120 or more records, the file is loaded even when every record has the same
            ' date.
            If firstpricerecorddate = pricerecorddate And pricerecordnumbers < 120 Then
                metalib.CloseDirectory()
                Return (100)
            End If

            metalib.Seek(-1)
            ' The loop reads until PriceRecordsLeft reaches 0 and keeps only the records that pass
            ' the date test below.
            Do While metalib.PriceRecordsLeft > 0
                Dim pricerecord As TradingTools.PriceRecord = metalib.ReadPriceRecord
                Dim pricerecorddate1 As String = pricerecord.Date().MLDate
                Dim pricerecordarray1() As String = {pricerecorddate1.Substring(0, 4), pricerecorddate1.Substring(4, 2), pricerecorddate1.Substring(6, 2)}
                Dim pricelimitdate As Date = Join(pricerecordarray1, "-")
                Dim limitoutputdate1 As String = pricerecorddate1.Substring(6, 2) & "-" & pricerecorddate1.Substring(4, 2) & "-" & pricerecorddate1.Substring(0, 4)
                Dim limitoutputdate2 As String = Join(pricerecordarray1, "-")
                Dim limitoutputtime As String = pricerecord.Time
                ' A five-digit time such as 93000 is padded to 093000, so every entry is HHmmss.
                If limitoutputtime.Length = 5 Then
                    limitoutputtime = limitoutputtime.Insert(0, "0")
                End If
                ' Keeps records whose serial date is more than the last date minus 5. Example: if
                ' the last bar is on day D, records on days D−4 to D are kept and D−5 is not;
                ' weekend days count toward the five.
                If pricelimitdate.ToOADate > lastdate.ToOADate - 5 Then
                    dateList.Add(limitoutputdate2)
                    d3dateList.Add(limitoutputdate1)
                    timeList.Add(limitoutputtime)
                    openList.Add(pricerecord.Open)
                    closeList.Add(pricerecord.Close)
                    highList.Add(pricerecord.High)
                    lowList.Add(pricerecord.Low)
                    endList.Add(pricerecord.Close)
                    volList.Add(pricerecord.Volume)
                End If

            Loop

            metalib.CloseDirectory()
            Return (200)
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Loads up to the last 1200 daily records for a symbol from a MetaLib end-of-day directory.
    ''' Returns 0 for an empty or unknown symbol, 100 when the file has fewer than 120 records, and
    ''' 200 after loading.
    ''' </summary>
    Public Function metadaily(ByVal stock As String, ByVal name As String, ByVal eoddir As String)
        Dim metalib As New TradingTools.MetaLib
        Try
            If stock = "" Then
                Return (0)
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

            metalib.OpenDirectory(eoddir, FileAccess.Read)

            If Not metalib.OpenSecuritySymbol(stock) Then
                currentsymbol = ""
                currentname = ""
                metalib.CloseDirectory()
                Return (0)
            End If
            currentsymbol = stock

            currentname = name
            metalib.SeekForFirstRecord()
            If metalib.PriceRecordsLeft < 120 Then
                metalib.CloseDirectory()
                Return (100)
            End If
            ' The code seeks forward by the surplus so the loop reads at most 1200 records; for
            ' example, 1500 records give a seek of 300.
            If metalib.PriceRecordsLeft > 1200 Then
                metalib.Seek(metalib.PriceRecordsLeft - 1200)
            End If

            Do While metalib.PriceRecordsLeft > 0
                Dim pricerecord As TradingTools.PriceRecord = metalib.ReadPriceRecord
                Dim pricerecorddate As String = pricerecord.Date().MLDate
                Dim pricerecordarray() As String = {pricerecorddate.Substring(0, 4), pricerecorddate.Substring(4, 2), pricerecorddate.Substring(6, 2)}
                Dim limitdate As Date = Join(pricerecordarray, "-")
                Dim limitoutputdate1 As String = pricerecorddate.Substring(6, 2) & "-" & pricerecorddate.Substring(4, 2) & "-" & pricerecorddate.Substring(0, 4)
                Dim limitoutputdate2 As String = Join(pricerecordarray, "-")
                ' Daily records get the fixed time 091500, so the time-based formatting and
                ' plotting code can treat them like intraday bars.
                Dim limitoutputtime As String = "091500"

                dateList.Add(limitoutputdate2)
                d3dateList.Add(limitoutputdate1)
                timeList.Add(limitoutputtime)
                openList.Add(pricerecord.Open)
                closeList.Add(pricerecord.Close)
                highList.Add(pricerecord.High)
                lowList.Add(pricerecord.Low)
                endList.Add(pricerecord.Close)
                volList.Add(pricerecord.Volume)
            Loop

            metalib.CloseDirectory()
            Return (200)
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' The bar count, taken from endList: every loader adds one endList entry per close, and
    ''' timeperiod adds one per group.
    ''' </summary>
    Public Function countlist()
        Dim size As Integer = endList.Count()
        Try
            Return (size)
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Configures the Form1 chart for one trading day of intraday closes and trims the shared lists
    ''' to that day. findLastday runs first because it scans the full dateList; PlotYahoo draws what
    ''' remains.
    ''' </summary>
    Public Function plotsetup()
        Dim titleFont As New Font("Arial", 16, FontStyle.Bold Or FontStyle.Italic)
        Try
            ' ltp is the number of bars before the last date, and it is used below to cut those
            ' bars off.
            Dim ltp = findLastday()
            Form1.XyChartNETCtl2.ClearChartData()
            With Form1.XyChartNETCtl2
                .LogEvent.DisplayErrorMsg = False
                With .Title
                    .Font = titleFont
                    .Color = Color.Blue
                End With
                .ZoomWindowColor = Color.Yellow
                With .Gradient
                    .GradientOption = XYChartNETCtl.GradientOptions.linear
                    .StartColor = Color.White
                    .EndColor = Color.White
                    .Orientation = XYChartNETCtl.OrientationOptions.Vertical
                End With
                With .Plot
                    .Transparent = True
                    .Border.LineOption = XYChartNETCtl.LineOptions.NoLine
                End With
                With .Toolbar
                    .Visible = True
                    .BackColor = Color.LightGray
                    .Dock = XYChartNETCtl.PositionOptions.TopLeft
                End With
                With .Legend
                    .Visible = True
                    .BorderVisible = False
                    .YScaleVisible = False
                End With
                With .Crosshairs
                    .YCoordInLegend = True
                    .Color = Color.Lime
                    .Width = XYChartNETCtl.WidthOptions.W2
                    .CoordsBackcolor = Color.Lime
                    .HorizontalVisible = True
                    .VerticalVisible = True
                End With
                ' configure gridlines - horizontal and vertical color
                With .XAxis(0).Grid
                    .LineOption = XYChartNETCtl.LineOptions.DottedLine
                    .LineColor = Color.Green
                    'For horizontal gridlines use .YAxis(0).grid to access
                End With
                With .YAxis(0).Grid
                    .LineOption = XYChartNETCtl.LineOptions.DottedLine
                    .LineColor = Color.Green
                End With
                With .Profile(0)
                    .XScale = XYChartNETCtl.C_ProfileArray.Xscales.BottomXaxis
                    .YScale = XYChartNETCtl.C_ProfileArray.Yscales.LeftYaxis
                    .LineOption = XYChartNETCtl.LineOptions.DottedLine
                    .LineWidth = XYChartNETCtl.WidthOptions.W3
                    .LineStyle = XYChartNETCtl.StyleOptions.Solid
                    .MarkerOption = XYChartNETCtl.LineOptions.NoLine
                    .LineColor = Color.Blue
                    .Label = " "
                End With
                With .XAxis(0).Scale
                    .DateTimeFormat = "h:mm"
                    .ScaleMode = XYChartNETCtl.ScaleModes.ManualScale
                    ' The x range starts at 09:00 on the last bar's date and spans 23,700 seconds
                    ' (6.5 hours plus 5 minutes), unless the last bar falls later than that.
                    Dim startdate As String = dateList(dateList.Count - 1)
                    Dim xstart As Long = DateTimeToUnixTimestamp(CDate(New DateTime(startdate.Substring(0, 4), startdate.Substring(5, 2), startdate.Substring(8, 2), "09", "00", "00").ToString))
                    Dim xmin As Integer = (23400 + 300)
                    Dim endtimes As String = timeList(timeList.Count - 1)
                    Dim xstop As Long = DateTimeToUnixTimestamp(CDate(New DateTime(startdate.Substring(0, 4), startdate.Substring(5, 2), startdate.Substring(8, 2), endtimes.Substring(0, 2), endtimes.Substring(2, 2), endtimes.Substring(4, 2)).ToString))
                    ' Example: a last bar at 16:00 is 25,200 s after 09:00, which is more than
                    ' 23,700, so the span becomes 26,200 s and the axis ends at about 16:16.
                    If xstop - xstart > (23400 + 300) Then
                        xmin = xstop - xstart + 1000
                    End If
                    .ScaleManualMin = UnixTimestampToDateTime(xstart).ToOADate
                    .ScaleManualMax = UnixTimestampToDateTime(xstart + xmin).ToOADate
                    .Label = "Intraday" & "[" & UnixTimestampToDateTime(xstop) & "]"
                End With
                With .YAxis(0).Scale
                    .Visible = True
                    .LabelVertical = "Closing Value"
                    .LabelColor = Color.Black
                    .TicksColor = Color.Black
                    .ScaleMode = XYChartNETCtl.ScaleModes.ManualScale
                End With
                ' Only endList, dateList, timeList and closeList lose their first ltp entries.
                ' These are the lists that PlotYahoo and countlist read; the other lists keep
                ' every bar and no longer line up with these four by index.
                endList.RemoveRange(0, ltp)
                dateList.RemoveRange(0, ltp)

                timeList.RemoveRange(0, ltp)
                closeList.RemoveRange(0, ltp)

                ' After sorting, endList holds the day's closes in ascending value, so its first
                ' and last entries give the y-axis range. From here on its order no longer follows
                ' the bars.
                endList.Sort(byValue)
                .YAxis(0).Scale.ScaleManualMax = CDbl(endList(endList.Count - 1))
                .YAxis(0).Scale.ScaleManualMin = CDbl(endList(0))
                .NumProfiles = 1
                .Profile(0).NumSamples = CInt(endList.Count - 1)
                .XAxis(0).Scale.FormatStyle = XYChartNETCtl.FormatStyles.DateTime
                .Title.Label = currentname
            End With
        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Returns a + 1 for the last index a whose date is earlier than the next one, the number of
    ''' bars before the last day, and 0 when no such pair is found. Example: dates d1, d1, d2, d2,
    ''' d2 give a = 1 and 2.
    ''' </summary>
    Public Function findLastday()
        Dim a As Integer = 0
        Dim b As Integer = 0
        ' Every adjacent pair of dates up to the last index is compared. CDate makes the test
        ' calendar-based, so bars within one day never set b.
        Dim lastindex As Object = countlist() - 1
        Try
            While a < lastindex
                If CDate(dateList(a)).ToOADate < CDate(dateList(a + 1)).ToOADate Then
                    b = a + 1
                End If
                a += 1
            End While
            Return (b)
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Copies the trimmed dateList, timeList and closeList into a two-column array of OLE date and
    ''' close values and hands it to the Form1 chart. The number of rows follows countlist, so all
    ''' four lists are expected to have been trimmed together by plotsetup.
    ''' </summary>
    Public Function PlotYahoo()
        Dim i As Integer = 0
        Dim j As Integer = 0
        Try
            ' Visual Basic array bounds are upper bounds, so the array has countlist() + 1 rows,
            ' and the loop fills rows 0 through countlist() - 1.
            Dim JBData(countlist(), 1) As Double

            While i < countlist()
                Dim dstr As String = CStr(dateList(i))
                Dim tstr As String = CStr(timeList(i))
                ' Example: 93000 becomes 093000, then 09:30:00, then ' 09:30:00', which is
                ' appended to the yyyy-MM-dd date for CDate.
                If tstr.Length = 5 Then
                    tstr = tstr.Insert(0, "0")
                End If
                tstr = tstr.Insert(2, ":")
                tstr = tstr.Insert(5, ":")
                tstr = tstr.Insert(0, " ")
                Dim xdatetime As Date = CDate(dstr & tstr)
                Dim xdate As Object
                ' Column 0 holds the bar time as an OLE Automation date, the same unit as the
                ' ScaleManualMin and ScaleManualMax values set by plotsetup.
                xdate = xdatetime.ToOADate
                JBData(j, 0) = xdate
                JBData(j, 1) = CDbl(closeList(i))
                i += 1
                j += 1
            End While
            Form1.XyChartNETCtl2.ChartData = JBData
            Form1.XyChartNETCtl2.Refresh()
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Applies the same chart setup and last-day trimming as plotsetup, but to the Form4 chart, for
    ''' bars loaded from MetaLib; PlotMetachart then draws the result.
    ''' </summary>
    Public Function PlotMetasetup()
        Dim titleFont As New Font("Arial", 16, FontStyle.Bold Or FontStyle.Italic)
        Try
            Dim ltp = findLastday()
            Form4.XyChartNETCtl2.ClearChartData()
            With Form4.XyChartNETCtl2
                .LogEvent.DisplayErrorMsg = False
                With .Title
                    .Font = titleFont
                    .Color = Color.Blue
                End With
                .ZoomWindowColor = Color.Yellow
                With .Gradient
                    .GradientOption = XYChartNETCtl.GradientOptions.linear
                    .StartColor = Color.White
                    .EndColor = Color.White
                    .Orientation = XYChartNETCtl.OrientationOptions.Vertical
                End With
                With .Plot
                    .Transparent = True
                    .Border.LineOption = XYChartNETCtl.LineOptions.NoLine
                End With
                With .Toolbar
                    .Visible = True
                    .BackColor = Color.LightGray
                    .Dock = XYChartNETCtl.PositionOptions.TopLeft
                End With
                With .Legend
                    .Visible = True
                    .BorderVisible = False
                    .YScaleVisible = False
                End With
                With .Crosshairs
                    .YCoordInLegend = True
                    .Color = Color.Lime
                    .Width = XYChartNETCtl.WidthOptions.W2
                    .CoordsBackcolor = Color.Lime
                    .HorizontalVisible = True
                    .VerticalVisible = True
                End With
                ' configure gridlines - horizontal and vertical color
                With .XAxis(0).Grid
                    .LineOption = XYChartNETCtl.LineOptions.DottedLine
                    .LineColor = Color.Green
                    'For horizontal gridlines use .YAxis(0).grid to access
                End With
                With .YAxis(0).Grid
                    .LineOption = XYChartNETCtl.LineOptions.DottedLine
                    .LineColor = Color.Green
                End With
                With .Profile(0)
                    .XScale = XYChartNETCtl.C_ProfileArray.Xscales.BottomXaxis
                    .YScale = XYChartNETCtl.C_ProfileArray.Yscales.LeftYaxis
                    .LineOption = XYChartNETCtl.LineOptions.DottedLine
                    .LineWidth = XYChartNETCtl.WidthOptions.W3
                    .LineStyle = XYChartNETCtl.StyleOptions.Solid
                    .MarkerOption = XYChartNETCtl.LineOptions.NoLine
                    .LineColor = Color.Blue
                    .Label = " "
                End With
                With .XAxis(0).Scale
                    .DateTimeFormat = "h:mm"
                    .ScaleMode = XYChartNETCtl.ScaleModes.ManualScale
                    Dim startdate As String = dateList(dateList.Count - 1)
                    Dim xstart As Long = DateTimeToUnixTimestamp(CDate(New DateTime(startdate.Substring(0, 4), startdate.Substring(5, 2), startdate.Substring(8, 2), "09", "00", "00").ToString))
                    Dim xmin As Integer = (23400 + 300)
                    Dim endtimes As String = timeList(timeList.Count - 1)
                    Dim xstop As Long = DateTimeToUnixTimestamp(CDate(New DateTime(startdate.Substring(0, 4), startdate.Substring(5, 2), startdate.Substring(8, 2), endtimes.Substring(0, 2), endtimes.Substring(2, 2), endtimes.Substring(4, 2)).ToString))
                    If xstop - xstart > (23400 + 300) Then
                        xmin = xstop - xstart + 1000
                    End If
                    .ScaleManualMin = UnixTimestampToDateTime(xstart).ToOADate
                    .ScaleManualMax = UnixTimestampToDateTime(xstart + xmin).ToOADate
                    .Label = "Intraday" & "[" & UnixTimestampToDateTime(xstop) & "]"
                End With
                With .YAxis(0).Scale
                    .Visible = True
                    .LabelVertical = "Closing Value"
                    .LabelColor = Color.Black
                    .TicksColor = Color.Black
                    .ScaleMode = XYChartNETCtl.ScaleModes.ManualScale
                End With
                endList.RemoveRange(0, ltp)
                dateList.RemoveRange(0, ltp)

                timeList.RemoveRange(0, ltp)
                closeList.RemoveRange(0, ltp)

                ' As in plotsetup, the first and last entries after sorting bound the y axis.
                endList.Sort()
                .YAxis(0).Scale.ScaleManualMax = CDbl(endList(endList.Count - 1))
                .YAxis(0).Scale.ScaleManualMin = CDbl(endList(0))
                .NumProfiles = 1
                .Profile(0).NumSamples = CInt(endList.Count - 1)
                .XAxis(0).Scale.FormatStyle = XYChartNETCtl.FormatStyles.DateTime
                .Title.Label = currentname
            End With
        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Form4 counterpart of PlotYahoo: it converts the same three trimmed lists into pairs of OLE
    ''' date and close.
    ''' </summary>
    Public Function PlotMetachart()
        Dim i As Integer = 0
        Dim j As Integer = 0
        Try
            Dim JBData(countlist, 1) As Double

            While i < countlist()
                Dim dstr As String = CStr(dateList(i))
                Dim tstr As String = CStr(timeList(i))
                If tstr.Length = 5 Then
                    tstr = tstr.Insert(0, "0")
                End If

                tstr = tstr.Insert(2, ":")
                tstr = tstr.Insert(5, ":")
                tstr = tstr.Insert(0, " ")
                Dim xdatetime As Date = CDate(dstr & tstr)
                Dim xdate As Object
                xdate = xdatetime.ToOADate
                JBData(j, 0) = xdate
                JBData(j, 1) = CDbl(closeList(i))
                i += 1
                j += 1
            End While
            Form4.XyChartNETCtl2.ChartData = JBData

            Form4.XyChartNETCtl2.Refresh()
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Fetches two years of daily closes for a symbol from the Yahoo spark endpoint and fills the
    ''' shared lists. Returns 200 on success, 500 when the status is not 200 or fewer than 10 closes
    ''' arrive, and 501 on any exception.
    ''' </summary>
    Public Function download(ByVal stock As String, ByVal name As String) 'routine for daily data
        Dim request As Net.HttpWebRequest
        Dim response As Net.HttpWebResponse = Nothing
        Dim reader As StreamReader
        Dim responseData As String = ""
        Dim status As Integer = 0
        Dim m As String
        Dim d As String
        Dim h As String
        Dim min As String
        Dim s As String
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
            ' Unlike intraday, the symbol and name are set before the request, so they stay set
            ' even when the download fails.
            currentsymbol = stock
            currentname = name
            request = Net.WebRequest.Create("https://partner-query.finance.yahoo.com/v7/finance/spark?symbols=" + stock + "&range=2y&interval=1d&indicators=close&includeTimestamps=false&includePrePost=false&corsDomain=finance.yahoo.com")
            request.CookieContainer = cookiejar
            request.UserAgent = "Mozilla/5.0 (Windows NT 5.1; rv:2.0.1) Gecko/20100101 Firefox/4.0.1"
            request.Accept = "*/*"
            request.Referer = "https://finance.yahoo.com/quote/" + stock + "/history?p=" + stock
            request.Proxy = Nothing
            request.Timeout = 20000
            response = CType(request.GetResponse, Net.HttpWebResponse)
            If Not response Is Nothing Then
                status = CType(response.StatusCode, Integer)
            End If
            If status = 200 Then
                reader = New StreamReader(response.GetResponseStream)
                Dim textvalues As String
                textvalues = reader.ReadLine
                While textvalues IsNot Nothing
                    responseData = responseData + textvalues
                    textvalues = reader.ReadLine
                End While
                Dim doc = JsonConvert.DeserializeXmlNode(responseData, "result")
                Dim closenodes As XmlNodeList = doc.GetElementsByTagName("close")
                For Each close As XmlNode In closenodes
                    If close.InnerText IsNot "" Then
                        closeList.Add(close.InnerText)
                        endList.Add(close.InnerText)
                    Else
                        closeList.Add(If(closeList.Count > 0, closeList(closeList.Count - 1), closenodes.Cast(Of XmlNode).First(Function(n) n.InnerText <> "").InnerText))
                        endList.Add(closeList(closeList.Count - 1))
                    End If
                Next
                ' Open, high and low are read from the unadjopen, unadjhigh and unadjlow elements.
                ' When those elements are absent, the loops add nothing; a non-numeric value takes
                ' the close at the same index.
                Dim opennodes As XmlNodeList = doc.GetElementsByTagName("unadjopen")
                For Each open As XmlNode In opennodes
                    If IsNumeric(open.InnerText) Then
                        openList.Add(open.InnerText)
                    Else
                        openList.Add(closeList(openList.Count))
                    End If
                Next
                Dim highnodes As XmlNodeList = doc.GetElementsByTagName("unadjhigh")
                For Each high As XmlNode In highnodes
                    If IsNumeric(high.InnerText) Then
                        highList.Add(high.InnerText)
                    Else
                        highList.Add(closeList(highList.Count))
                    End If
                Next
                Dim lownodes As XmlNodeList = doc.GetElementsByTagName("unadjlow")
                For Each low As XmlNode In lownodes
                    If IsNumeric(low.InnerText) Then
                        lowList.Add(low.InnerText)
                    Else
                        lowList.Add(closeList(lowList.Count))
                    End If
                Next
                Dim timestampes As XmlNodeList = doc.GetElementsByTagName("timestamp")
                For Each timestamp As XmlNode In timestampes
                    Dim dt As Date = UnixTimestampToDateTime(timestamp.InnerText).ToLocalTime
                    m = dt.Month
                    d = dt.Day
                    h = dt.Hour
                    min = dt.Minute
                    s = dt.Second
                    If m.Length = 1 Then
                        m = m.Insert(0, "0")
                    End If
                    If d.Length = 1 Then
                        d = d.Insert(0, "0")
                    End If
                    If h.Length = 1 Then
                        h = h.Insert(0, "0")
                    End If
                    If min.Length = 1 Then
                        min = min.Insert(0, "0")
                    End If
                    If s.Length = 1 Then
                        s = s.Insert(0, "0")
                    End If
                    Dim outputdate1 As String = dt.Year & "-" & m & "-" & d
                    Dim outputdate2 As String = d & "-" & m & "-" & dt.Year
                    Dim outputtime As String = h & min & s
                    dateList.Add(outputdate1)
                    d3dateList.Add(outputdate2)
                    ' Each timestamp adds the fixed time 091500 and a volume of 0, so timeList and
                    ' volList match dateList in length.
                    timeList.Add("091500")
                    volList.Add(0)
                Next
            Else
                status = 500

            End If
            request.Abort()
            ' This count check runs even after status 200, so a response with fewer than 10 closes
            ' is also reported as 500.
            If closeList.Count < 10 Then
                status = 500
            End If
            Return (status)

        Catch ex As Exception
            Return (501)
        End Try
    End Function
    ''' <summary>
    ''' Fetches daily or longer bars over a span derived from timeinterval and period. The first
    ''' request asks for a range in whole years; if it throws, a second request asks for explicit
    ''' start and end times. Returns the HTTP status, 500 for a status other than 200, and 501 on
    ''' exception; the startdate and enddate arguments are overwritten before use.
    ''' </summary>
    Public Function DownloadYahooChart(ByVal stock As String, ByVal name As String, Optional ByVal interval As Integer = 1, Optional ByVal startdate As Integer = 0, Optional ByVal enddate As Integer = 0)
        Dim request As Net.HttpWebRequest
        Dim response As Net.HttpWebResponse
        Dim reader As StreamReader
        Dim responseData As String = ""
        Dim status As Integer = 0
        Dim m As String
        Dim d As String
        Dim h As String
        Dim min As String
        Dim s As String
        ' work out the first and last day of the requested period
        Dim dte As DateTime = DateTime.Today
        Dim dstart As Double = dte.ToOADate
        Dim outputyear As Integer
        Dim outputmonth As Integer
        Dim outputdate As Integer
        Dim curryear As Integer = dte.Year
        Dim currmonth As Integer
        Dim currdate As Integer
        Dim interv As String = "1d"
        Dim calcdate As Object
        Dim daystart As Object
        Dim dayoffset As Object
        Dim xstart As Date
        Dim totalyears As Integer
        ' interval selects the bar size: 2 gives 5d, 5 gives 1wk, 20 gives 1mo, 60 gives 3mo, and
        ' any other value keeps 1d.
        If interval = 2 Then
            interv = "5d"
        ElseIf interval = 5 Then
            interv = "1wk"
        ElseIf interval = 20 Then
            interv = "1mo"
        ElseIf interval = 60 Then
            interv = "3mo"
        End If
        ' calcdate is the look-back in days: timeinterval × period plus 74. Example: timeinterval
        ' 1 and period 250 give 324 days, so the range requested is Math.Round(324 / 365) = 1
        ' year.
        calcdate = (timeinterval * period) + 75 - 1
        daystart = dstart
        dayoffset = daystart - calcdate
        xstart = Date.FromOADate(dayoffset)
        outputyear = xstart.Year
        outputmonth = xstart.Month
        outputdate = xstart.Day

        curryear = dte.Year
        currmonth = dte.Month
        currdate = dte.Day

        totalyears = Math.Round(calcdate / 365, 0)
        ' These two times, 01:00 on the start day and 22:00 today, are sent only by the fallback
        ' request.
        startdate = DateTimeToUnixTimestamp(New DateTime(outputyear, outputmonth, outputdate, "01", "00", "00").ToString)
        enddate = DateTimeToUnixTimestamp(New DateTime(curryear, currmonth, currdate, "22", "00", "00").ToString)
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
            request = Net.WebRequest.Create("https://query1.finance.yahoo.com/v8/finance/chart/" + stock + "?region=US&lang=en-US&includePrePost=false&interval=" + interv + "&useYfid=true&range=" + totalyears.ToString + "y&corsDomain=finance.yahoo.com&.tsrc=finance")
            request.CookieContainer = cookiejar
            request.UserAgent = "Mozilla/5.0 (Windows NT 5.1; rv:2.0.1) Gecko/20100101 Firefox/4.0.1"
            request.Accept = "*/*"
            request.Referer = "https://finance.yahoo.com/chart/" + stock + "?ltr=1"
            request.Proxy = Nothing
            request.Timeout = 25000

            Try
                response = CType(request.GetResponse, System.Net.HttpWebResponse)
            Catch ex As Exception
                request.Abort()


                request = Net.WebRequest.Create("https://query2.finance.yahoo.com/v8/finance/chart/" + stock + "?formatted=true&crumb=YOUR_CRUMB&lang=en-US&region=US&period1=" + startdate.ToString + "&period2=" + enddate.ToString + "&interval=" + interv + "&events=div%7Csplit&corsDomain=finance.yahoo.com")
                request.CookieContainer = cookiejar
                request.UserAgent = "Mozilla/5.0 (Windows NT 5.1; rv:2.0.1) Gecko/20100101 Firefox/4.0.1"
                request.Accept = "*/*"
                request.Referer = "https://finance.yahoo.com/chart/" + stock + "?ltr=1"
                request.Proxy = Nothing
                request.Timeout = 25000
                response = CType(request.GetResponse, System.Net.HttpWebResponse)
            End Try
            If Not response Is Nothing Then
                status = CType(response.StatusCode, Integer)
            End If
            If status = 200 Then
                currentsymbol = stock
                ' As in intraday, apostrophes are removed from the name used for the chart title.
                currentname = name.Replace("'", "")
                reader = New StreamReader(response.GetResponseStream)
                Dim textvalues As String
                textvalues = reader.ReadLine
                While textvalues IsNot Nothing
                    responseData = responseData + textvalues
                    textvalues = reader.ReadLine
                End While
                Dim doc = JsonConvert.DeserializeXmlNode(responseData, "result")
                Dim closenodes As XmlNodeList = doc.GetElementsByTagName("close")
                For Each close As XmlNode In closenodes
                    If close.InnerText IsNot "" Then
                        closeList.Add(close.InnerText)
                        endList.Add(close.InnerText)
                    Else
                        closeList.Add(If(closeList.Count > 0, closeList(closeList.Count - 1), closenodes.Cast(Of XmlNode).First(Function(n) n.InnerText <> "").InnerText))
                        endList.Add(closeList(closeList.Count - 1))
                    End If
                Next
                Dim opennodes As XmlNodeList = doc.GetElementsByTagName("open")
                For Each open As XmlNode In opennodes
                    If IsNumeric(open.InnerText) Then
                        openList.Add(open.InnerText)
                    Else
                        openList.Add(closeList(openList.Count))
                    End If
                Next
                Dim highnodes As XmlNodeList = doc.GetElementsByTagName("high")

                For Each high As XmlNode In highnodes
                    If IsNumeric(high.InnerText) Then
                        highList.Add(high.InnerText)
                    Else
                        highList.Add(closeList(highList.Count))
                    End If
                Next
                Dim lownodes As XmlNodeList = doc.GetElementsByTagName("low")
                For Each low As XmlNode In lownodes
                    If IsNumeric(low.InnerText) Then
                        lowList.Add(low.InnerText)
                    Else
                        lowList.Add(closeList(lowList.Count))
                    End If
                Next
                Dim volnodes As XmlNodeList = doc.GetElementsByTagName("volume")
                For Each vol As XmlNode In volnodes
                    If vol.InnerText <> "" Then
                        volList.Add(vol.InnerText)
                    Else
                        volList.Add(0)
                    End If
                Next
                Dim timestampes As XmlNodeList = doc.GetElementsByTagName("timestamp")
                For Each timestamp As XmlNode In timestampes
                    Dim dt As Date = UnixTimestampToDateTime(timestamp.InnerText).ToLocalTime
                    m = dt.Month
                    d = dt.Day
                    h = dt.Hour
                    min = dt.Minute
                    s = dt.Second
                    If m.Length = 1 Then
                        m = m.Insert(0, "0")
                    End If
                    If d.Length = 1 Then
                        d = d.Insert(0, "0")
                    End If
                    If h.Length = 1 Then
                        h = h.Insert(0, "0")
                    End If
                    If min.Length = 1 Then
                        min = min.Insert(0, "0")
                    End If
                    If s.Length = 1 Then
                        s = s.Insert(0, "0")
                    End If
                    Dim outputdate1 As String = dt.Year & "-" & m & "-" & d
                    Dim outputdate2 As String = d & "-" & m & "-" & dt.Year
                    Dim outputtime As String = h & min & s
                    dateList.Add(outputdate1)
                    d3dateList.Add(outputdate2)
                    ' Every bar gets the time 091500, whatever time the timestamp held, matching
                    ' the other daily loaders.
                    timeList.Add("091500")
                Next
            Else
                status = 500

            End If
            request.Abort()
            Return (status)
        Catch ex As Exception
            Return (501)

        End Try

    End Function
    ''' <summary>
    ''' Merges consecutive bars into groups of period bars and replaces the shared lists with one
    ''' bar per group. Each group takes the date and time of its last bar, the open of its first
    ''' bar, the highest high, the lowest non-zero low, the last close and the summed volume. A
    ''' short final group is kept, and intra = 1 shortens groups at date changes as described below.
    ''' </summary>
    Public Function timeperiod(ByVal period As Integer, Optional ByVal intra As Integer = 1) 'resamples the array based on time period in days
        Dim datematch As New ArrayList
        Dim d3datematch As New ArrayList
        Dim time As New ArrayList
        Dim open As New ArrayList
        Dim high As New ArrayList
        Dim low As New ArrayList
        Dim close As New ArrayList
        Dim volume As New ArrayList
        ' This local list shadows the module's finalclose string inside timeperiod.
        Dim finalclose As New ArrayList
        Dim x As Integer = 0
        Dim AvgV As Integer = 0
        Try
            ' The loop runs while a full group still fits, that is while x <= count − period; the
            ' tail handling at the end of the loop lowers period so the last few bars form one
            ' group.
            While x <= (countlist() - period)
                ' j is the last bar of the group that starts at x.
                Dim j As Integer = x + (period - 1)
                ' With intra = 1, a group whose last bar falls on a later date than the previous
                ' group is cut short. Example with period 3: the previous group ends on bar 5 of
                ' day A, bar 6 is on A and bars 7–8 are on day B. zz ends at 2, j moves to 7 and
                ' the group becomes bars 6–7.
                If datematch.Count > 0 And intra = 1 Then
                    Dim tempdate1 As Date = datematch(datematch.Count - 1)
                    Dim tempdate2 As Date = dateList(j)
                    If tempdate2.ToOADate > tempdate1.ToOADate Then
                        Dim zz As Integer = 0
                        Do While tempdate2.ToOADate > tempdate1.ToOADate
                            zz = zz + 1
                            tempdate2 = dateList(j - zz)
                        Loop
                        j = j - (zz - 1)
                    End If
                End If
                Dim tempclose As New ArrayList
                Dim legacyclose As New ArrayList
                ' datematch holds the yyyy-MM-dd strings from dateList, and the next pass reads
                ' the last one back as a Date for the intra = 1 test.
                datematch.Add(dateList.Item(j))
                Dim thedate As String = dateList(j)
                Dim splitdate() As String = thedate.Split("-")
                ' After resampling, d3dateList entries are Date values built from the yyyy-MM-dd
                ' parts, while the loaders store them as strings.
                Dim tempdate As Date = New Date(splitdate(0), splitdate(1), splitdate(2))
                d3datematch.Add(tempdate)
                time.Add(timeList.Item(j))
                ' The group's open is its first bar's open. The high is the largest high, compared
                ' by value through byValue.
                open.Add(openList.Item(x))
                For Each temphigh In highlists(x, j - x + 1)
                    tempclose.Add(temphigh)
                Next
                tempclose.Sort(byValue)

                high.Add(tempclose(tempclose.Count - 1))

                For Each templow In lowlists(x, j - x + 1)
                    Try
                        ' A low equal to 0, or one whose comparison with 0 throws, is replaced by
                        ' the group's last close before the minimum is taken.
                        If templow <> 0 Then
                            legacyclose.Add(templow)
                        Else
                            legacyclose.Add(closeList(j))
                        End If
                    Catch ex As Exception
                        legacyclose.Add(closeList(j))
                    End Try
                Next
                legacyclose.Sort(byValue)
                low.Add(legacyclose(0))
                close.Add(closeList(j))
                ' finalclose takes endList(j), so the resampled endList holds the group closes
                ' only when endList was still in bar order.
                finalclose.Add(endList(j))
                For Each volitem In vollists(x, j - x + 1)
                    Try
                        ' Volumes are summed into an Integer, and an item that cannot be added is
                        ' skipped by the inner Catch.
                        AvgV += volitem
                    Catch ex As Exception

                    End Try
                Next
                volume.Add(AvgV)
                AvgV = 0
                tempclose.Clear()
                legacyclose.Clear()
                x = j + 1
                ' Example: 10 bars, period 3 and intra 0 give groups 0–2, 3–5 and 6–8; then x = 9
                ' exceeds 7, period drops to 1, and bar 9 forms the last group.
                If x > countlist() - period Then
                    If (countlist() - x) > 0 Then
                        period = countlist() - x
                    End If
                End If
            End While
            ' The lists are replaced only after every group is built, so an exception earlier in
            ' the loop jumps to the Catch and leaves the original bars in place.
            clearall()
            dateList.AddRange(datematch)
            d3dateList.AddRange(d3datematch)
            timeList.AddRange(time)
            openList.AddRange(open)
            highList.AddRange(high)
            lowList.AddRange(low)
            closeList.AddRange(close)
            volList.AddRange(volume)
            endList.AddRange(finalclose)

        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Empties the nine shared bar lists; the indicator lists filled by create are not touched.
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
    ''' Returns n entries starting at index m as an ArrayList.GetRange view. GetRange throws when
    ''' the range runs past the end, and the empty Catch then makes the result Nothing; the other
    ''' slice accessors below follow the same rule.
    ''' </summary>
    Public Function datelists(ByVal m As Integer, ByVal n As Integer)
        Try
            Return dateList.GetRange(m, n)
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Returns display dates chosen by Form13.pdata: 'Daily' gives day, short month name and year;
    ''' 'Intraday' adds a 12-hour time built from timeList; any other value returns the stored
    ''' d3dateList slice. Because GetRange returns a view, Clear and Add on tempdate1 replace that
    ''' slice of d3dateList itself with the display strings.
    ''' </summary>
    Public Function d3datelists(ByVal m As Integer, ByVal n As Integer)
        Try
            Dim tempdate1 As ArrayList = d3dateList.GetRange(m, n)
            If String.Equals(Form13.pdata, "Daily") Then
                tempdate1.Clear()
                Dim tempdate2 As ArrayList = dateList.GetRange(m, n)
                For Each y As String In tempdate2

                    y = y.Replace("-", "")
                    ' With the dashes removed, characters 0–3 are the year, 4–5 the month and 6–7
                    ' the day; a month of 03 and a day of 07 give '07 Mar' followed by the year.
                    tempdate1.Add(y.Substring(6, 2) + " " + StrConv(MonthName(y.Substring(4, 2), True), vbProperCase) + " " + y.Substring(0, 4))

                Next
            End If
            If String.Equals(Form13.pdata, "Intraday") Then
                tempdate1.Clear()
                Dim tempdate2 As ArrayList = dateList.GetRange(m, n)
                Dim temptime2 As ArrayList = timelists(m, n)
                Dim xb As Integer = 0
                For Each y As String In tempdate2
                    Dim x As String = temptime2(xb)
                    y = y.Replace("-", "")
                    ' A non-numeric time falls back to 091500, so the position-based substrings
                    ' below have six characters to read.
                    If Not IsNumeric(x) Then
                        x = "091500"
                    End If
                    If x.Length = 5 Then
                        x = x.Insert(0, "0")
                    End If
                    Dim zz() As String = {x.Substring(0, 2), x.Substring(2, 2)}
                    Dim zz1 As String
                    Dim zz2 As String
                    ' The hour text is compared as a number: hours 00–11 are kept with AM, 12
                    ' stays 12 with PM, and 13–23 drop by 12 with PM. Example: 143005 becomes
                    ' 02:30.05 PM.
                    If x.Substring(0, 2) < 12 Then
                        zz1 = " AM"
                        zz2 = x.Substring(0, 2)
                    Else
                        zz1 = " PM"
                        zz2 = x.Substring(0, 2) - 12
                        If zz2 = 0 Then
                            zz2 = 12
                        End If
                        If zz2.Length = 1 Then
                            zz2 = zz2.Insert(0, "0")
                        End If
                    End If
                    ' Minutes and seconds are joined with a dot, matching the 'hh:mm.ss tt'
                    ' pattern that GetJsonString uses to parse these strings back.
                    tempdate1.Add(y.Substring(6, 2) + "-" + StrConv(MonthName(y.Substring(4, 2), True), vbProperCase) + "-" + y.Substring(0, 4) + " " + zz2 + ":" + x.Substring(2, 2) + "." + x.Substring(4, 2) + zz1)
                    xb += 1
                Next

            End If
            Return (tempdate1)
        Catch ex As Exception
        End Try
    End Function
    Public Function timelists(ByVal m As Integer, ByVal n As Integer)
        Try
            Return timeList.GetRange(m, n)
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Joins the date, the time split into pairs and the close for each bar in the slice; a bar at
    ''' 093000 closing at 12.5 gives yyyy-MM-dd-09-30-00-12.5. The Substring calls assume six-digit
    ''' times.
    ''' </summary>
    Public Function datetimelists(ByVal m As Integer, ByVal n As Integer)
        Dim tempdate As New ArrayList
        Dim temptime As New ArrayList
        Dim tempprice As New ArrayList
        Dim finaldata As New ArrayList
        Try
            tempdate = dateList.GetRange(m, n)
            temptime = timeList.GetRange(m, n)
            tempprice = closeList.GetRange(m, n)
            Dim xn As Integer = 0
            For Each x As String In temptime
                finaldata.Add(tempdate(xn) & "-" & x.Substring(0, 2) & "-" & x.Substring(2, 2) & "-" & x.Substring(4, 2) & "-" & tempprice(xn))
                xn += 1
            Next
            Return (finaldata)
        Catch ex As Exception
        End Try
    End Function

    Public Function openlists(ByVal m As Integer, ByVal n As Integer)
        Try
            Return openList.GetRange(m, n)
        Catch ex As Exception
        End Try
    End Function
    Public Function closelists(ByVal m As Integer, ByVal n As Integer)
        Try
            Return closeList.GetRange(m, n)
        Catch ex As Exception
        End Try
    End Function
    Public Function highlists(ByVal m As Integer, ByVal n As Integer)
        Try
            Return highList.GetRange(m, n)
        Catch ex As Exception
        End Try
    End Function
    Public Function lowlists(ByVal m As Integer, ByVal n As Integer)
        Try
            Return lowList.GetRange(m, n)

        Catch ex As Exception
        End Try
    End Function
    Public Function endlists(ByVal m As Integer, ByVal n As Integer)
        Try
            Return endList.GetRange(m, n)

        Catch ex As Exception
        End Try
    End Function
    Public Function vollists(ByVal m As Integer, ByVal n As Integer)
        Try
            Return volList.GetRange(m, n)
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Builds four series over closeList: an m-bar weighted moving average (wmalist), an n-bar EMA
    ''' of that average (wmaema), the percentage gap between them (gaplist, copied into frankarray)
    ''' and a p-bar EMA of the gap (frankema). Slots without enough history hold 1.79E+308, so every
    ''' series is indexed by bar like closeList.
    ''' </summary>
    Public Function create(ByVal m As Integer, ByVal n As Integer, ByVal p As Integer)
        Dim barindex As Integer = 0
        Dim windowstart As Integer = 0
        Dim barweight As Integer = 1
        Dim weightno As Integer = 1
        Dim weightsum As Integer = 0
        Dim weightedsum As Double = 0
        Dim emaindex As Integer = 0
        Dim seedsum As Double = 0
        Dim wmavalue As Object
        Dim wmaemavalue As Object

        Dim gaplist As New ArrayList
        Dim frankseedsum As Double = 0
        Dim frankindex As Integer = 0
        Try
            wmalist.Clear()
            wmaema.Clear()
            gaplist.Clear()
            frankema.Clear()
            frankarray.Clear()

            ' The usual EMA weight: n = 9 gives 0.2, so each new value moves the average a fifth
            ' of the way toward itself.
            Dim multiplier As Object = 2.0 / (n + 1)
            ' weightsum ends as 1 + 2 + ... + m, the divisor for weights 1 to m; for m = 3 it is
            ' 6.
            While weightno < (m + 1)
                weightsum += weightno
                weightno += 1
            End While
            ' wmalist starts with m − 1 fillers, so its value at index i covers the closes from i
            ' − m + 1 to i.
            While barindex < (m - 1)
                wmalist.Add(1.79E+308)
                barindex += 1
            End While

            Dim y As Integer = 1
            ' When the last close is below 100, every weighted term is multiplied by 10. The EMA
            ' is seeded from the same scaled values, so the percentage gap is not changed by this
            ' factor.
            If closeList(countlist() - 1) < 100 Then
                y = 10
            End If

            While barindex < countlist()
                For Each y1 In closelists(windowstart, m)
                    ' Weights rise from 1 for the oldest close to m for the newest. Example: m = 3
                    ' and closes 10, 11, 12 give (10 + 22 + 36) × 10 / 6 ≈ 113.3, since a last
                    ' close below 100 applies the factor 10.
                    weightedsum += (y1 * barweight * y)
                    barweight += 1
                Next
                wmalist.Add(weightedsum / weightsum)
                weightedsum = 0
                barweight = 1
                barindex += 1
                windowstart += 1
            End While
            ' wmaema and gaplist get m + n − 2 fillers, then the seed: the plain mean of the first
            ' n real WMA values, placed at index m + n − 2. Example: m = 3 and n = 2 put the mean
            ' of wmalist(2) and wmalist(3) at index 3.
            While emaindex < (m - 1) + (n - 1)
                wmaema.Add(1.79E+308)
                gaplist.Add(1.79E+308)
                emaindex += 1
            End While
            For Each x1 In wmalist.GetRange(m - 1, n)
                seedsum += x1
            Next
            Dim wmaavg As Object = seedsum / n
            wmaema.Add(wmaavg)
            ' gaplist also gets a filler at the seed index, so its first real gap is at m + n − 1.
            gaplist.Add(1.79E+308)
            emaindex += 1
            While emaindex < (wmalist.Count)
                wmavalue = wmalist(emaindex)
                wmaemavalue = (wmavalue * multiplier) + (wmaema(emaindex - 1) * (1 - multiplier))
                wmaema.Add(wmaemavalue)
                ' The gap is measured in percent of the WMA; for example, a WMA of 105 against an
                ' EMA of 100 gives 5 / 105 × 100 ≈ 4.76.
                Dim gapvalue As Object = ((wmavalue - wmaemavalue) / (wmavalue)) * 100
                gaplist.Add(gapvalue)
                emaindex += 1
            End While
            frankarray.AddRange(gaplist)

            ' frankema gets m + (n - 1) + (p - 1) fillers, then a seed equal to the mean of
            ' gaplist(m + n - 1) through gaplist(m + n + p - 2).
            While frankindex < m + (n - 1) + (p - 1)
                frankema.Add(1.79E+308)
                frankindex += 1
            End While
            For Each x2 In gaplist.GetRange(m + n - 1, p)
                frankseedsum += x2
            Next
            Dim frankseed As Object = frankseedsum / p

            frankema.Add(frankseed)
            frankindex += 1

            ' The weight for the gap EMA; p = 5 gives 1/3.
            Dim multiplier2 As Object = 2.0 / (p + 1)

            ' The gap EMA runs to the end of gaplist, one value per bar, so frankema lines up with
            ' closeList.
            While frankindex < gaplist.Count
                Dim gapitem As Object = gaplist(frankindex)
                Dim frankemavalue As Object = (gapitem * multiplier2) + (frankema(frankindex - 1) * (1 - multiplier2))
                frankema.Add(frankemavalue)
                frankindex += 1
            End While
        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Percentage gap between the WMA and its EMA at bar index n, computed directly from the two
    ''' series, so it matches gaplist from create's first real gap onward. An index past the end is
    ''' caught and gives Nothing.
    ''' </summary>
    Public Function franklin(ByVal n As Integer)
        Try
            Return ((wmalist(n) - wmaema(n)) / (wmalist(n))) * 100
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' The gap EMA built by create at bar index n, or Nothing when n is out of range.
    ''' </summary>
    Public Function franklinema(ByVal n As Integer)
        Try
            Return (frankema(n))
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Returns one code per bar for the m bars from index n: 0 for none, 1 or 3 for a buy, and 2 or
    ''' 5 for a sell, which GetJsonString routes to supportdata or tradedata. The base codes come
    ''' from a swing detector on the gap series (on its running integral when Form13.tradetype is
    ''' 2). Tradetypes 0, 3, 4 and 5 then replace or adjust those codes using other rules.
    ''' </summary>
    Public Function findpeaks(ByVal n As Integer, ByVal m As Integer, ByVal peakdetect As Double)
        Try
            Dim z As Integer = 0
            Dim franklinlist As New ArrayList
            Dim zfranklinlist As New ArrayList

            Dim sortedvalues As New ArrayList
            Dim peaks As New ArrayList
            Dim finalvalues As New ArrayList
            Dim dd As Integer = -1
            If (Form13.tradetype = 2) Then ' data loaded for panchart
                Dim integralvalues As New ArrayList
                integralvalues.AddRange(franklinintegral(n, m))
                Do While z < m
                    franklinlist.Add(integralvalues(z))
                    zfranklinlist.Add(integralvalues(z))
                    sortedvalues.Add(integralvalues(z))
                    z += 1
                Loop
            ElseIf (Form13.tradetype = 0) Then ' data loaded for window analyzer
                ' peakdetect is forced to 1 here, but for this tradetype the swing codes are
                ' thrown away below in favour of FindPeaksAndTroughs.
                peakdetect = 1
                Do While z < m
                    franklinlist.Add(franklin(n + z))
                    zfranklinlist.Add(franklinema(n + z))
                    sortedvalues.Add(franklin(n + z))
                    z += 1
                Loop
            Else
                Do While z < m
                    franklinlist.Add(franklin(n + z))
                    zfranklinlist.Add(franklinema(n + z))
                    sortedvalues.Add(franklin(n + z))
                    z += 1
                Loop
            End If
            z = 0
            ' Sorting a copy gives the smallest and largest values in the window, while
            ' franklinlist keeps bar order.
            sortedvalues.Sort()
            Dim min As Object
            min = sortedvalues(0)
            Dim max As Object
            max = sortedvalues(m - 1)
            Dim delta As Object
            ' delta starts as a fraction of the full range, and mx and mn start delta below and
            ' above the first value. Inside the loop, delta is recomputed for each sample from
            ' that sample's sign.
            delta = (max - min) * peakdetect
            Dim mx As Object
            mx = franklinlist(0) - delta
            Dim mn As Object
            mn = franklinlist(0) + delta
            Dim mxval As Object
            Dim mxpos As Object
            Dim mnval As Object
            Dim mnpos As Object
            Dim lookformax1 As String
            Dim tempcall3 As String
            ' peakdetect 0.01 selects codes 1 and 2, which GetJsonString writes to supportdata;
            ' any other value selects 3 and 5, which go to tradedata.
            If peakdetect = 0.01 Then
                lookformax1 = ",1"
                tempcall3 = ",2"
            Else
                lookformax1 = ",3"
                tempcall3 = ",5"
            End If
            While z < m

                Dim this As Object
                this = franklinlist(z)
                ' Example: max 4, min −2 and peakdetect 0.25 give a delta of 1 for a positive
                ' sample and 0.5 for a negative one.
                If this > 0 Then
                    delta = max * peakdetect
                Else
                    delta = (0 - min) * peakdetect
                End If
                ' A rise above mn ends a descent. If the detector was descending (dd = 1), the
                ' lowest point seen, mnpos, is recorded as a buy; the thresholds then move to this
                ' sample and tracking turns to a new high.
                If (this > mn) Then
                    If dd = 1 Then
                        Dim tempcall2 As String = (mnpos & lookformax1)
                        peaks.Add(tempcall2)
                    End If
                    mx = this - delta
                    mn = this + delta
                    dd = 0
                    mxval = this
                    mxpos = z
                End If
                If (mxval <= this) Then
                    mxval = this
                    mxpos = z
                End If
                ' A fall below mx ends an ascent. If the detector was ascending (dd = 0), the
                ' highest point, mxpos, is recorded as a sell. Because dd starts at −1, neither
                ' branch records anything until a direction has been entered.
                If (this < mx) Then
                    If (dd = 0) Then
                        Dim tempcall1 As String = (mxpos & tempcall3)
                        peaks.Add(tempcall1)
                    End If
                    mn = this + delta
                    mx = this - delta
                    dd = 1
                    mnval = this
                    mnpos = z
                End If
                If (mnval >= this) Then
                    mnval = this
                    mnpos = z
                End If


                ' finalvalues gets one 0 per sample, so the recorded codes can then be written by
                ' index.
                finalvalues.Add(0)

                z += 1
            End While
            ' Each 'index,code' string replaces the 0 at its index, so finalvalues keeps one entry
            ' per sample.
            For Each tp As String In peaks
                Dim str() As String = tp.Split(",")
                finalvalues.RemoveAt(str(0))
                finalvalues.Insert(str(0), str(1))
            Next

            If Form13.tradetype = 0 Then
                finalvalues.Clear()
                If Form13.pdata = "Daily" Then
                    finalvalues.AddRange(FindPeaksAndTroughs(franklinlist, 3, 0.15, 1, 10))
                Else
                    finalvalues.AddRange(FindPeaksAndTroughsDynamic(franklinlist))
                End If

            End If
            ' Tradetype 3 marks sign changes of the integral from index 1 onward: negative to
            ' positive gives 3, positive to negative gives 5, and every other index gets 0,
            ' overwriting the swing codes.
            If Form13.tradetype = 3 Then
                Dim thelist1 As New ArrayList
                thelist1.AddRange(franklinintegral(n, m))
                Dim h As Integer = 1
                Do While h < thelist1.Count
                    Try
                        If (thelist1(h - 1) < 0) And (thelist1(h) > 0) Then
                            finalvalues.RemoveAt(h)
                            finalvalues.Insert(h, "3")
                        ElseIf (thelist1(h - 1) > 0) And (thelist1(h) < 0) Then
                            finalvalues.RemoveAt(h)
                            finalvalues.Insert(h, "5")
                        Else
                            finalvalues.RemoveAt(h)
                            finalvalues.Insert(h, "0")
                        End If
                    Catch ex As Exception
                    End Try
                    h += 1
                Loop
            End If
            ' Tradetype 4 marks local minima of the integral with 3 and local maxima with 5. At
            ' the last index, h + 1 is out of range, so the Catch skips it and that entry keeps
            ' its swing code.
            If Form13.tradetype = 4 Then
                Dim h As Integer = 1
                Dim thelist1 As New ArrayList
                thelist1.AddRange(franklinintegral(n, m))
                Do While h < thelist1.Count
                    Try
                        If (thelist1(h - 1) > thelist1(h)) And (thelist1(h) < thelist1(h + 1)) Then
                            finalvalues.RemoveAt(h)
                            finalvalues.Insert(h, "3")
                        ElseIf (thelist1(h - 1) < thelist1(h)) And (thelist1(h) > thelist1(h + 1)) Then
                            finalvalues.RemoveAt(h)
                            finalvalues.Insert(h, "5")
                        Else
                            finalvalues.RemoveAt(h)
                            finalvalues.Insert(h, "0")

                        End If
                    Catch ex As Exception
                    End Try
                    h += 1
                Loop
            End If
            ' Tradetype 5 clears swing buys coded 3 whose gap is positive and every swing sell
            ' coded 5, then marks each local maximum of the integral with 5. At the last index the
            ' out-of-range read ends the loop through the Catch.
            If Form13.tradetype = 5 Then
                Dim j As Integer = 1
                Dim thelist1 As New ArrayList
                thelist1.AddRange(franklinintegral(n, m))
                For Each yy As String In peaks
                    Try
                        Dim str() As String = yy.Split(",")
                        If str(1) = 3 Then
                            If franklinlist(str(0)) > 0 Then
                                finalvalues.RemoveAt(str(0))
                                finalvalues.Insert(str(0), "0")
                            End If
                        End If
                        If str(1) = 5 Then
                            finalvalues.RemoveAt(str(0))
                            finalvalues.Insert(str(0), "0")
                        End If
                    Catch ex As Exception

                    End Try
                Next
                Try
                    Do While j < thelist1.Count
                        If (thelist1(j - 1) < thelist1(j)) And (thelist1(j) > thelist1(j + 1)) Then
                            finalvalues.RemoveAt(j)
                            finalvalues.Insert(j, "5")
                        End If
                        j += 1
                    Loop
                Catch ex As Exception
                End Try
            End If
            Return (finalvalues)
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Running trapezoid sum, with unit spacing, of the gap values for m bars from index n; entry 0
    ''' is the first raw value and is not part of the sum. Example: gaps 2, 4, 6, 8 give 2, 3, 8,
    ''' 15. Fewer than three values throw, and the result is Nothing.
    ''' </summary>
    Public Function franklinintegral(ByVal n As Integer, ByVal m As Integer)
        Try
            Dim p As Integer = 1
            Dim m_last As Object
            Dim c_next As Object
            Dim datalist As New ArrayList
            Dim finaldata As New ArrayList
            datalist.AddRange(franklinlists(n, m))

            m_last = (datalist(1) + datalist(0)) / 2
            c_next = ((datalist(2) + datalist(1)) / 2) + m_last
            finaldata.Add(datalist(0))
            finaldata.Add(m_last)
            finaldata.Add(c_next)
            m_last = c_next
            p = 3
            Do While p < m
                c_next = ((datalist(p) + datalist(p - 1)) / 2) + m_last
                finaldata.Add(c_next)
                m_last = c_next
                p += 1
            Loop
            Return (finaldata)
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Gap values for m bars from index n, with any value of 100 or more replaced by 0.
    ''' </summary>
    Public Function franklinlists(ByVal n As Integer, ByVal m As Integer)
        Try
            Dim z As Integer = 0
            Dim ema As New ArrayList
            Do While z < m
                Dim y As Object = franklin(n + z)
                If y < 100 Then
                    ema.Add(franklin(n + z))
                Else
                    ema.Add(0)
                End If
                z += 1
            Loop
            Return (ema)
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Builds JavaScript array text for the chart page. data gets one OHLCV object per bar, while
    ''' tradedata and supportdata get buy, sell and hold markers from findpeaks. Bars are taken from
    ''' index 80 to the end, limited to the last 300 (Daily) or 400 (otherwise) of those, and the
    ''' final date and closes are stored in module fields.
    ''' </summary>
    Public Function GetJsonString()
        Try
            If Form13.loader = 1 Then ' data already loaded
                Return (data)
            End If
            Dim timeList1 As New ArrayList
            Dim dateList1 As New ArrayList
            Dim openList1 As New ArrayList
            Dim highList1 As New ArrayList
            Dim lowList1 As New ArrayList
            Dim closeList1 As New ArrayList
            Dim volList1 As New ArrayList
            Dim peaks As New ArrayList
            ' The first 80 bars are left out of every slice, so all lists and findpeaks see the
            ' same window starting at bar 80; lookbackperiod is the number of bars after them.
            Dim numberofrecords As Integer = 80
            Dim lookbackperiod As Object = countlist() - numberofrecords
            peaks.Clear()
            timeList1.AddRange(datetimelists(numberofrecords, lookbackperiod))
            dateList1.AddRange(d3datelists(numberofrecords, lookbackperiod))
            openList1.AddRange(openlists(numberofrecords, lookbackperiod))
            highList1.AddRange(highlists(numberofrecords, lookbackperiod))
            lowList1.AddRange(lowlists(numberofrecords, lookbackperiod))
            closeList1.AddRange(closelists(numberofrecords, lookbackperiod))
            volList1.AddRange(vollists(numberofrecords, lookbackperiod))
            peaks.AddRange(findpeaks(numberofrecords, lookbackperiod, Form13.peakdetect))
            Dim datetimeformat As String = "dd-MMM-yyyy hh:mm.ss tt" ' shows the datetime order for intraday data
            If Form13.pdata = "Daily" Then
                datetimeformat = "dd MMM yyyy"
            End If
            ' Example: a symbol AB-C.X becomes DAB_CX.
            Dim symbolname As String = currentsymbol.Replace(" ", "").Replace("-", "_").Replace("&", "").Replace(".", "").Replace("^", "").Insert(0, "D") 'the format for javascript cannot have hyphens in variable name


            data = "var " + symbolname + " = ["
            tradedata = "var " + symbolname + "_T = ["
            supportdata = "var " + symbolname + "_S = ["
            Dim i As Integer = 0
            If String.Equals(Form13.pdata, "Daily") Then ' historical
                ' The Daily export starts 300 rows from the end, but only when at least 100 rows
                ' would be skipped; otherwise it starts at 0. Example: 500 rows start at 200,
                ' while 380 rows start at 0 because 80 < 100. Intraday uses 400 and 360 the same
                ' way.
                i = dateList1.Count - 300
                If i < 100 Then
                    i = 0
                End If
            Else ' intraday data
                i = dateList1.Count - 400
                If i < (4 * 90) Then
                    i = 0
                End If
            End If
            Dim j As Integer = 0
            Do While i < dateList1.Count
                Dim jsondata As String
                ' A bar whose high equals its low is written with open, high, low and close all
                ' set to the close.
                If highList1(i) <> lowList1(i) Then ' creates array for plotting hlc bar
                    jsondata = "{ID:'" & i & "',Instant:'" & timeList1(i) & "',Date:'" & dateList1(i) & "',Open:'" & Decimal.Round(openList1(i), 2) & "',High:'" & Decimal.Round(highList1(i), 2) & "',Low:'" & Decimal.Round(lowList1(i), 2) & "',Close:'" & Decimal.Round(closeList1(i), 2) & "',Volume:'" & volList1(i) & "'}," ' creates array for normal ochlv data
                Else 'creates array for a cross symbol
                    jsondata = "{ID:'" & i & "',Instant:'" & timeList1(i) & "',Date:'" & dateList1(i) & "',Open:'" & Decimal.Round(closeList1(i), 2) & "',High:'" & Decimal.Round(closeList1(i), 2) & "',Low:'" & Decimal.Round(closeList1(i), 2) & "',Close:'" & Decimal.Round(closeList1(i), 2) & "',Volume:'" & volList1(i) & "'}," ' creates array for normal ochlv data
                End If
                ' Codes 1 and 2 go to supportdata and codes 3, 4 and 5 go to tradedata; buys and
                ' holds are priced at the bar's low and sells at its high. ParseExact needs the
                ' date text in datetimeformat, which is the form d3datelists produces for the same
                ' pdata value.
                If peaks(i) > 0 Then ' creates array for sell/buy trades
                    Dim buytrade As String
                    Select Case peaks(i)
                        Case 1 ' buy
                            buytrade = "{ date: parseDate('" & dateList1(i) & "'), type: 'buy', price: '" & Decimal.Round(lowList1(i), 2) & "' },"
                            supportdata += buytrade
                            lastbuytime = DateTime.ParseExact(dateList1(i), datetimeformat, CultureInfo.InvariantCulture)
                        Case 2 ' sell
                            buytrade = "{ date: parseDate('" & dateList1(i) & "'), type: 'sell', price: '" & Decimal.Round(highList1(i), 2) & "' },"
                            supportdata += buytrade
                            lastselltime = DateTime.ParseExact(dateList1(i), datetimeformat, CultureInfo.InvariantCulture)
                        Case 3 ' buy
                            buytrade = "{ date: parseDate('" & dateList1(i) & "'), type: 'buy', price: '" & Decimal.Round(lowList1(i), 2) & "' },"
                            tradedata += buytrade
                            lastbuytime = DateTime.ParseExact(dateList1(i), datetimeformat, CultureInfo.InvariantCulture)
                        Case 4 ' hold
                            buytrade = "{ date: parseDate('" & dateList1(i) & "'), type: 'hold', price: '" & Decimal.Round(lowList1(i), 2) & "' },"
                            tradedata += buytrade
                        Case 5 ' sell
                            buytrade = "{ date: parseDate('" & dateList1(i) & "'), type: 'sell', price: '" & Decimal.Round(highList1(i), 2) & "' },"
                            tradedata += buytrade
                            lastselltime = DateTime.ParseExact(dateList1(i), datetimeformat, CultureInfo.InvariantCulture)

                    End Select

                End If
                data += jsondata
                j += 1

                i += 1
            Loop
            data = data + "];"

            ' When buysell or supportresistance is off, the matching marker array is replaced by
            ' an empty one, but lastbuytime and lastselltime were still updated in the loop.
            If Form13.buysell = 1 Then
                tradedata += "];"
            Else
                tradedata = "var " + symbolname + "_T = [];"
            End If
            If Form13.supportresistance = 1 Then
                supportdata += "];"
            Else
                supportdata = "var " + symbolname + "_S = [];"
            End If
            ' totalrecords counts the rows written. finaldate and the two closes come from the
            ' last two exported rows, so with a single row the read of closeList1(i − 2) throws
            ' and the function returns Nothing.
            totalrecords = j
            finaldate = dateList1(i - 1)
            finalclose = closeList1(i - 1)
            previousclose = closeList1(i - 2)
            Return (data)
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Returns one direction code per input value: 3 where a trough starts an uptrend, 5 where a
    ''' peak starts a downtrend, and 0 elsewhere. The values are first smoothed with an EMA. A turn
    ''' in the smoothed slope counts only when it lies at least minSwing from the previous extreme.
    ''' A trend that has gone breakoutBars bars without a new extreme flips once the EMA crosses
    ''' that extreme.
    ''' </summary>
    Public Function FindPeaksAndTroughs(ByVal prices As ArrayList, Optional ByVal emaPeriod As Integer = 3, Optional ByVal minSwing As Double = 0.15, Optional ByVal confirmBars As Integer = 1, Optional ByVal breakoutBars As Integer = 10) As ArrayList
        Dim directions As New ArrayList() ' 0=none, 3=uptrend, 5=downtrend
        ' Fewer than 3 values return an empty list, since a turn needs two slopes.
        If prices Is Nothing OrElse prices.Count < 3 Then
            Return directions
        End If

        Dim length As Integer = prices.Count

        ' Initialize directions to 0
        For i As Integer = 0 To length - 1
            directions.Add(0)
        Next

        Try
            ' Calculate EMA-smoothed prices
            Dim ema As Double() = New Double(length - 1) {}
            ' emaPeriod 3 gives alpha 0.5. Example: values 1, 3, 2 smooth to 1, 2, 2; at i = 2 the
            ' slope goes from +1 to 0, giving a peak of 2 that is 1 away from the first value, so
            ' directions(2) = 5.
            Dim alpha As Double = 2.0 / (emaPeriod + 1)
            ema(0) = prices(0)
            For i As Integer = 1 To length - 1
                ema(i) = alpha * CDbl(prices(i)) + (1.0 - alpha) * ema(i - 1)
            Next

            ' Initialize peak/trough detection variables
            Dim lastExtreme As Double = ema(0)
            Dim lastExtremeIndex As Integer = 0
            Dim currentTrend As Integer = 0 ' 0=none, 3=uptrend, 5=downtrend

            ' Identify potential peaks and troughs
            For i As Integer = 2 To length - 1
                Dim prevSlope As Double = ema(i - 1) - ema(i - 2)
                Dim currSlope As Double = ema(i) - ema(i - 1)

                ' Check for potential peak (slope changes from increasing to decreasing or flat)
                If prevSlope > 0 AndAlso currSlope <= 0 Then
                    Dim potentialPeak As Double = ema(i - 1)

                    ' Check if swing from last extreme meets minimum swing
                    Dim swing As Double = Math.Abs(potentialPeak - lastExtreme)
                    If swing >= minSwing Then
                        ' Check if price confirms by going lower within confirmBars
                        Dim confirmed As Boolean = True
                        ' With confirmBars = 1, this checks only ema(i), which currSlope ≤ 0
                        ' already keeps at or below the peak. Larger values look further ahead,
                        ' and indexes past the end are not checked.
                        For j As Integer = 1 To confirmBars
                            If (i + j - 1) < length Then
                                If ema(i + j - 1) > potentialPeak Then
                                    confirmed = False
                                    Exit For
                                End If
                            End If
                        Next

                        If confirmed Then
                            ' Peak marks the start of a downtrend
                            directions(i) = 5
                            lastExtreme = potentialPeak
                            lastExtremeIndex = i
                            currentTrend = 5
                        End If
                    End If
                End If
                ' Check for potential trough (slope changes from decreasing to increasing or flat)
                If prevSlope < 0 AndAlso currSlope >= 0 Then
                    Dim potentialTrough As Double = ema(i - 1)

                    ' Check if swing from last extreme meets minimum swing
                    Dim swing As Double = Math.Abs(potentialTrough - lastExtreme)
                    If swing >= minSwing Then
                        ' Check if price confirms by going higher within confirmBars
                        Dim confirmed As Boolean = True
                        For j As Integer = 1 To confirmBars
                            If (i + j - 1) < length Then
                                If ema(i + j - 1) < potentialTrough Then
                                    confirmed = False
                                    Exit For
                                End If
                            End If
                        Next

                        If confirmed Then
                            ' Trough marks the start of an uptrend
                            directions(i) = 3
                            lastExtreme = potentialTrough
                            lastExtremeIndex = i
                            currentTrend = 3
                        End If
                    End If
                End If
                ' In an uptrend for at least breakoutBars and below the last extreme: switch to downtrend
                If currentTrend = 3 Then
                    ' Example with breakoutBars 10: a trough sets lastExtreme at bar 20, and from
                    ' bar 30 onward the first bar whose EMA is below that trough flips the trend
                    ' down and becomes the new extreme.
                    If (i - lastExtremeIndex) >= breakoutBars Then
                        If ema(i) < lastExtreme Then
                            directions(i) = 5
                            lastExtreme = ema(i)
                            lastExtremeIndex = i
                            currentTrend = 5
                        End If
                    End If
                End If

                ' In a downtrend for at least breakoutBars and above the last extreme: switch to uptrend
                If currentTrend = 5 Then
                    If (i - lastExtremeIndex) >= breakoutBars Then
                        If ema(i) > lastExtreme Then
                            directions(i) = 3
                            lastExtreme = ema(i)
                            lastExtremeIndex = i
                            currentTrend = 3
                        End If
                    End If
                End If
            Next
        Catch
            ' In case of error, just return the current state
        End Try

        Return directions
    End Function

    ''' <summary>
    ''' Uses the same peak, trough and breakout rules as FindPeaksAndTroughs, with two adaptive
    ''' parts. The EMA period lengthens when the series moves little near zero, and the minimum
    ''' swing grows with the recent average step size.
    ''' </summary>
    Public Function FindPeaksAndTroughsDynamic(ByVal prices As ArrayList, Optional ByVal baseEmaPeriod As Integer = 3, Optional ByVal maxEmaPeriod As Integer = 12, Optional ByVal minMinSwing As Double = 0.03, Optional ByVal maxMinSwing As Double = 0.1, Optional ByVal slopeLookback As Integer = 5, Optional ByVal confirmBars As Integer = 1, Optional ByVal breakoutBars As Integer = 10, Optional ByVal weakSlopeThreshold As Double = 0.02, Optional ByVal zeroProximityThreshold As Double = 0.15) As ArrayList


        Dim directions As New ArrayList() ' 0=none, 3=uptrend, 5=downtrend
        If prices Is Nothing OrElse prices.Count < 3 Then
            Return directions
        End If

        Dim length As Integer = prices.Count

        ' Initialize directions to 0
        For i As Integer = 0 To length - 1
            directions.Add(0)
        Next

        Try

            ' The values are copied once into a Double array, so the slope loops read numbers
            ' rather than boxed objects.
            Dim p(length - 1) As Double
            For i As Integer = 0 To length - 1
                p(i) = prices(i)
            Next

            ' Initialize dynamic EMA array
            Dim ema(length - 1) As Double
            ema(0) = p(0)

            Dim lastExtreme As Double = ema(0)
            Dim lastExtremeIndex As Integer = 0
            Dim currentTrend As Integer = 0 ' 0=none, 3=uptrend, 5=downtrend

            ' Calculate dynamic EMA
            For i As Integer = 1 To length - 1
                ' Calculate slope using a lookback window
                Dim slope As Double = 0
                If i >= slopeLookback Then
                    Dim sumDiffs As Double = 0.0
                    ' The slope for the EMA uses the slopeLookback − 1 steps ending at p(i − 1),
                    ' so the current value does not affect its own smoothing period; before i
                    ' reaches slopeLookback, the slope is 0.
                    For k As Integer = (i - slopeLookback + 1) To (i - 1)
                        sumDiffs += Math.Abs(p(k) - p(k - 1))
                    Next
                    slope = sumDiffs / (slopeLookback - 1) ' Average of differences
                End If

                Dim currentPeriod As Integer = baseEmaPeriod

                ' A slope of 0 before slopeLookback also counts as weak, so early values near zero
                ' get the longest period.
                If slope < weakSlopeThreshold Then ' With some threshold
                    If Math.Abs(p(i - 1)) < zeroProximityThreshold Then ' the price is close to 0
                        ' ratio is 1 at slope 0 and falls to 0 at slope = weakSlopeThreshold
                        Dim ratio As Double = 1.0 - (slope / weakSlopeThreshold)
                        If ratio < 0 Then ratio = 0
                        If ratio > 1 Then ratio = 1
                        ' Example: a slope of 0.01 with threshold 0.02 gives ratio 0.5 and period
                        ' 3 + CInt(4.5) = 7, because CInt rounds halves to even; alpha is then
                        ' 0.25.
                        currentPeriod = baseEmaPeriod + CInt((maxEmaPeriod - baseEmaPeriod) * ratio)
                    End If
                End If

                Dim alpha As Double = 2.0 / (currentPeriod + 1)
                ema(i) = alpha * p(i) + (1.0 - alpha) * ema(i - 1)
            Next

            ' Peak/trough detection
            For i As Integer = 2 To length - 1
                ' Set minSwing dynamically based on recent slope
                Dim minSwing As Double = minMinSwing
                If i >= slopeLookback Then
                    ' e.g average slope
                    Dim sumDiffs As Double = 0.0
                    ' This window includes the step into p(i) and divides by slopeLookback, unlike
                    ' the EMA slope above.
                    For k As Integer = (i - slopeLookback + 1) To i
                        sumDiffs += Math.Abs(p(k) - p(k - 1))
                    Next
                    Dim currentSlope As Double = sumDiffs / slopeLookback
                    ' Scale minSwing between minMinSwing and maxMinSwing
                    Dim ratio As Double = currentSlope / maxMinSwing
                    If ratio > 1 Then ratio = 1
                    If ratio < 0 Then ratio = 0
                    ' Example: an average step of 0.05 gives ratio 0.5 and minSwing 0.03 + 0.07 ×
                    ' 0.5 = 0.065; steps of 0.1 or more give 0.1.
                    minSwing = minMinSwing + (maxMinSwing - minMinSwing) * ratio
                End If
                Dim prevSlope As Double = ema(i - 1) - ema(i - 2)
                Dim currSlope As Double = ema(i) - ema(i - 1)
                ' Check for peak
                If prevSlope > 0 AndAlso currSlope <= 0 Then
                    Dim potentialPeak As Double = ema(i - 1)
                    Dim swing As Double = Math.Abs(potentialPeak - lastExtreme)
                    If swing >= minSwing Then
                        ' Confirm
                        Dim confirmed As Boolean = True
                        For j As Integer = 1 To confirmBars
                            If (i + j - 1) < length Then
                                If ema(i + j - 1) > potentialPeak Then
                                    confirmed = False
                                    Exit For
                                End If
                            End If
                        Next
                        If confirmed Then
                            ' Peak marks the start of a downtrend
                            directions(i) = 5
                            lastExtreme = potentialPeak
                            lastExtremeIndex = i
                            currentTrend = 5
                        End If
                    End If
                End If
                ' Check for trough
                If prevSlope < 0 AndAlso currSlope >= 0 Then
                    Dim potentialTrough As Double = ema(i - 1)
                    Dim swing As Double = Math.Abs(potentialTrough - lastExtreme)
                    If swing >= minSwing Then
                        ' Confirm
                        Dim confirmed As Boolean = True
                        For j As Integer = 1 To confirmBars
                            If (i + j - 1) < length Then
                                If ema(i + j - 1) < potentialTrough Then
                                    confirmed = False
                                    Exit For
                                End If
                            End If
                        Next
                        If confirmed Then
                            ' Trough marks the start of an uptrend
                            directions(i) = 3
                            lastExtreme = potentialTrough
                            lastExtremeIndex = i
                            currentTrend = 3
                        End If
                    End If
                End If
                ' In an uptrend for at least breakoutBars and below the last extreme: switch to downtrend
                If currentTrend = 3 Then
                    If (i - lastExtremeIndex) >= breakoutBars Then
                        If ema(i) < lastExtreme Then
                            directions(i) = 5
                            lastExtreme = ema(i)
                            lastExtremeIndex = i
                            currentTrend = 5
                        End If
                    End If
                End If

                ' In a downtrend for at least breakoutBars and above the last extreme: switch to uptrend
                If currentTrend = 5 Then
                    If (i - lastExtremeIndex) >= breakoutBars Then
                        If ema(i) > lastExtreme Then
                            directions(i) = 3
                            lastExtreme = ema(i)
                            lastExtremeIndex = i
                            currentTrend = 3
                        End If
                    End If
                End If
            Next
        Catch
        End Try

        ' After an exception, the codes set before it are returned and the remaining entries stay
        ' 0.
        Return directions
    End Function

End Module
