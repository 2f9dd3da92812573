' Loads price bars for one symbol into nine module-level parallel lists. The bars come either from
' the finance chart service over HTTP (intraday, YahooAPI, download) or from a local data
' directory through TradingTools.MetaLib (metaday, metadaily). Each loader clears every list
' first, so the latest load decides what all later calls see. Index-range getters hand slices of
' those lists to timeperiod, which regroups the bars in place, and to GetJsonString, which writes
' the bars as JavaScript array text. create derives from the closes a weighted moving average, its
' EMA, their percent gap and an EMA of that gap, so it must run on the current bars before
' franklin, franklinintegral and the peak finders turn the gap series into the buy and sell codes
' GetJsonString writes. The chart setup routines for Form1 and Form4 trim four of the lists to the
' last trading date and must run before the matching plot routine, which charts those trimmed
' lists.
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Xml
Imports Newtonsoft.Json

Module splitchart1
    ' Web prices arrive as text, so the price sorts compare them by value.
    Dim byValue As IComparer = Comparer(Of Object).Create(Function(a, b) CDbl(a).CompareTo(CDbl(b)))
    ''' <summary>
    ''' Filled by create with one weighted moving average of closes per bar; the first period-1
    ''' slots hold 1.79E+308, so index i matches bar i.
    ''' </summary>
    Dim wmalist As New ArrayList
    ''' <summary>
    ''' Filled by create with the EMA of wmalist, padded with 1.79E+308 up to the seed slot at index
    ''' period+period2-2.
    ''' </summary>
    Dim wmaema As New ArrayList
    ''' <summary>
    ''' Filled by create with the EMA of the percent gap between wmalist and wmaema; franklinema
    ''' reads it by bar index.
    ''' </summary>
    Dim frankema As New ArrayList
    ''' <summary>
    ''' Filled by create with a copy of the percent-gap series, using the same indexes as wmaema.
    ''' </summary>
    Dim frankarray As New ArrayList
    ''' <summary>
    ''' Holds the last bar array text built by GetJsonString, which hands it back unchanged when
    ''' Form13.loader is 1.
    ''' </summary>
    Dim data As String
    ''' <summary>
    ''' The nine bar lists below are parallel: index i in each is the same bar, and every loader
    ''' clears all of them before filling. dateList holds yyyy-MM-dd text.
    ''' </summary>
    Dim dateList As New ArrayList
    ''' <summary>
    ''' Holds dd-MM-yyyy text as each loader stores it.
    ''' </summary>
    Dim d3dateList As New ArrayList
    ''' <summary>
    ''' Holds HHmmss text; the daily loaders store the fixed 091500.
    ''' </summary>
    Dim timeList As New ArrayList
    ''' <summary>
    ''' Prices arrive as text from the web loaders and as record values from the MetaLib loaders, so
    ''' comparisons go through byValue or implicit conversion.
    ''' </summary>
    Dim openList As New ArrayList
    Dim highList As New ArrayList
    Dim lowList As New ArrayList
    Dim closeList As New ArrayList
    ''' <summary>
    ''' Holds volume text, or the Integer 0 where a bar has none.
    ''' </summary>
    Dim volList As New ArrayList
    Public currentsymbol As String
    Public currentname As String
    ''' <summary>
    ''' Holds the same values as closeList when loaded. countlist reports its count as the bar
    ''' count, and plotsetup trims and sorts it in place.
    ''' </summary>
    Public endList As New ArrayList
    ''' <summary>
    ''' These are set at the end of GetJsonString: the last row's date label and close, and the
    ''' close of the row before it.
    ''' </summary>
    Public finaldate As String
    Public finalclose As String
    Public previousclose As String
    ''' <summary>
    ''' Holds the number of rows GetJsonString wrote to data.
    ''' </summary>
    Public totalrecords As Integer
    ''' <summary>
    ''' Hold JavaScript array text for the trade marks (codes 3, 4, 5) and for the support marks
    ''' (codes 1, 2), built alongside data.
    ''' </summary>
    Public tradedata, supportdata As String
    ''' <summary>
    ''' Parsed from the Date label of the latest buy or sell mark GetJsonString writes; they stay
    ''' unchanged when no such mark is written.
    ''' </summary>
    Public lastbuytime, lastselltime As DateTime

    ''' <summary>
    ''' Loads recent intraday bars for stock from the chart service into the shared lists. Returns 0
    ''' for an empty symbol or a response that is not HTTP, and the HTTP status otherwise. Returns
    ''' Nothing when any step throws, including a failed fallback request or a close series with no
    ''' value at all.
    ''' </summary>
    Public Function intraday(ByVal stock As String, ByVal name As String, Optional ByVal interval As String = "1m")
        Dim period As String
        Dim respText As String = ""
        Dim wReader As StreamReader
        Dim wReq As HttpWebRequest
        Dim wResp As HttpWebResponse
        Dim status As Integer = 0
        Try
            If stock = "" Then
                Return 0
            End If
            ' The lists are cleared before the request, so any outcome other than 200 leaves them
            ' empty and countlist returns 0.
            dateList.Clear()
            d3dateList.Clear()
            timeList.Clear()
            openList.Clear()
            highList.Clear()
            lowList.Clear()
            closeList.Clear()
            volList.Clear()
            endList.Clear()
            ' Each bar size picks a history range: 1m gets 3d, 2m 5d, 5m 6d, 15m 1mo and 60m 3mo.
            ' Any other interval leaves period unset, so the URL carries an empty range value.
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
            ' Pre- and post-market bars are excluded, and the bar size and range go straight into
            ' the query string.
            wReq = WebRequest.Create("https://query1.finance.yahoo.com/v8/finance/chart/" & stock & "?region=US&lang=en-US&includePrePost=false&interval=" & interval & "&useYfid=true&range=" & period & "&corsDomain=finance.yahoo.com&.tsrc=finance")
            wReq.CookieContainer = cookiejar
            wReq.UserAgent = "Mozilla/5.0 (Windows NT 5.1; rv:2.0.1) Gecko/20100101 Firefox/4.0.1"
            wReq.Accept = "*/*"
            wReq.Referer = "https://finance.yahoo.com/chart/" & stock & "?ltr=1"
            wReq.Proxy = Nothing
            wReq.Timeout = 25000
            ' HttpWebRequest.GetResponse throws on error statuses as well as on timeouts, so the
            ' fallback below runs for both.
            Try
                wResp = TryCast(wReq.GetResponse(), HttpWebResponse)
            Catch ex As Exception
                wReq.Abort()
                ' The fallback calls equity_backfill with a 3d range and 1m interval, then reads
                ' dtstart and dtend, which go to the second host as period1 and period2 together
                ' with the requested interval.
                equity_backfill(stock, "3d", "1m")
                Dim dtstartx = dtstart
                Dim dtendx = dtend
                wReq = WebRequest.Create("https://query2.finance.yahoo.com/v8/finance/chart/" & stock & "?formatted=true&crumb=YOUR_CRUMB&lang=en-US&region=US&period1=" & dtstartx & "&period2=" & dtendx & "&interval=" & interval & "&events=div%7Csplit&corsDomain=finance.yahoo.com")
                wReq.CookieContainer = cookiejar
                wReq.UserAgent = "Mozilla/5.0 (Windows NT 5.1; rv:2.0.1) Gecko/20100101 Firefox/4.0.1"
                wReq.Accept = "*/*"
                wReq.Referer = "https://finance.yahoo.com/chart/" & stock & "?ltr=1"
                wReq.Proxy = Nothing
                wReq.Timeout = 25000
                ' This second GetResponse has no handler of its own; if it throws, the outer Catch
                ' ends the function with Nothing.
                wResp = TryCast(wReq.GetResponse(), HttpWebResponse)
            End Try
            ' TryCast yields Nothing for a response that is not an HttpWebResponse, which leaves
            ' status at 0.
            If wResp IsNot Nothing Then
                status = CInt(wResp.StatusCode)
            End If
            If status = 200 Then
                currentsymbol = stock
                currentname = name.Replace("'", "")
                ' Lines are joined without separators; JSON parsing does not need the line breaks.
                wReader = New StreamReader(wResp.GetResponseStream)
                Dim line As String
                line = wReader.ReadLine
                Do While (Not line Is Nothing)
                    respText += line
                    line = wReader.ReadLine
                Loop
                ' DeserializeXmlNode wraps the JSON under a root element named result. Each JSON
                ' array becomes repeated elements of one tag, so GetElementsByTagName returns one
                ' node per bar in series order, with JSON nulls as empty elements.
                Dim yxml As XmlDocument = JsonConvert.DeserializeXmlNode(respText, "result")
                Dim closel As XmlNodeList = yxml.GetElementsByTagName("close")
                For Each nodex As XmlNode In closel
                    If nodex.InnerText IsNot "" Then
                        closeList.Add(nodex.InnerText)
                        endList.Add(nodex.InnerText)
                    Else
                        ' A gap takes the previous close. A gap at the very first close takes the
                        ' first close that follows.
                        closeList.Add(If(closeList.Count > 0, closeList(closeList.Count - 1), closel.Cast(Of XmlNode).First(Function(n) n.InnerText <> "").InnerText))
                        ' endList receives the same filled value, which keeps it equal to
                        ' closeList entry for entry.
                        endList.Add(closeList(closeList.Count - 1))
                    End If
                Next
                ' datel holds the open elements. Closes are all loaded before this point, so a
                ' missing open, high or low takes the close of its own bar.
                Dim datel As XmlNodeList = yxml.GetElementsByTagName("open")
                For Each nodex As XmlNode In datel
                    If IsNumeric(nodex.InnerText) Then
                        openList.Add(nodex.InnerText)
                    Else
                        ' Example: when the fifth open (index 4) is not numeric, openList.Count is
                        ' 4 at that moment, so the entry copies closeList(4).
                        openList.Add(closeList(openList.Count))
                    End If
                Next
                ' openl holds the high elements, highl the low elements and lowl the volume
                ' elements; each fills its own list the same way.
                Dim openl As XmlNodeList = yxml.GetElementsByTagName("high")
                For Each nodex As XmlNode In openl
                    If IsNumeric(nodex.InnerText) Then
                        highList.Add(nodex.InnerText)
                    Else
                        highList.Add(closeList(highList.Count))
                    End If
                Next
                Dim highl As XmlNodeList = yxml.GetElementsByTagName("low")
                For Each nodex As XmlNode In highl
                    If IsNumeric(nodex.InnerText) Then
                        lowList.Add(nodex.InnerText)
                    Else
                        lowList.Add(closeList(lowList.Count))
                    End If
                Next
                Dim lowl As XmlNodeList = yxml.GetElementsByTagName("volume")
                For Each nodex As XmlNode In lowl
                    If nodex.InnerText <> "" Then
                        volList.Add(nodex.InnerText)
                    Else
                        ' An empty volume becomes the Integer 0, so volList can mix text and
                        ' numbers. timeperiod and GetJsonString read both kinds.
                        volList.Add(0)
                    End If
                Next
                ' volumel holds the timestamp elements. Each Unix time becomes local time, and its
                ' parts are zero-padded to two digits so the stored texts have fixed widths: hour
                ' 9, minute 5 and second 0 give 090500.
                Dim volumel As XmlNodeList = yxml.GetElementsByTagName("timestamp")
                For Each nodex As XmlNode In volumel
                    Dim utcTime = UnixTimestampToDateTime(nodex.InnerText)
                    Dim dateTimeLocal = utcTime.ToLocalTime
                    Dim month As String = dateTimeLocal.Month
                    Dim day As String = dateTimeLocal.Day
                    Dim hour As String = dateTimeLocal.Hour
                    Dim minute As String = dateTimeLocal.Minute
                    Dim second As String = dateTimeLocal.Second
                    If month.Length = 1 Then
                        month = month.Insert(0, "0")
                    End If
                    If day.Length = 1 Then
                        day = day.Insert(0, "0")
                    End If
                    If hour.Length = 1 Then
                        hour = hour.Insert(0, "0")
                    End If
                    If minute.Length = 1 Then
                        minute = minute.Insert(0, "0")
                    End If
                    If second.Length = 1 Then
                        second = second.Insert(0, "0")
                    End If
                    ' date1 is yyyy-MM-dd for dateList and date2 is dd-MM-yyyy for d3dateList.
                    ' Later code slices these texts by position, so the padding above matters.
                    Dim date1 = dateTimeLocal.Year & "-" & month & "-" & day
                    Dim date2 = day & "-" & month & "-" & dateTimeLocal.Year
                    Dim time1 = hour & minute & second
                    dateList.Add(date1)
                    d3dateList.Add(date2)
                    timeList.Add(time1)
                Next
            Else
                ' On a status other than 200, the current symbol and name are blanked.
                currentsymbol = ""
                currentname = ""
            End If
            wReq.Abort()
            ' Only a returned 200 means the lists were filled from this response.
            Return status
        Catch ex As Exception
        End Try
    End Function


    ''' <summary>
    ''' Loads the last few days of intraday records for stock from the MetaLib directory realdir.
    ''' Returns 0 for an empty symbol or one that OpenSecuritySymbol rejects. Returns 100 when the
    ''' second record already has the last record's date and there are fewer than 120 records, 200
    ''' after loading, and Nothing on any exception.
    ''' </summary>
    Public Function metaday(ByVal stock As String, ByVal name As String, ByVal realdir As String)
        Dim [lib] As New TradingTools.MetaLib()
        Dim newlastDate As String
        Dim dtsplit As String()
        Dim newlastDateTime As DateTime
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
            [lib].OpenDirectory(realdir, FileAccess.Read)
            If Not [lib].OpenSecuritySymbol(stock) Then
                currentsymbol = ""
                currentname = ""
                [lib].CloseDirectory()
                Return 0
            End If
            currentsymbol = stock
            currentname = name
            ' The last record is read first to learn the final trading date. MLDate is sliced as
            ' yyyyMMdd text and rejoined as yyyy-MM-dd for CDate.
            [lib].SeekForLastRecord()
            Dim priceRecord As TradingTools.PriceRecord = [lib].ReadPriceRecord()
            newlastDate = priceRecord.Date.MLDate
            dtsplit = {newlastDate.Substring(0, 4), newlastDate.Substring(4, 2), newlastDate.Substring(6, 2)}
            newlastDateTime = (CDate(Join(dtsplit, "-")))
            ' PriceRecordsLeft is read right after seeking to the first record, so totalcount is
            ' the record count the MetaLib reports from there.
            [lib].SeekForFirstRecord()
            Dim totalcount As Integer = [lib].PriceRecordsLeft
            [lib].Seek(1)
            Dim nextrecord As TradingTools.PriceRecord = [lib].ReadPriceRecord()
            Dim newnextDate As String = nextrecord.Date.MLDate
            ' When the record read after Seek(1) has the last record's date and there are also
            ' fewer than 120 records, the load ends with 100 and the lists stay empty.
            If newnextDate = newlastDate And totalcount < 120 Then
                Return 100
            End If
            ' Seek(-1) is called before the loop, which then reads records until PriceRecordsLeft
            ' reaches 0.
            [lib].Seek(-1)
            While [lib].PriceRecordsLeft > 0
                Dim nextPriceRecord As TradingTools.PriceRecord = [lib].ReadPriceRecord()
                Dim newDate As String = nextPriceRecord.Date.MLDate
                Dim dtsplit2 = {newDate.Substring(0, 4), newDate.Substring(4, 2), newDate.Substring(6, 2)}
                Dim newDate2 As DateTime = (CDate(Join(dtsplit2, "-")))
                Dim newDate3 As String = newDate.Substring(6, 2) & "-" & newDate.Substring(4, 2) & "-" & newDate.Substring(0, 4)
                Dim newDate4 As String = Join(dtsplit2, "-")
                Dim newtime As String = nextPriceRecord.Time
                ' A five-character time gains a leading zero, so 93000 becomes 093000, the same
                ' HHmmss form the web loaders store.
                If newtime.Length = 5 Then
                    newtime = newtime.Insert(0, "0")
                End If
                ' Only records dated after the last date minus 5 days are kept: with the last date
                ' on day 10 of a month, days 6 to 10 pass. The dates carry no time, so OADate
                ' differences are whole days.
                If newDate2.ToOADate > newlastDateTime.ToOADate - 5 Then
                    ' newDate4 is yyyy-MM-dd and newDate3 is dd-MM-yyyy, matching the text forms
                    ' the web loaders store.
                    dateList.Add(newDate4)
                    d3dateList.Add(newDate3)
                    timeList.Add(newtime)
                    openList.Add(nextPriceRecord.Open)
                    closeList.Add(nextPriceRecord.Close)
                    highList.Add(nextPriceRecord.High)
                    lowList.Add(nextPriceRecord.Low)
                    endList.Add(nextPriceRecord.Close)
                    volList.Add(nextPriceRecord.Volume)
                End If
            End While
            [lib].CloseDirectory()
            Return 200
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Loads up to 1200 end-of-day records for stock from the MetaLib directory eoddir. Returns 0
    ''' for an empty or unknown symbol and 100 when fewer than 120 records are left after seeking to
    ''' the first one. Returns 200 after loading and Nothing on any exception.
    ''' </summary>
    Public Function metadaily(ByVal stock As String, ByVal name As String, ByVal eoddir As String)
        Dim [lib] As New TradingTools.MetaLib()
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
            [lib].OpenDirectory(eoddir, FileAccess.Read)
            If Not [lib].OpenSecuritySymbol(stock) Then
                currentsymbol = ""
                currentname = ""
                [lib].CloseDirectory()
                Return 0
            End If
            currentsymbol = stock
            currentname = name
            [lib].SeekForFirstRecord()
            If [lib].PriceRecordsLeft < 120 Then
                Return 100
            End If
            ' With more than 1200 records, the Seek call gets the excess: 1500 records give
            ' Seek(300) before the read loop.
            If [lib].PriceRecordsLeft > 1200 Then
                [lib].Seek([lib].PriceRecordsLeft - 1200)
            End If

            While [lib].PriceRecordsLeft > 0
                Dim nextPriceRecord As TradingTools.PriceRecord = [lib].ReadPriceRecord()
                Dim newDate As String = nextPriceRecord.Date.MLDate
                Dim dtsplit2 = {newDate.Substring(0, 4), newDate.Substring(4, 2), newDate.Substring(6, 2)}
                Dim newDate2 As DateTime = (CDate(Join(dtsplit2, "-")))
                Dim newDate3 As String = newDate.Substring(6, 2) & "-" & newDate.Substring(4, 2) & "-" & newDate.Substring(0, 4)
                Dim newDate4 As String = Join(dtsplit2, "-")
                dateList.Add(newDate4)
                d3dateList.Add(newDate3)
                ' Daily records get the fixed time 091500, so code that slices or parses the time
                ' text (PlotYahoo, datetimelists, d3datelists) finds six digits.
                timeList.Add("091500")
                openList.Add(nextPriceRecord.Open)
                closeList.Add(nextPriceRecord.Close)
                highList.Add(nextPriceRecord.High)
                lowList.Add(nextPriceRecord.Low)
                endList.Add(nextPriceRecord.Close)
                volList.Add(nextPriceRecord.Volume)
            End While
            [lib].CloseDirectory()
            Return 200
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' endList.Count stands for the bar count everywhere in this module. It equals the other lists'
    ''' length only while none of them has been trimmed.
    ''' </summary>
    Public Function countlist()
        Dim number As Integer = endList.Count
        Try
            Return number
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Configures Form1's chart for the loaded bars and trims endList, dateList, timeList and
    ''' closeList to the last date. It must run before PlotYahoo, which plots exactly those lists.
    ''' Any exception stops the setup partway and returns Nothing.
    ''' </summary>
    Public Function plotsetup()
        Dim tfont As New Font("Arial", 16, FontStyle.Bold Or FontStyle.Italic)
        Try
            ' findLastday runs before any trimming, so it counts over the full lists.
            Dim lastdate = findLastday()
            Form1.XyChartNETCtl1.ClearChartData()
            With Form1.XyChartNETCtl1
                .LogEvent.DisplayErrorMsg = False
                .Title.Font = tfont
                .Title.Color = Color.Blue
                .ZoomWindowColor = Color.Yellow
                ' ------------ KEY PARAMETERS START -------------------------------------------
                .Chart3D.Visible = False
                .KeyParameter.SaveLayoutOption = XYChartNet.XYChartNETCtl.ParameterOptions.Xaxis_Yaxis_C
                .Chart3D.UseMyParameters = False
                .KeyParameter.ShareHostGraph = False
                '------------ KEY PARAMETERS END ----------------------------------------------
                ' ------------ GRADIENT SETTINGS START -------------------------------------------------
                .Gradient.GradientOption = XYChartNet.XYChartNETCtl.GradientOptions.DoubleColor
                .Gradient.StartColor = Color.White
                .Gradient.EndColor = Color.White
                .Gradient.Orientation = XYChartNet.XYChartNETCtl.OrientationOptions.Diagonal_Down
                ' ------------ GRADIENT SETTINGS END ----------------------------------------------------
                .Plot.Transparent = True
                .Plot.Border.LineOption = XYChartNet.XYChartNETCtl.LineOptions.LineDiscarded
                .Toolbar.Visible = True
                .Toolbar.BackColor = Color.LightGray
                .Toolbar.Dock = XYChartNet.XYChartNETCtl.PositionOptions.Top_Left
                .Legend.Visible = True
                .Legend.BorderVisible = False
                .Legend.YScaleVisible = False
                With .Crosshairs
                    .YCoordInLegend = True
                    .Color = Color.Lime
                    .Width = XYChartNet.XYChartNETCtl.WidthOptions.Line2
                    .CoordsBackcolor = Color.Lime
                    .HorizontalVisible = True 'Set to show horizontal line
                    .VerticalVisible = True 'Set to show vertical line
                End With
                '----- X-Axis START -----
                ' ------------ GRID SETTINGS START ------------------------------------------------
                With .XAxis(0).Grid
                    .LineOption = XYChartNet.XYChartNETCtl.LineOptions.LineSolid
                    .LineColor = Color.Green
                End With
                With .YAxis(0).Grid
                    .LineOption = XYChartNet.XYChartNETCtl.LineOptions.LineSolid
                    .LineColor = Color.Green
                End With
                ' ------------ GRID SETTINGS END ------------------------------------------------
                With .Profile(0)
                    .XScale = 0
                    .YScale = 0
                    .LineOption = XYChartNet.XYChartNETCtl.LineOptions.LineSolid
                    .LineWidth = XYChartNet.XYChartNETCtl.WidthOptions.Line3
                    .LineStyle = XYChartNet.XYChartNETCtl.StyleOptions.Solid
                    .MarkerOption = XYChartNet.XYChartNETCtl.LineOptions.LineDiscarded
                    'Set the color and label
                    .LineColor = Color.Blue
                    .Label = " "
                End With
                '--------- Date/Time START -------------
                With .XAxis(0).Scale
                    'Set DateTime format
                    .DateTimeFormat = "h:mm"
                    .ScaleMode = XYChartNet.XYChartNETCtl.ScaleModes.ManualRange
                    Dim lastdatestr As String
                    Dim axisspan As Integer
                    ' The axis starts at 09:00 local time on the last bar's date, read from
                    ' positions 0-3, 5-6 and 8-9 of the yyyy-MM-dd text.
                    lastdatestr = dateList(dateList.Count - 1)
                    ' The DateTime goes through ToString and back into a DateTime, which relies on
                    ' the current culture reading back its own format.
                    Dim sessionstart As DateTime = New DateTime(CInt(lastdatestr.Substring(0, 4)), CInt(lastdatestr.Substring(5, 2)), CInt(lastdatestr.Substring(8, 2)), 9, 0, 0).ToString
                    ' A span of 23700 seconds from 09:00 ends the axis at 15:35. When the last bar
                    ' is later, the span becomes its offset plus 1000 seconds: a bar at 16:00 is
                    ' 25200 seconds in, which gives 26200 and an axis end at 16:16:40.
                    axisspan = 23700
                    Dim lasttimestr As String = timeList(timeList.Count - 1)
                    Dim lastbartime = New DateTime(CInt(lastdatestr.Substring(0, 4)), CInt(lastdatestr.Substring(5, 2)), CInt(lastdatestr.Substring(8, 2)), CInt(lasttimestr.Substring(0, 2)), CInt(lasttimestr.Substring(2, 2)), CInt(lasttimestr.Substring(4, 2))).ToString
                    If DateTimeToUnixTimestamp(lastbartime) - DateTimeToUnixTimestamp(sessionstart) > axisspan Then
                        axisspan = DateTimeToUnixTimestamp(lastbartime) - DateTimeToUnixTimestamp(sessionstart) + 1000
                    End If
                    .ScaleManualMin = UnixTimestampToDateTime(DateTimeToUnixTimestamp(sessionstart)).ToOADate
                    .ScaleManualMax = UnixTimestampToDateTime(DateTimeToUnixTimestamp(sessionstart) + axisspan).ToOADate
                    ' The label shows the last bar's time after a round trip through the
                    ' Unix-timestamp helpers.
                    .Label = "Intraday [" & UnixTimestampToDateTime(DateTimeToUnixTimestamp(lastbartime)) & "]"
                End With

                '----- X-Axis END -----

                '----- Y-Axis START -----
                With .YAxis(0).Scale
                    .Visible = True
                    .LabelVertical = "Closing Value"
                    .LabelColor = Color.Black
                    .TicksColor = Color.Black
                    .ScaleMode = XYChartNet.XYChartNETCtl.ScaleModes.ManualRange
                    ' Removing the first `lastdate` entries leaves the last day's bars. openList,
                    ' highList, lowList, volList and d3dateList are not trimmed and keep their
                    ' full length.
                    endList.RemoveRange(0, lastdate)
                    dateList.RemoveRange(0, lastdate)
                    timeList.RemoveRange(0, lastdate)
                    closeList.RemoveRange(0, lastdate)
                    ' endList is sorted in place by value, price text too, only to read the minimum
                    ' and maximum for the Y scale. After this it is no longer in date order.
                    endList.Sort(byValue)
                    ' Because endList is sorted, its last and first entries are the highest and
                    ' lowest close of the last day.
                    .ScaleManualMax = endList(endList.Count - 1)
                    .ScaleManualMin = endList(0)

                End With
                '----- Y-Axis END -----
                .NumProfiles = 1
                .Profile(0).NumSamples = endList.Count - 1 'Define number of data rows

                ' The X values are OLE Automation dates, the form PlotYahoo writes with ToOADate.
                .XAxis(0).Scale.FormatStyle = XYChartNet.XYChartNETCtl.FormatStyles.DateByOleDate

                ' ------------ CHART TITLE START ------------------------------------------------------
                .Title.Label = currentname
            End With
        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' Counts the bars before the last date change. Example: days of 390, 390 and 50 bars (830 in
    ''' total) last change date after index 779, giving 780. With no date change the result is 0.
    ''' </summary>
    Public Function findLastday()
        Dim day1 As Integer = 0
        Dim lastday As Integer = 0
        ' difference is the last index, so the loop compares each pair of neighbours (day1,
        ' day1+1).
        Dim difference = countlist() - 1
        Try
            While day1 < difference
                ' The yyyy-MM-dd text converts to DateTime implicitly; a value that does not
                ' convert ends the function with Nothing.
                Dim day3 As DateTime = dateList(day1)
                Dim day4 As DateTime = dateList(day1 + 1)
                ' Only a strictly later date moves lastday, so equal or earlier dates keep the
                ' last step up found so far.
                If day3.ToOADate < day4.ToOADate Then
                    lastday = day1 + 1
                End If
                day1 += 1
            End While
            Return lastday
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Sends the trimmed bars to Form1's chart as rows of (OADate, close). It expects plotsetup to
    ''' have trimmed the lists first; countlist then gives the last day's bar count.
    ''' </summary>
    Public Function PlotYahoo()
        Dim cnt As Integer = 0
        Dim cnt2 As Integer = 0
        Dim yvalue
        Dim now_chart As Double(,)
        Try
            ReDim now_chart(CInt(countlist()), 1)
            Do While cnt < countlist()
                Dim dt1 As String = CStr(dateList(cnt))
                Dim tt1 As String = CStr(timeList(cnt))
                ' The time text is brought to HH:mm:ss: 93000 becomes 093000, then 09:30:00. A
                ' leading space then joins it to the date for CDate.
                If tt1.Length = 5 Then
                    tt1 = tt1.Insert(0, "0")
                End If
                tt1 = tt1.Insert(2, ":")
                tt1 = tt1.Insert(5, ":")
                tt1 = tt1.Insert(0, " ")
                Dim dt1b As DateTime = CDate(dt1 & tt1)
                yvalue = dt1b.ToOADate()
                now_chart(cnt2, 0) = CDbl(yvalue)
                ' closeList entries may be text; assigning one into the Double array converts it
                ' with the current culture.
                now_chart(cnt2, 1) = closeList(cnt)

                cnt += 1
                cnt2 += 1

            Loop
            Form1.XyChartNETCtl1.ChartData = now_chart
            Form1.XyChartNETCtl1.Refresh()
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Applies the same chart setup and trimming as plotsetup to Form4's chart control, and must
    ''' run before PlotMetachart for the same reason.
    ''' </summary>
    Public Function PlotMetasetup()
        Dim tfont As New Font("Arial", 16, FontStyle.Bold Or FontStyle.Italic)
        Try
            Dim lastdate = findLastday()
            Form4.XyChartNETCtl1.ClearChartData()
            With Form4.XyChartNETCtl1
                .LogEvent.DisplayErrorMsg = False
                .Title.Font = tfont
                .Title.Color = Color.Blue
                .ZoomWindowColor = Color.Yellow
                ' ------------ KEY PARAMETERS START -------------------------------------------
                .Chart3D.Visible = False
                .KeyParameter.SaveLayoutOption = XYChartNet.XYChartNETCtl.ParameterOptions.Xaxis_Yaxis_C
                .Chart3D.UseMyParameters = False
                .KeyParameter.ShareHostGraph = False
                '------------ KEY PARAMETERS END ----------------------------------------------
                ' ------------ GRADIENT SETTINGS START -------------------------------------------------
                .Gradient.GradientOption = XYChartNet.XYChartNETCtl.GradientOptions.DoubleColor
                .Gradient.StartColor = Color.White
                .Gradient.EndColor = Color.White
                .Gradient.Orientation = XYChartNet.XYChartNETCtl.OrientationOptions.Diagonal_Down
                ' ------------ GRADIENT SETTINGS END ----------------------------------------------------
                .Plot.Transparent = True
                .Plot.Border.LineOption = XYChartNet.XYChartNETCtl.LineOptions.LineDiscarded
                .Toolbar.Visible = True
                .Toolbar.BackColor = Color.LightGray
                .Toolbar.Dock = XYChartNet.XYChartNETCtl.PositionOptions.Top_Left
                .Legend.Visible = True
                .Legend.BorderVisible = False
                .Legend.YScaleVisible = False
                With .Crosshairs
                    .YCoordInLegend = True
                    .Color = Color.Lime
                    .Width = XYChartNet.XYChartNETCtl.WidthOptions.Line2
                    .CoordsBackcolor = Color.Lime
                    .HorizontalVisible = True 'Set to show horizontal line
                    .VerticalVisible = True 'Set to show vertical line
                End With
                '----- X-Axis START -----
                ' ------------ GRID SETTINGS START ------------------------------------------------
                With .XAxis(0).Grid
                    .LineOption = XYChartNet.XYChartNETCtl.LineOptions.LineSolid
                    .LineColor = Color.Green
                End With
                With .YAxis(0).Grid
                    .LineOption = XYChartNet.XYChartNETCtl.LineOptions.LineSolid
                    .LineColor = Color.Green
                End With
                ' ------------ GRID SETTINGS END ------------------------------------------------
                With .Profile(0)
                    .XScale = 0
                    .YScale = 0
                    .LineOption = XYChartNet.XYChartNETCtl.LineOptions.LineSolid
                    .LineWidth = XYChartNet.XYChartNETCtl.WidthOptions.Line3
                    .LineStyle = XYChartNet.XYChartNETCtl.StyleOptions.Solid
                    .MarkerOption = XYChartNet.XYChartNETCtl.LineOptions.LineDiscarded
                    'Set the color and label
                    .LineColor = Color.Blue
                    .Label = " "
                End With
                '--------- Date/Time START -------------
                With .XAxis(0).Scale
                    'Set DateTime format
                    .DateTimeFormat = "h:mm"
                    .ScaleMode = XYChartNet.XYChartNETCtl.ScaleModes.ManualRange
                    Dim lastdatestr As String
                    Dim axisspan As Integer
                    lastdatestr = dateList(dateList.Count - 1)
                    Dim sessionstart As DateTime = New DateTime(CInt(lastdatestr.Substring(0, 4)), CInt(lastdatestr.Substring(5, 2)), CInt(lastdatestr.Substring(8, 2)), 9, 0, 0).ToString
                    axisspan = 23700
                    Dim lasttimestr As String = timeList(timeList.Count - 1)
                    Dim lastbartime = New DateTime(CInt(lastdatestr.Substring(0, 4)), CInt(lastdatestr.Substring(5, 2)), CInt(lastdatestr.Substring(8, 2)), CInt(lasttimestr.Substring(0, 2)), CInt(lasttimestr.Substring(2, 2)), CInt(lasttimestr.Substring(4, 2))).ToString
                    If DateTimeToUnixTimestamp(lastbartime) - DateTimeToUnixTimestamp(sessionstart) > axisspan Then
                        axisspan = DateTimeToUnixTimestamp(lastbartime) - DateTimeToUnixTimestamp(sessionstart) + 1000
                    End If
                    .ScaleManualMin = UnixTimestampToDateTime(DateTimeToUnixTimestamp(sessionstart)).ToOADate
                    .ScaleManualMax = UnixTimestampToDateTime(DateTimeToUnixTimestamp(sessionstart) + axisspan).ToOADate
                    .Label = "Intraday [" & UnixTimestampToDateTime(DateTimeToUnixTimestamp(lastbartime)) & "]"
                End With

                '----- X-Axis END -----

                '----- Y-Axis START -----
                With .YAxis(0).Scale
                    .Visible = True
                    .LabelVertical = "Closing Value"
                    .LabelColor = Color.Black
                    .TicksColor = Color.Black
                    .ScaleMode = XYChartNet.XYChartNETCtl.ScaleModes.ManualRange
                    endList.RemoveRange(0, lastdate)
                    dateList.RemoveRange(0, lastdate)
                    timeList.RemoveRange(0, lastdate)
                    closeList.RemoveRange(0, lastdate)
                    endList.Sort()
                    .ScaleManualMax = endList(endList.Count - 1)
                    .ScaleManualMin = endList(0)

                End With
                '----- Y-Axis END -----
                .NumProfiles = 1
                .Profile(0).NumSamples = endList.Count - 1 'Define number of data rows

                .XAxis(0).Scale.FormatStyle = XYChartNet.XYChartNETCtl.FormatStyles.DateByOleDate

                ' ------------ CHART TITLE START ------------------------------------------------------
                .Title.Label = currentname
            End With
        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' Builds the rows the same way as PlotYahoo and sends them to Form4's chart control.
    ''' </summary>
    Public Function PlotMetachart()
        Dim cnt As Integer = 0
        Dim cnt2 As Integer = 0
        Dim yvalue
        Dim now_chart As Double(,)
        Try
            ReDim now_chart(CInt(countlist()), 1)
            Do While cnt < countlist()
                Dim dt1 As String = CStr(dateList(cnt))
                Dim tt1 As String = CStr(timeList(cnt))
                If tt1.Length = 5 Then
                    tt1 = tt1.Insert(0, "0")
                End If
                tt1 = tt1.Insert(2, ":")
                tt1 = tt1.Insert(5, ":")
                tt1 = tt1.Insert(0, " ")
                Dim dt1b As DateTime = CDate(dt1 & tt1)
                yvalue = dt1b.ToOADate()
                now_chart(cnt2, 0) = CDbl(yvalue)
                now_chart(cnt2, 1) = closeList(cnt)

                cnt += 1
                cnt2 += 1

            Loop
            Form4.XyChartNETCtl1.ChartData = now_chart
            Form4.XyChartNETCtl1.Refresh()
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Loads two years of daily closes for stock from the spark endpoint. Returns 200 when the
    ''' response is 200 and at least 10 closes were read, and 500 on another status or too few
    ''' closes. Returns 501 when anything throws, which includes the error statuses HttpWebRequest
    ''' raises as exceptions.
    ''' </summary>
    Public Function download(ByVal stock As String, ByVal name As String)
        Dim status As Integer = 0
        Dim wReq As HttpWebRequest
        Dim wResp As HttpWebResponse
        Dim respText As String = ""
        Dim wReader As StreamReader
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
            ' The symbol and name are set before the request, so they stay set even when the
            ' download fails.
            currentsymbol = stock
            currentname = name
            ' The code below reads the unadjopen, unadjhigh, unadjlow and timestamp tags. A tag
            ' absent from the response leaves its list empty while closeList still fills.
            wReq = WebRequest.Create("https://partner-query.finance.yahoo.com/v7/finance/spark?symbols=" & stock & "&range=2y&interval=1d&indicators=close&includeTimestamps=false&includePrePost=false&corsDomain=finance.yahoo.com")

            wReq.CookieContainer = cookiejar
            wReq.UserAgent = "Mozilla/5.0 (Windows NT 5.1; rv:2.0.1) Gecko/20100101 Firefox/4.0.1"
            wReq.Accept = "*/*"
            wReq.Referer = "https://finance.yahoo.com/quote/" & stock & "/history?p=" & stock
            wReq.Proxy = Nothing
            wReq.Timeout = 20000
            wResp = TryCast(wReq.GetResponse(), HttpWebResponse)
            If wResp IsNot Nothing Then
                status = CInt(wResp.StatusCode)
            End If
            If status = 200 Then
                wReader = New StreamReader(wResp.GetResponseStream)
                Dim line As String
                line = wReader.ReadLine
                Do While (Not line Is Nothing)
                    respText += line
                    line = wReader.ReadLine
                Loop

                Dim yxml As XmlDocument = JsonConvert.DeserializeXmlNode(respText, "result")
                Dim closel As XmlNodeList = yxml.GetElementsByTagName("close")
                For Each nodex As XmlNode In closel
                    If nodex.InnerText IsNot "" Then
                        closeList.Add(nodex.InnerText)
                        endList.Add(nodex.InnerText)
                    Else
                        closeList.Add(If(closeList.Count > 0, closeList(closeList.Count - 1), closel.Cast(Of XmlNode).First(Function(n) n.InnerText <> "").InnerText))
                        endList.Add(closeList(closeList.Count - 1))
                    End If
                Next
                ' A missing or non-numeric open, high or low copies the close at the same index,
                ' as in intraday.
                Dim datel As XmlNodeList = yxml.GetElementsByTagName("unadjopen")
                For Each nodex As XmlNode In datel
                    If IsNumeric(nodex.InnerText) Then
                        openList.Add(nodex.InnerText)
                    Else
                        openList.Add(closeList(openList.Count))
                    End If
                Next
                Dim openl As XmlNodeList = yxml.GetElementsByTagName("unadjhigh")
                For Each nodex As XmlNode In openl
                    If IsNumeric(nodex.InnerText) Then
                        highList.Add(nodex.InnerText)
                    Else
                        highList.Add(closeList(highList.Count))
                    End If
                Next
                Dim highl As XmlNodeList = yxml.GetElementsByTagName("unadjlow")
                For Each nodex As XmlNode In highl
                    If IsNumeric(nodex.InnerText) Then
                        lowList.Add(nodex.InnerText)
                    Else
                        lowList.Add(closeList(lowList.Count))
                    End If
                Next
                Dim volumel As XmlNodeList = yxml.GetElementsByTagName("timestamp")
                For Each nodex As XmlNode In volumel
                    Dim utcTime = UnixTimestampToDateTime(nodex.InnerText)
                    Dim dateTimeLocal = utcTime.ToLocalTime
                    Dim month As String = dateTimeLocal.Month
                    Dim day As String = dateTimeLocal.Day
                    Dim hour As String = dateTimeLocal.Hour
                    Dim minute As String = dateTimeLocal.Minute
                    Dim second As String = dateTimeLocal.Second
                    If month.Length = 1 Then
                        month = month.Insert(0, "0")
                    End If
                    If day.Length = 1 Then
                        day = day.Insert(0, "0")
                    End If
                    If hour.Length = 1 Then
                        hour = hour.Insert(0, "0")
                    End If
                    If minute.Length = 1 Then
                        minute = minute.Insert(0, "0")
                    End If
                    If second.Length = 1 Then
                        second = second.Insert(0, "0")
                    End If
                    Dim date1 = dateTimeLocal.Year & "-" & month & "-" & day
                    Dim date2 = day & "-" & month & "-" & dateTimeLocal.Year
                    Dim time1 = hour & minute & second

                    dateList.Add(date1)
                    d3dateList.Add(date2)
                    ' Each timestamp gives a bar with the fixed time 091500 and a volume of 0.
                    timeList.Add("091500")
                    volList.Add(0)
                Next
            Else
                status = 500
            End If
            wReq.Abort()
            ' Fewer than 10 closes count as a failure even after a 200 response; the lists keep
            ' what was parsed.
            If closeList.Count < 10 Then
                status = 500
            End If
            Return status
        Catch ex As Exception
            Return 501
        End Try
    End Function

    ''' <summary>
    ''' Loads daily or longer bars for stock from the chart service over a range sized from
    ''' timeinterval and ichart.period. interval picks the bar size: 2 gives 5d, 5 gives 1wk, 20
    ''' gives 1mo, 60 gives 3mo and any other value 1d. Returns the HTTP status, 500 when it is not
    ''' 200, and 501 when anything inside the Try throws.
    ''' </summary>
    Public Function YahooAPI(ByVal stock As String, ByVal name As String, Optional ByVal interval As Integer = 1, Optional ByVal startdate As Integer = 0, Optional ByVal enddate As Integer = 0)
        Dim status As Integer = 0
        Dim respText As String = ""
        Dim wReader As StreamReader
        Dim wReq As HttpWebRequest
        Dim wResp As HttpWebResponse
        Dim lastDate As Date = Date.Today
        Dim currentdate As Double = lastDate.ToOADate
        Dim year As Integer = lastDate.Year
        Dim period As String = "1d"
        Dim periodnum As Integer
        If interval = 2 Then
            period = "5d"
        ElseIf interval = 5 Then
            period = "1wk"
        ElseIf interval = 20 Then
            period = "1mo"
        ElseIf interval = 60 Then
            period = "3mo"
        End If
        ' whole is a day count: timeinterval times ichart.period, plus 74. Going back that many
        ' days from today gives the start day for the fallback request.
        Dim whole = (timeinterval * ichart.period) + 75 - 1
        Dim difference = currentdate - whole
        Dim newdate As DateTime = Date.FromOADate(difference)
        Dim year2 As Integer = newdate.Year
        Dim month2 As Integer = newdate.Month
        Dim day As Integer = newdate.Day
        year = lastDate.Year
        Dim month As Integer = lastDate.Month
        Dim day1 As Integer = lastDate.Day
        ' The years for range= are whole/365 rounded: 500 days give 1.37, so the range is 1y.
        periodnum = Math.Round(whole / 365, 0)
        ' startdate and enddate are overwritten here whatever the caller passed: 01:00 on the
        ' start day and 22:00 today. Only the fallback URL reads them.
        startdate = DateTimeToUnixTimestamp(New DateTime(year2, month2, day, 1, 0, 0).ToString())
        enddate = DateTimeToUnixTimestamp(New DateTime(year, month, day1, 22, 0, 0).ToString())
        ' The lists are cleared outside the Try, before the request.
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

            ' The first request asks for a whole-year range; the fallback below uses the explicit
            ' startdate to enddate window.
            wReq = WebRequest.Create("https://query1.finance.yahoo.com/v8/finance/chart/" & stock & "?region=US&lang=en-US&includePrePost=false&interval=" & period & "&useYfid=true&range=" & periodnum & "y&corsDomain=finance.yahoo.com&.tsrc=finance")
            wReq.CookieContainer = cookiejar
            wReq.UserAgent = "Mozilla/5.0 (Windows NT 5.1; rv:2.0.1) Gecko/20100101 Firefox/4.0.1"
            wReq.Accept = "*/*"
            wReq.Referer = "https://finance.yahoo.com/chart/" & stock & "?ltr=1"
            wReq.Proxy = Nothing
            wReq.Timeout = 25000
            Try
                wResp = TryCast(wReq.GetResponse(), HttpWebResponse)
            Catch ex As Exception
                wReq.Abort()
                wReq = WebRequest.Create("https://query2.finance.yahoo.com/v8/finance/chart/" & stock & "?formatted=true&crumb=YOUR_CRUMB&lang=en-US&region=US&period1=" & startdate & "&period2=" & enddate & "&interval=" & period & "&events=div%7Csplit&corsDomain=finance.yahoo.com")
                wReq.CookieContainer = cookiejar
                wReq.UserAgent = "Mozilla/5.0 (Windows NT 5.1; rv:2.0.1) Gecko/20100101 Firefox/4.0.1"
                wReq.Accept = "*/*"
                wReq.Referer = "https://finance.yahoo.com/chart/" & stock & "?ltr=1"
                wReq.Proxy = Nothing
                wReq.Timeout = 25000
                wResp = TryCast(wReq.GetResponse(), HttpWebResponse)
            End Try

            If wResp IsNot Nothing Then
                status = CInt(wResp.StatusCode)
            End If
            If status = 200 Then
                currentsymbol = stock
                currentname = name.Replace("'", "")
                wReader = New StreamReader(wResp.GetResponseStream)
                Dim line As String
                line = wReader.ReadLine
                Do While (Not line Is Nothing)
                    respText += line
                    line = wReader.ReadLine
                Loop
                Dim yxml As XmlDocument = JsonConvert.DeserializeXmlNode(respText, "result")
                Dim closel As XmlNodeList = yxml.GetElementsByTagName("close")
                For Each nodex As XmlNode In closel
                    If nodex.InnerText IsNot "" Then
                        closeList.Add(nodex.InnerText)
                        endList.Add(nodex.InnerText)
                    Else
                        closeList.Add(If(closeList.Count > 0, closeList(closeList.Count - 1), closel.Cast(Of XmlNode).First(Function(n) n.InnerText <> "").InnerText))
                        endList.Add(closeList(closeList.Count - 1))
                    End If
                Next
                Dim datel As XmlNodeList = yxml.GetElementsByTagName("open")
                For Each nodex As XmlNode In datel
                    If IsNumeric(nodex.InnerText) Then
                        openList.Add(nodex.InnerText)
                    Else
                        openList.Add(closeList(openList.Count))
                    End If
                Next
                Dim openl As XmlNodeList = yxml.GetElementsByTagName("high")
                For Each nodex As XmlNode In openl
                    If IsNumeric(nodex.InnerText) Then
                        highList.Add(nodex.InnerText)
                    Else
                        highList.Add(closeList(highList.Count))
                    End If
                Next
                Dim highl As XmlNodeList = yxml.GetElementsByTagName("low")
                For Each nodex As XmlNode In highl
                    If IsNumeric(nodex.InnerText) Then
                        lowList.Add(nodex.InnerText)
                    Else
                        lowList.Add(closeList(lowList.Count))
                    End If
                Next
                Dim lowl As XmlNodeList = yxml.GetElementsByTagName("volume")
                For Each nodex As XmlNode In lowl
                    If nodex.InnerText <> "" Then
                        volList.Add(nodex.InnerText)
                    Else
                        volList.Add(0)
                    End If
                Next
                Dim volumel As XmlNodeList = yxml.GetElementsByTagName("timestamp")
                For Each nodex As XmlNode In volumel
                    Dim utcTime = UnixTimestampToDateTime(nodex.InnerText)
                    Dim dateTimeLocal = utcTime.ToLocalTime
                    Dim monthText As String = dateTimeLocal.Month
                    Dim dayText As String = dateTimeLocal.Day
                    Dim hour As String = dateTimeLocal.Hour
                    Dim minute As String = dateTimeLocal.Minute
                    Dim second As String = dateTimeLocal.Second
                    If monthText.Length = 1 Then
                        monthText = monthText.Insert(0, "0")
                    End If
                    If dayText.Length = 1 Then
                        dayText = dayText.Insert(0, "0")
                    End If
                    If hour.Length = 1 Then
                        hour = hour.Insert(0, "0")
                    End If
                    If minute.Length = 1 Then
                        minute = minute.Insert(0, "0")
                    End If
                    If second.Length = 1 Then
                        second = second.Insert(0, "0")
                    End If
                    Dim date1 = dateTimeLocal.Year & "-" & monthText & "-" & dayText
                    Dim date2 = dayText & "-" & monthText & "-" & dateTimeLocal.Year
                    Dim time1 = hour & minute & second

                    dateList.Add(date1)
                    d3dateList.Add(date2)
                    ' Bars get the fixed time 091500, as in the other daily loaders; the volumes
                    ' come from the volume tags above.
                    timeList.Add("091500")
                Next
            Else
                status = 500
            End If
            wReq.Abort()
            Return status
        Catch ex As Exception
            Return 501
        End Try
    End Function

    ''' <summary>
    ''' Resamples the loaded bars in place into groups of period bars. Each group keeps its last
    ''' bar's date, time, close and end value, its first bar's open, the highest high, the lowest
    ''' low and the summed volume. With intra = 1, a group also ends at a date change. The lists are
    ''' replaced only after every group is built, so an exception leaves the old bars untouched.
    ''' </summary>
    Public Function timeperiod(ByVal period As Integer, Optional ByVal intra As Integer = 1)
        Dim newList As New ArrayList
        Dim newList2 As New ArrayList
        Dim newList3 As New ArrayList
        Dim newList4 As New ArrayList
        Dim newList5 As New ArrayList
        Dim newList6 As New ArrayList
        Dim newList7 As New ArrayList
        Dim newList8 As New ArrayList
        Dim newList9 As New ArrayList
        Dim counter As Integer = 0
        Dim vol1 As Integer = 0
        Try
            ' The loop runs while a full group fits, and the tail step at the bottom shrinks
            ' period so the last partial group is taken too. Example: 23 bars with period 5 give
            ' groups 0-4, 5-9, 10-14 and 15-19; period then becomes 3, and 20-22 is the fifth
            ' group.
            Do While counter <= countlist() - period
                Dim lastos As Integer = counter + period - 1
                If newList.Count > 0 And intra = 1 Then
                    ' newList holds the output dates as yyyy-MM-dd text; both dates convert
                    ' implicitly for the comparison.
                    Dim prevbardate As DateTime = newList(newList.Count - 1)
                    Dim groupdate As DateTime = dateList(lastos)
                    If groupdate.ToOADate > prevbardate.ToOADate Then
                        Dim backsteps As Integer = 0

                        ' Walks back from the group's end until it reaches a bar dated no later
                        ' than the previous output bar.
                        Do While groupdate.ToOADate > prevbardate.ToOADate
                            backsteps += 1
                            groupdate = dateList(lastos - backsteps)
                        Loop
                        ' When intra = 1 and a group's last bar falls on a later date than the
                        ' previous output bar, the group is cut short so it ends on the first bar
                        ' of the new date. Example: with period 5 and a new date starting at index
                        ' 7, the group at counter 5 has lastos 9 and backsteps 3, so it becomes bars
                        ' 5..7 and the next group starts at 8.
                        lastos = lastos - (backsteps - 1)
                    End If
                End If
                Dim newList1a As New ArrayList
                Dim newList1b As New ArrayList
                newList.Add(dateList(lastos))
                Dim dst1 = CStr(dateList(lastos))
                Dim date1a As String() = dst1.Split("-")
                ' The date is built from the yyyy-MM-dd parts, whatever the culture. After
                ' resampling, d3dateList therefore holds DateTime values rather than text.
                Dim date1b As DateTime = New DateTime(date1a(0), date1a(1), date1a(2))
                newList2.Add(date1b)
                newList3.Add(timeList(lastos))
                ' The open is the first bar's. The high is the largest high after the group's
                ' highs are sorted by value.
                newList4.Add(openList(counter))
                For Each stkend In highlists(counter, lastos - counter + 1)
                    newList1a.Add(stkend)
                Next
                newList1a.Sort(byValue)
                newList5.Add(newList1a(newList1a.Count - 1))
                For Each stkend In lowlists(counter, lastos - counter + 1)
                    Try
                        ' A low of 0 is replaced by the group's last close. A low that cannot be
                        ' compared with 0, such as empty text, throws and gets the same
                        ' replacement.
                        If stkend <> 0 Then
                            newList1b.Add(stkend)
                        Else
                            newList1b.Add(closeList(lastos))
                        End If
                    Catch ex As Exception
                        newList1b.Add(closeList(lastos))
                    End Try
                Next
                newList1b.Sort(byValue)
                ' After the by-value sort, index 0 holds the lowest low.
                newList6.Add(newList1b(0))
                newList7.Add(closeList(lastos))
                newList9.Add(endList(lastos))
                ' Volumes are summed as they convert; an entry whose addition throws is skipped.
                For Each stkend In vollists(counter, lastos - counter + 1)
                    Try
                        vol1 = vol1 + stkend
                    Catch ex As Exception
                    End Try
                Next
                newList8.Add(vol1)
                vol1 = 0
                newList1a.Clear()
                newList1b.Clear()
                ' counter moves past the group just taken, which may be shorter than period after
                ' a date cut.
                counter = lastos + 1
                If counter > countlist() - period AndAlso countlist() - counter > 0 Then
                    period = countlist() - counter
                End If
            Loop
            ' clearall empties all nine lists before the grouped values are appended, so every
            ' list ends with one entry per group.
            clearall()
            dateList.AddRange(newList)
            d3dateList.AddRange(newList2)
            timeList.AddRange(newList3)
            openList.AddRange(newList4)
            highList.AddRange(newList5)
            lowList.AddRange(newList6)
            closeList.AddRange(newList7)
            volList.AddRange(newList8)
            endList.AddRange(newList9)
        Catch ex As Exception
        End Try
    End Function


    ''' <summary>
    ''' Empties the nine bar lists; the indicator lists and currentsymbol are left as they are.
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
    ''' Returns n entries of dateList starting at m. As with the other range getters below, a range
    ''' outside the list makes GetRange throw, and the function returns Nothing.
    ''' </summary>
    Public Function datelists(ByVal m As Integer, ByVal n As Integer)
        Try
            Return dateList.GetRange(m, n)
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Returns n date labels starting at m, formatted by Form13.pdata. Daily turns yyyy-MM-dd into
    ''' dd Mon yyyy. Intraday adds a 12-hour time, giving dd-Mon-yyyy hh:mm.ss AM or PM.
    ''' GetJsonString later parses both forms with matching patterns. Any other pdata value returns
    ''' the d3dateList range as stored.
    ''' </summary>
    Public Function d3datelists(ByVal m As Integer, ByVal n As Integer)
        Try
            Dim list As ArrayList = d3dateList.GetRange(m, n)
            If String.Equals(Form13.pdata, "Daily") Then
                list.Clear()
                Dim dailyList As ArrayList = dateList.GetRange(m, n)
                For Each stock In dailyList
                    Dim str = CStr(stock)
                    str = str.Replace("-", "")
                    ' MonthName with True gives the abbreviated month name in the current culture,
                    ' and StrConv puts it in proper case.
                    Dim finalstr As String = str.Substring(6, 2) & " " & StrConv(MonthName(CInt(str.Substring(4, 2)), True), VbStrConv.ProperCase) & " " & str.Substring(0, 4)
                    list.Add(finalstr)
                Next
            End If
            If String.Equals(Form13.pdata, "Intraday") Then
                list.Clear()
                Dim dailyList As ArrayList = dateList.GetRange(m, n)
                Dim intradayList As ArrayList = timelists(m, n)
                Dim count As Integer = 0
                For Each stock In dailyList
                    Dim str = CStr(stock)
                    Dim str2 = CStr(intradayList(count))
                    str = str.Replace("-", "")
                    ' A time that is not numeric falls back to 091500, and a five-digit time gains
                    ' a leading zero.
                    If Not IsNumeric(str2) Then
                        str2 = "091500"
                    End If
                    If str2.Length = 5 Then
                        str2 = str2.Insert(0, "0")
                    End If
                    Dim strsplit = {str2.Substring(0, 2), str2.Substring(2, 2)}
                    Dim amtype As String
                    Dim hour As String
                    ' Hours below 12 are AM and keep their two digits. From 12 on, 12 is
                    ' subtracted, 0 shows as 12, and a single digit is padded. Example: 143005
                    ' becomes 02:30.05 PM.
                    If CDbl(str2.Substring(0, 2)) < 12 Then
                        amtype = " AM"
                        hour = str2.Substring(0, 2)
                    Else
                        amtype = " PM"
                        hour = CStr(CDbl(str2.Substring(0, 2)) - 12)
                        If CDbl(hour) = 0 Then
                            hour = CStr(12)
                        End If
                        If hour.Length = 1 Then
                            hour = hour.Insert(0, "0")
                        End If
                    End If
                    Dim finalstr As String
                    ' Minutes and seconds are joined with a colon and a dot, matching the hh:mm.ss
                    ' pattern in GetJsonString.
                    finalstr = str.Substring(6, 2) & "-" & StrConv(MonthName(CInt(str.Substring(4, 2)), True), VbStrConv.ProperCase) & "-" & str.Substring(0, 4) & " " & hour & ":" & str2.Substring(2, 2) & "." & str2.Substring(4, 2) & amtype
                    list.Add(finalstr)
                    count = count + 1
                Next
            End If
            Return list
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
    ''' Builds one text per bar from the date, the time and the close, all joined by hyphens:
    ''' yyyy-MM-dd, then hours, minutes and seconds, then the close. Time 093000 with close 101.5
    ''' gives the date followed by -09-30-00-101.5. GetJsonString writes it as the Instant field.
    ''' </summary>
    Public Function datetimelists(ByVal m As Integer, ByVal n As Integer)
        Dim list1 = New ArrayList
        Dim list2 = New ArrayList
        Dim list3 = New ArrayList
        Dim combined = New ArrayList
        Try
            list1 = dateList.GetRange(m, n)
            list2 = timeList.GetRange(m, n)
            list3 = closeList.GetRange(m, n)
            Dim but As Integer = 0
            For Each stock In list2
                Dim str = CStr(stock)
                ' The time text is read by position as six digits.
                combined.Add(list1(but) & "-" & str.Substring(0, 2) & "-" & str.Substring(2, 2) & "-" & str.Substring(4, 2) & "-" & list3(but))
                but += 1
            Next
            Return combined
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
    ''' <summary>
    ''' The volumes returned may mix text and the Integer 0.
    ''' </summary>
    Public Function vollists(ByVal m As Integer, ByVal n As Integer)
        Try
            Return volList.GetRange(m, n)
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Builds the indicator lists from closeList: a weighted moving average over period bars
    ''' (wmalist), its EMA over period2 (wmaema), the percent gap between them (frankarray) and an
    ''' EMA of that gap over period3 (frankema). Each list is padded at the front with 1.79E+308, so
    ''' index i matches bar i. With too few bars for a seed window, GetRange throws and the later
    ''' lists stay short or empty. The function returns Nothing in every case.
    ''' </summary>
    Public Function create(ByVal period As Integer, ByVal period2 As Integer, ByVal period3 As Integer)
        Dim newList1 As New ArrayList
        Dim counter As Integer = 0
        Dim counter2 As Integer = 0
        Dim loop2 As Integer = 1
        Dim loop1 As Integer = 1
        Dim emasum As Integer = 0
        Dim sum As Double = 0
        Dim sum2 As Double = 0
        Dim sum3 As Double = 0
        Dim constant2, constant3 As Object
        Dim counter3 As Integer = 0
        Dim counter4 As Integer = 0
        Try
            wmalist.Clear()
            wmaema.Clear()
            newList1.Clear()
            frankema.Clear()
            frankarray.Clear()
            ' constant2 is the EMA weight 2/(period2+1): a period2 of 9 gives 0.2.
            constant2 = 2 / (period2 + 1)
            ' emasum is 1+2+…+period, the sum of the weights: a period of 3 gives 6.
            Do While loop1 < period + 1
                emasum = emasum + loop1
                loop1 += 1
            Loop
            ' There are period-1 padding entries because the first full window ends at bar
            ' period-1.
            Do While counter < (period - 1)
                wmalist.Add(1.79E+308)
                counter += 1
            Loop
            ' The scale is chosen once from the final close and applies to every bar.
            Dim multiplier As Integer = 1
            If closeList(countlist() - 1) < 100 Then
                multiplier = 10
            End If
            ' counter2 is the window's first bar and counter its last. The weights rise from 1 on
            ' the oldest bar to period on the newest.
            Do While counter < (countlist())
                For Each stkend In closelists(counter2, period)
                    ' Closes under 100 are scaled by 10. Example: for period 3, closes 10, 11 and
                    ' 12 give (10·1 + 11·2 + 12·3)·10 = 680, and 680 / 6 = 113.33.
                    sum = sum + stkend * loop2 * multiplier
                    loop2 += 1
                Next
                wmalist.Add(sum / emasum)
                sum = 0
                loop2 = 1
                counter += 1
                counter2 += 1
            Loop
            ' The period+period2-2 padding entries put the seed at index period+period2-2, the bar
            ' of the last of the first period2 real WMA values.
            Do While counter3 < (period - 1 + period2 - 1)
                wmaema.Add(1.79E+308)
                newList1.Add(1.79E+308)
                counter3 += 1
            Loop
            ' The seed is the simple mean of the first period2 real WMA values.
            For Each stkend In wmalist.GetRange(period - 1, period2)
                sum2 = sum2 + stkend
            Next
            Dim emacurrent As Object = sum2 / period2
            wmaema.Add(emacurrent)
            ' newList1 is padded at the seed slot too, so its first real gap value sits at index
            ' period+period2-1.
            newList1.Add(1.79E+308)
            counter3 += 1

            ' Each step blends the current WMA with the previous EMA. The gap is (WMA − EMA)/WMA ×
            ' 100, so a WMA of 110 over an EMA of 100 gives 9.09.
            Do Until counter3 >= wmalist.Count
                Dim currenttask As Object = wmalist(counter3)
                Dim currentprocess As Object = currenttask * constant2 + wmaema(counter3 - 1) * (1 - constant2)
                wmaema.Add(currentprocess)
                Dim currentpercent As Object = ((currenttask - currentprocess) / currenttask) * 100
                newList1.Add(currentpercent)
                counter3 += 1
            Loop
            ' frankarray gets its own copy of the gap values, and newList1 stays local.
            frankarray.AddRange(newList1)

            ' Padding for frankema adds period3-1 more slots, so its seed sits at index
            ' period+period2+period3-2.
            Do While counter4 < (period + period2 - 1 + period3 - 1)
                frankema.Add(1.79E+308)
                counter4 += 1
            Loop
            ' The seed averages period3 values starting at the first real gap value, index
            ' period+period2-1.
            For Each stkend In newList1.GetRange(period + period2 - 1, period3)
                sum3 = sum3 + stkend
            Next
            Dim wmacurrent As Object = sum3 / period3
            frankema.Add(wmacurrent)
            counter4 += 1

            ' constant3 is 2/(period3+1). The loop carries the gap EMA on from the seed to the
            ' last bar.
            constant3 = 2 / (period3 + 1)
            Do Until counter4 >= newList1.Count
                Dim currenttask As Object = newList1(counter4)
                Dim currentprocess As Object = currenttask * constant3 + frankema(counter4 - 1) * (1 - constant3)
                frankema.Add(currentprocess)
                counter4 += 1
            Loop

        Catch ex As Exception
        End Try
    End Function


    ''' <summary>
    ''' Recomputes the percent gap at bar n from wmalist and wmaema rather than reading frankarray.
    ''' Where both hold the 1.79E+308 padding, the result is 0; an index past the end returns
    ''' Nothing.
    ''' </summary>
    Public Function franklin(ByVal n As Integer)
        Try
            Return ((wmalist(n) - wmaema(n)) / wmalist(n)) * 100
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Returns the gap EMA at bar n: 1.79E+308 inside the padding, or Nothing past the end.
    ''' </summary>
    Public Function franklinema(ByVal n As Integer)
        Try
            Return frankema(n)
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Marks buys and sells over m bars starting at bar n and returns one code per bar: 0 for none,
    ''' 1 and 2 for support buys and sells, and 3 and 5 for trade buys and sells, as GetJsonString
    ''' reads them. Form13.tradetype picks the input series and the marking rule. Type 2 uses the
    ''' running integral, type 0 replaces the result with FindPeaksAndTroughs or its dynamic form,
    ''' and types 3, 4 and 5 rewrite the marks from the integral.
    ''' </summary>
    Public Function findpeaks(ByVal n As Integer, ByVal m As Integer, ByVal peakdetect As Double)
        Try
            Dim x As Integer = 0
            Dim rvalue As New ArrayList
            Dim rvalue1 As New ArrayList
            Dim rvalue2 As New ArrayList
            Dim rvalue3 As New ArrayList
            Dim rvalue4 As New ArrayList
            Dim buylabel As String
            Dim selllabel As String
            Dim windowmax As Object
            Dim windowmin As Object
            Dim halfwidth As Object
            Dim lowerband As Object
            Dim upperband As Object
            Dim highvalue As Object
            Dim highindex As Object
            Dim lowvalue As Object
            Dim lowindex As Object
            Dim sign As Integer = -1
            ' tradetype 2 feeds the integral of the gap into the band logic instead of the gap
            ' itself.
            If Form13.tradetype = 2 Then
                Dim integralvalues As New ArrayList
                integralvalues.AddRange(franklinintegral(n, m))
                Do While x < m
                    rvalue.Add(integralvalues(x))
                    rvalue1.Add(integralvalues(x))
                    rvalue2.Add(integralvalues(x))
                    x += 1
                Loop
            ElseIf Form13.tradetype = 0 Then
                ' tradetype 0 forces peakdetect to 1, which also selects the 3/5 labels below; its
                ' band marks are replaced further down.
                peakdetect = 1
                Do While x < m
                    rvalue.Add(franklin(n + x))
                    rvalue1.Add(franklinema(n + x))
                    rvalue2.Add(franklin(n + x))
                    x += 1
                Loop
            Else
                Do While x < m
                    rvalue.Add(franklin(n + x))
                    rvalue1.Add(franklinema(n + x))
                    rvalue2.Add(franklin(n + x))
                    x += 1
                Loop
            End If
            x = 0
            ' rvalue2 is a sorted copy, read only for the window's minimum and maximum.
            rvalue2.Sort()
            windowmin = rvalue2(0)
            windowmax = rvalue2(m - 1)
            ' The first band sits around the first value with a half-width of (max − min) ×
            ' peakdetect; inside the loop the half-width is recomputed for each point.
            halfwidth = (windowmax - windowmin) * peakdetect
            lowerband = rvalue(0) - halfwidth
            upperband = rvalue(0) + halfwidth
            ' A peakdetect of exactly 0.01 labels the marks 1/2 (support); any other value labels
            ' them 3/5 (trade).
            If peakdetect = 0.01 Then
                buylabel = ",1"
                selllabel = ",2"
            Else
                buylabel = ",3"
                selllabel = ",5"
            End If
            Do While x < m
                Dim sortvalue As Object = rvalue(x)
                ' Points above 0 use windowmax × peakdetect as the half-width, and the others use
                ' −windowmin × peakdetect. With max 4, min −2 and peakdetect 0.25, these are 1 and
                ' 0.5.
                If sortvalue > 0 Then
                    halfwidth = windowmax * peakdetect
                Else
                    halfwidth = (0 - windowmin) * peakdetect
                End If
                ' Crossing above the band after a sell state emits a buy at `lowindex`, the lowest
                ' point seen since that sell. From here on, the highest point is tracked in highvalue
                ' and highindex.
                If sortvalue > upperband Then
                    ' sign starts at −1, so the first crossing in either direction only sets the
                    ' state and emits nothing.
                    If sign = 1 Then
                        Dim buytext As String = CStr(lowindex & buylabel)
                        rvalue3.Add(buytext)
                    End If
                    lowerband = sortvalue - halfwidth
                    upperband = sortvalue + halfwidth
                    sign = 0
                    highvalue = sortvalue
                    highindex = x
                End If
                If highvalue <= sortvalue Then
                    highvalue = sortvalue
                    highindex = x
                End If
                ' Crossing below the band after a buy state emits a sell at highindex, the highest point
                ' seen since that buy. From here on, the lowest point is tracked in lowvalue and
                ' lowindex.
                If sortvalue < lowerband Then
                    If sign = 0 Then
                        Dim selltext As String = CStr(highindex & selllabel)
                        rvalue3.Add(selltext)
                    End If
                    upperband = sortvalue + halfwidth
                    lowerband = sortvalue - halfwidth
                    sign = 1
                    lowvalue = sortvalue
                    lowindex = x
                End If
                If lowvalue >= sortvalue Then
                    lowvalue = sortvalue
                    lowindex = x
                End If
                ' Adding one 0 per bar keeps rvalue4 at length m; the marks are placed afterwards.
                rvalue4.Add(0)
                x += 1
            Loop

            ' Each mark text is index,code, and the code goes in at that index as text, so rvalue4
            ' mixes the Integer 0 with text codes.
            For Each values As String In rvalue3
                Dim parts() As String = values.Split(",")
                rvalue4.RemoveAt(CInt(parts(0)))
                rvalue4.Insert(CInt(parts(0)), parts(1))
            Next

            ' For tradetype 0, the band marks are discarded, and the list comes wholly from an EMA
            ' turning-point finder run on the gap series. Daily data uses the fixed version with a
            ' minimum swing of 0.15.
            If Form13.tradetype = 0 Then
                rvalue4.Clear()
                If Form13.pdata = "Daily" Then
                    rvalue4.AddRange(FindPeaksAndTroughs(rvalue, 3, 0.15, 1, 10))
                Else
                    rvalue4.AddRange(FindPeaksAndTroughsDynamic(rvalue, 3, 12, 0.03, 0.1, 5, 1, 10, 0.02, 0.15))
                End If
            End If

            If Form13.tradetype = 3 Then
                Dim integral As New ArrayList
                integral.AddRange(franklinintegral(n, m))
                Dim counter As Integer = 1
                ' tradetype 3 rewrites every index from 1 on by zero crossings of the integral:
                ' negative to positive gives 3, positive to negative gives 5, and anything else
                ' gives 0. Index 0 keeps its band mark.
                Do While counter < integral.Count
                    Try
                        If integral(counter - 1) < 0 And integral(counter) > 0 Then
                            rvalue4.RemoveAt(counter)
                            rvalue4.Insert(counter, "3")
                        ElseIf integral(counter - 1) > 0 And integral(counter) < 0 Then
                            rvalue4.RemoveAt(counter)
                            rvalue4.Insert(counter, "5")
                        Else
                            rvalue4.RemoveAt(counter)
                            rvalue4.Insert(counter, "0")
                        End If
                    Catch ex As Exception
                    End Try
                    counter += 1
                Loop
            End If

            If Form13.tradetype = 4 Then
                Dim counter As Integer = 1
                Dim integral As New ArrayList
                integral.AddRange(franklinintegral(n, m))
                Do While counter < integral.Count
                    Try
                        ' A local minimum of the integral gives 3 and a local maximum gives 5. At
                        ' the last index the read past the end throws, so that index keeps its
                        ' band mark.
                        If integral(counter - 1) > integral(counter) And integral(counter) < integral(counter + 1) Then
                            rvalue4.RemoveAt(counter)
                            rvalue4.Insert(counter, "3")
                        ElseIf integral(counter - 1) < integral(counter) And integral(counter) > integral(counter + 1) Then
                            rvalue4.RemoveAt(counter)
                            rvalue4.Insert(counter, "5")
                        Else
                            rvalue4.RemoveAt(counter)
                            rvalue4.Insert(counter, "0")
                        End If
                    Catch ex As Exception
                    End Try
                    counter += 1
                Loop
            End If

            If Form13.tradetype = 5 Then
                Dim counter As Integer = 1
                Dim integral As New ArrayList
                integral.AddRange(franklinintegral(n, m))
                ' tradetype 5 clears band buys (code 3) where the gap is above 0 and clears every
                ' band sell (code 5). With a peakdetect of 0.01 the codes are 1 and 2, so none of
                ' these checks match.
                For Each values As String In rvalue3
                    Try
                        Dim parts() As String = values.Split(",")
                        If CDbl(parts(1)) = 3 Then
                            If rvalue(CInt(parts(0))) > 0 Then
                                rvalue4.RemoveAt(CInt(parts(0)))
                                rvalue4.Insert(CInt(parts(0)), "0")
                            End If
                        End If
                        If CDbl(parts(1)) = 5 Then
                            rvalue4.RemoveAt(CInt(parts(0)))
                            rvalue4.Insert(CInt(parts(0)), "0")
                        End If
                    Catch ex As Exception
                    End Try
                Next
                Try
                    ' Then every local maximum of the integral becomes a sell. At the last index,
                    ' the read past the end ends the loop through the Catch.
                    Do While counter < integral.Count
                        If integral(counter - 1) < integral(counter) And integral(counter) > integral(counter + 1) Then
                            rvalue4.RemoveAt(counter)
                            rvalue4.Insert(counter, "5")
                        End If
                        counter += 1
                    Loop
                Catch ex As Exception
                End Try
            End If

            Return rvalue4
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Builds a running trapezoid sum of the capped gap series from franklinlists. The first entry
    ''' is the first value and the second is only the average of the first two. From the third on,
    ''' each entry adds the average of two neighbours to the one before: values 2, 4, 6, 8 give 2,
    ''' 3, 8, 15. Fewer than three values make an index throw, and the function returns Nothing.
    ''' </summary>
    Public Function franklinintegral(ByVal n As Integer, ByVal m As Integer)
        Try
            Dim avg1
            Dim avg2
            Dim rvalue As New ArrayList
            Dim rvalue1 As New ArrayList
            rvalue.AddRange(franklinlists(n, m))
            avg1 = (rvalue(1) + rvalue(0)) / 2
            avg2 = ((rvalue(2) + rvalue(1)) / 2) + avg1
            rvalue1.Add(rvalue(0))
            rvalue1.Add(avg1)
            rvalue1.Add(avg2)
            avg1 = avg2
            For x As Integer = 3 To m - 1
                avg2 = ((rvalue(x) + rvalue(x - 1)) / 2) + avg1
                rvalue1.Add(avg2)
                avg1 = avg2
            Next
            Return rvalue1
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Returns the gap values for m bars starting at n, with any value of 100 or more replaced by
    ''' 0.
    ''' </summary>
    Public Function franklinlists(ByVal n As Integer, ByVal m As Integer)
        Try
            Dim x As Integer = 0
            Dim rvalue As New ArrayList
            Do While x < m
                If franklin(n + x) < 100 Then
                    rvalue.Add(franklin(n + x))
                Else
                    rvalue.Add(0)
                End If
                x += 1
            Loop
            Return rvalue
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Marks bars with the band logic of findpeaks, applied to the raw gap series, with two
    ''' additions. A hold mark 4 goes where the gap EMA crosses up through 2.5 on Daily data or 0.25
    ''' on Intraday data. When peakdetect is 1, marks also go at every sign change of the clipped
    ''' step-to-step change. Close marks are then thinned out, and the function returns one code per
    ''' bar.
    ''' </summary>
    Public Function findpeaks_old1(ByVal n As Integer, ByVal m As Integer, ByVal peakdetect As Double)
        Try
            Dim x As Integer = 0
            Dim rvalue As New ArrayList
            Dim rvalue1 As New ArrayList
            Dim rvalue2 As New ArrayList
            Dim rvalue3 As New ArrayList
            Dim rvalue4 As New ArrayList
            Dim buylabel As String
            Dim selllabel As String
            Dim windowmax As Object
            Dim windowmin As Object
            Dim halfwidth As Object
            Dim lowerband As Object
            Dim upperband As Object
            Dim highvalue As Object
            Dim highindex As Object
            Dim lowvalue As Object
            Dim lowindex As Object
            Dim sign As Integer = -1
            Do While x < m
                rvalue.Add(franklin(n + x))
                rvalue1.Add(franklinema(n + x))
                rvalue2.Add(franklin(n + x))
                x += 1
            Loop
            x = 0
            rvalue2.Sort()
            windowmin = rvalue2(0)
            windowmax = rvalue2(m - 1)
            halfwidth = (windowmax - windowmin) * peakdetect
            lowerband = rvalue(0) - halfwidth
            upperband = rvalue(0) + halfwidth
            If peakdetect = 0.01 Then
                buylabel = ",1"
                selllabel = ",2"
            Else
                buylabel = ",3"
                selllabel = ",5"
            End If
            Do While x < m
                Dim sortvalue As Object = rvalue(x)
                If sortvalue > 0 Then
                    halfwidth = windowmax * peakdetect
                Else
                    halfwidth = (0 - windowmin) * peakdetect
                End If
                If sortvalue > upperband Then
                    If sign = 1 Then
                        Dim buytext As String = CStr(lowindex & buylabel)
                        rvalue3.Add(buytext)
                    End If
                    lowerband = sortvalue - halfwidth
                    upperband = sortvalue + halfwidth
                    sign = 0
                    highvalue = sortvalue
                    highindex = x
                End If
                If highvalue <= sortvalue Then
                    highvalue = sortvalue
                    highindex = x
                End If
                If sortvalue < lowerband Then
                    If sign = 0 Then
                        Dim selltext As String = CStr(highindex & selllabel)
                        rvalue3.Add(selltext)
                    End If
                    upperband = sortvalue + halfwidth
                    lowerband = sortvalue - halfwidth
                    sign = 1
                    lowvalue = sortvalue
                    lowindex = x
                End If
                If lowvalue >= sortvalue Then
                    lowvalue = sortvalue
                    lowindex = x
                End If
                ' From x = 2 on, the hold test compares the gap EMA at x with the one at x−1; x 0
                ' and 1 get 0.
                If x > 1 Then
                    sortvalue = rvalue1(x)
                    Dim sortvalue1 As Object = rvalue1(x - 1)
                    If sortvalue > 2.5 And sortvalue1 < 2.5 And Form13.pdata = "Daily" Then
                        rvalue4.Add(4)
                    ElseIf sortvalue > 0.25 And sortvalue1 < 0.25 And Form13.pdata = "Intraday" Then
                        rvalue4.Add(4)
                    Else
                        rvalue4.Add(0)
                    End If
                Else
                    rvalue4.Add(0)
                End If
                x += 1
            Loop
            Dim solution As New ArrayList
            Dim counter As Integer = 0

            ' Each step's relative change is clipped to ±0.3, and the first step is given 0.3: a
            ' move from 2 to 2.4 is 0.2, while a move from 2 to 3 is clipped to 0.3.
            If peakdetect = 1 Then
                Do While counter < rvalue.Count
                    If counter > 0 Then
                        Dim change As Object = (rvalue(counter) - rvalue(counter - 1)) / rvalue(counter - 1)
                        If (rvalue(counter) - rvalue(counter - 1)) / rvalue(counter - 1) > 0.3 Then
                            change = 0.3
                        End If
                        If (rvalue(counter) - rvalue(counter - 1)) / rvalue(counter - 1) < -0.3 Then
                            change = -0.3
                        End If
                        solution.Add(change)
                    Else
                        solution.Add(0.3)
                    End If
                    counter += 1
                Loop

                counter = 1

                Do Until counter > (rvalue.Count - 1)
                    ' A negative ratio means the change flipped sign. The previous bar is marked 1
                    ' when the series now rises (a low) and 2 when it falls (a high).
                    If solution(counter) / solution(counter - 1) < 0 Then
                        If rvalue(counter) > rvalue(counter - 1) Then
                            Dim text As String = (CStr(counter - 1) + ",1")
                            rvalue3.Add(text)
                        Else
                            Dim text2 As String = (CStr(counter - 1) + ",2")
                            rvalue3.Add(text2)
                        End If
                    End If
                    counter += 1
                Loop
            End If

            For Each values As String In rvalue3
                Dim parts() As String = values.Split(",")
                rvalue4.RemoveAt(CInt(parts(0)))
                rvalue4.Insert(CInt(parts(0)), parts(1))
            Next

            counter = 1

            ' Two nonzero marks side by side are both set to 0, scanning from index 1 up to
            ' Count−3.
            Do Until counter >= (rvalue4.Count - 2)
                If rvalue4(counter) > 0 And rvalue4(counter + 1) > 0 Then
                    rvalue4.RemoveAt(counter)
                    rvalue4.Insert(counter, 0)
                    rvalue4.RemoveAt(counter + 1)
                    rvalue4.Insert(counter + 1, 0)
                End If
                counter += 1
            Loop

            counter = 1

            ' Then two nonzero marks two bars apart are both cleared: marks at 5 and 7 both become
            ' 0.
            Do Until counter >= (rvalue4.Count - 3)
                If rvalue4(counter) > 0 And rvalue4(counter + 2) > 0 Then
                    rvalue4.RemoveAt(counter)
                    rvalue4.Insert(counter, 0)
                    rvalue4.RemoveAt(counter + 2)
                    rvalue4.Insert(counter + 2, 0)
                End If
                counter += 1
            Loop
            Return rvalue4
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Writes the loaded bars from bar 80 on as a JavaScript array assignment in data, puts the
    ''' trade and support marks from findpeaks in tradedata and supportdata, and records the last
    ''' date and closes. When Form13.loader is 1, it returns the previous data without rebuilding.
    ''' With 80 bars or fewer, a range or the marks come back as Nothing, AddRange throws, and the
    ''' function returns Nothing.
    ''' </summary>
    Public Function GetJsonString()
        Try
            If Form13.loader = 1 Then
                Return data
            End If
            Dim tdatelist As ArrayList
            Dim dateItems As ArrayList
            Dim openItems As ArrayList
            Dim highItems As ArrayList
            Dim lowItems As ArrayList
            Dim closeItems As ArrayList
            Dim volItems As ArrayList
            Dim multilist As ArrayList

            tdatelist = New ArrayList
            dateItems = New ArrayList
            openItems = New ArrayList
            highItems = New ArrayList
            lowItems = New ArrayList
            closeItems = New ArrayList
            volItems = New ArrayList
            multilist = New ArrayList

            ' start skips the first 80 bars. Every copied list and the marks from findpeaks(start,
            ' endd) begin at that same bar, so index ctr refers to one bar in all of them.
            Dim start As Integer = 80
            Dim endd As Object = countlist() - start
            multilist.Clear()
            tdatelist.AddRange(datetimelists(start, endd))
            dateItems.AddRange(d3datelists(start, endd))
            openItems.AddRange(openlists(start, endd))
            highItems.AddRange(highlists(start, endd))
            lowItems.AddRange(lowlists(start, endd))
            closeItems.AddRange(closelists(start, endd))
            volItems.AddRange(vollists(start, endd))
            multilist.AddRange(findpeaks(start, endd, Form13.peakdetect))

            Dim dformat As String = "dd-MMM-yyyy hh:mm.ss tt"
            If Form13.pdata = "Daily" Then
                dformat = "dd MMM yyyy"
            End If

            ' The variable name is the symbol without spaces, &, . or ^, with - turned into _ and
            ' a leading D: AB-C.D becomes DAB_CD.
            Dim ticker = currentsymbol.Replace(" ", "").Replace("-", "_").Replace("&", "").Replace(".", "").Replace("^", "").Insert(0, "D")

            data = "var " & ticker & " = ["
            tradedata = "var " & ticker & "_T = ["
            supportdata = "var " & ticker & "_S = ["
            Dim ctr As Integer = 0

            ' Daily data shows the last 300 rows, unless that would start before row 100, in which
            ' case all rows are written: with 350 rows all are written, and with 500 the output
            ' starts at row 200. Intraday data shows the last 400 rows, unless fewer than 760 rows
            ' exist.
            If String.Equals(Form13.pdata, "Daily") Then
                ctr = dateItems.Count - 300
                If ctr < 100 Then
                    ctr = 0
                End If
            Else
                ctr = dateItems.Count - 400
                If ctr < 360 Then
                    ctr = 0
                End If
            End If


            Dim loopcount As Integer = 0
            While ctr < dateItems.Count
                Dim row As String
                ' A bar whose high equals its low is written with the close for all four prices,
                ' and every price is rounded to 2 decimals.
                If highItems(ctr) <> lowItems(ctr) Then
                    row = "{ID:'" & ctr & "',Instant:'" & tdatelist(ctr) & "',Date:'" & dateItems(ctr) & "',Open:'" & Decimal.Round(CDec(openItems(ctr)), 2) & "',High:'" & Decimal.Round(CDec(highItems(ctr)), 2) & "',Low:'" & Decimal.Round(CDec(lowItems(ctr)), 2) & "',Close:'" & Decimal.Round(CDec(closeItems(ctr)), 2) & "',Volume:'" & volItems(ctr) & "'},"
                Else
                    row = "{ID:'" & ctr & "',Instant:'" & tdatelist(ctr) & "',Date:'" & dateItems(ctr) & "',Open:'" & Decimal.Round(CDec(closeItems(ctr)), 2) & "',High:'" & Decimal.Round(CDec(closeItems(ctr)), 2) & "',Low:'" & Decimal.Round(CDec(closeItems(ctr)), 2) & "',Close:'" & Decimal.Round(CDec(closeItems(ctr)), 2) & "',Volume:'" & volItems(ctr) & "'},"
                End If

                ' Marks 1 and 2 go to supportdata, and marks 3, 4 and 5 go to tradedata. Buys and
                ' holds carry the bar's low, and sells carry its high.
                If multilist(ctr) > 0 Then

                    Select Case multilist(ctr)
                        Case 1
                            Dim data3 As String = "{ date: parseDate('" & dateItems(ctr) & "'), type: 'buy', price: '" & Decimal.Round(CDec(lowItems(ctr)), 2) & "' },"
                            supportdata = supportdata & data3
                            ' ParseExact with dformat expects the labels that d3datelists produced
                            ' for the same pdata.
                            lastbuytime = Date.ParseExact(dateItems(ctr), dformat, CultureInfo.InvariantCulture)
                        Case 2
                            Dim data3 As String = "{ date: parseDate('" & dateItems(ctr) & "'), type: 'sell', price: '" & Decimal.Round(CDec(highItems(ctr)), 2) & "' },"
                            supportdata = supportdata & data3
                            lastselltime = Date.ParseExact(dateItems(ctr), dformat, CultureInfo.InvariantCulture)
                        Case 3
                            Dim data3 As String = "{ date: parseDate('" & dateItems(ctr) & "'), type: 'buy', price: '" & Decimal.Round(CDec(lowItems(ctr)), 2) & "' },"
                            tradedata = tradedata & data3
                            lastbuytime = Date.ParseExact(dateItems(ctr), dformat, CultureInfo.InvariantCulture)
                        Case 4
                            Dim data3 As String = "{ date: parseDate('" & dateItems(ctr) & "'), type: 'hold', price: '" & Decimal.Round(CDec(lowItems(ctr)), 2) & "' },"
                            tradedata = tradedata & data3
                        Case 5
                            Dim data3 As String = "{ date: parseDate('" & dateItems(ctr) & "'), type: 'sell', price: '" & Decimal.Round(CDec(highItems(ctr)), 2) & "' },"
                            tradedata = tradedata & data3
                            lastselltime = Date.ParseExact(dateItems(ctr), dformat, CultureInfo.InvariantCulture)
                    End Select
                End If
                data = data & row
                ctr += 1
                loopcount += 1
            End While
            ' Each entry ends with a comma, and JavaScript array literals accept the trailing one.
            data = data & "];"
            ' When Form13.buysell or Form13.supportresistance is not 1, the matching array is
            ' replaced by an empty one, although the marks were still scanned.
            If Form13.buysell = 1 Then
                tradedata = tradedata & "];"
            Else
                tradedata = "var " & ticker & "_T = [];"
            End If
            If Form13.supportresistance = 1 Then
                supportdata = supportdata & "];"
            Else
                supportdata = "var " & ticker & "_S = [];"
            End If
            ' After the loop, ctr equals the row count, so ctr-1 is the last row. With fewer than
            ' two rows, reading ctr-2 throws and the function returns Nothing, although data is
            ' already set by then.
            totalrecords = loopcount
            finaldate = dateItems(ctr - 1)
            finalclose = closeItems(ctr - 1)
            previousclose = closeItems(ctr - 2)
            Return data
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Smooths prices with an EMA and marks turns of the smoothed line. A 5 goes at index i after a
    ''' rise turns flat or down at i−1, and a 3 after a fall turns up, each only when the turn lies
    ''' at least minSwing from the last mark's value. A breakout adds a mark when, breakoutBars bars
    ''' after a mark, the line has moved back past that mark's value. Returns one code per price,
    ''' all 0 when nothing is found, or an empty list for fewer than 3 prices.
    ''' </summary>
    Public Function FindPeaksAndTroughs(prices As ArrayList, Optional emaPeriod As Integer = 3, Optional minSwing As Double = 0.15, Optional confirmBars As Integer = 1, Optional breakoutBars As Integer = 10) As ArrayList
        Dim dd As New ArrayList
        If prices Is Nothing OrElse prices.Count < 3 Then Return dd
        Dim n As Integer = prices.Count

        ' Pre-fill list with 0
        For i = 0 To n - 1
            dd.Add(0)
        Next

        Try
            ' Step 1: Smooth prices using EMA
            Dim ema(0 To n - 1) As Double
            ' alpha is 2/(emaPeriod+1): the default period of 3 gives 0.5, so each point is half
            ' price and half previous EMA.
            Dim alpha As Double = 2 / (emaPeriod + 1)
            ema(0) = prices(0)
            For i = 1 To n - 1
                ema(i) = alpha * prices(i) + (1 - alpha) * ema(i - 1)
            Next

            ' Step 2: Detect turning points of the EMA
            Dim referencePrice = ema(0)
            Dim referenceIndex = 0
            Dim pprev As Integer = 0 ' 0 = initial, 3 = last mark was 3, 5 = last mark was 5

            For i = 2 To n - 1

                ' Direction transitions
                Dim slopenow As Double = ema(i - 1) - ema(i - 2)
                Dim slopeafter As Double = (ema(i) - ema(i - 1))

                If slopenow > 0 AndAlso slopeafter <= 0 Then
                    Dim trough = ema(i - 1)
                    Dim break = Math.Abs(trough - referencePrice)
                    If break >= minSwing Then
                        ' Confirmation: next N bars
                        Dim confirmed As Boolean = True
                        ' With confirmBars 1, only ema(i) is checked, and slopeafter already holds
                        ' it at or below the turn value, so the check passes. Larger counts look
                        ' further ahead and ignore bars past the end.
                        For j = 1 To confirmBars
                            If i + j - 1 < n Then
                                If ema(i + j - 1) > trough Then
                                    confirmed = False
                                    Exit For
                                End If
                            End If
                        Next
                        If confirmed Then
                            dd(i) = 5
                            referencePrice = trough
                            referenceIndex = i
                            pprev = 5
                        End If
                    End If
                ElseIf slopenow < 0 AndAlso slopeafter >= 0 Then
                    Dim peak = ema(i - 1)
                    Dim break = Math.Abs(peak - referencePrice)
                    If break >= minSwing Then
                        Dim confirmed As Boolean = True
                        ' This mirrors the check above for a turn up: later points must not fall
                        ' below the turn value.
                        For j = 1 To confirmBars
                            If i + j - 1 < n Then
                                If ema(i + j - 1) < peak Then
                                    confirmed = False
                                    Exit For
                                End If
                            End If
                        Next
                        If confirmed Then
                            dd(i) = 3
                            referencePrice = peak
                            referenceIndex = i
                            pprev = 3
                        End If
                    End If
                End If

                ' Breakout when no reversal for N bars
                If pprev = 3 Then
                    ' After a 3 mark, once breakoutBars bars have passed with no new mark, an EMA
                    ' below the mark's value forces a 5 at i and moves the reference there.
                    ' Example: a 3 at index 20 and a lower EMA at 30, with the default of 10, give
                    ' a 5 at 30.
                    If i - referenceIndex >= breakoutBars Then
                        If ema(i) < referencePrice Then
                            dd(i) = 5
                            referencePrice = ema(i)
                            referenceIndex = i
                            pprev = 5
                        End If
                    End If
                End If
                ' This check runs after the one above in the same pass, but a switch made there
                ' resets referenceIndex to i, so it cannot flip straight back.
                If pprev = 5 Then
                    If i - referenceIndex >= breakoutBars Then
                        If ema(i) > referencePrice Then
                            dd(i) = 3
                            referencePrice = ema(i)
                            referenceIndex = i
                            pprev = 3
                        End If
                    End If
                End If

            Next

        Catch ex As Exception

        End Try
        Return dd
    End Function

    ''' <summary>
    ''' Marks the same way as FindPeaksAndTroughs, with two adaptive settings. The EMA period
    ''' lengthens where the line is flat and near zero, and the minimum swing grows with recent
    ''' movement, between minMinSwing and maxMinSwing. The EMA is finished over all points before
    ''' marking starts. Returns one code per price, or an empty list for fewer than 3 prices.
    ''' </summary>
    Public Function FindPeaksAndTroughsDynamic(prices As ArrayList, Optional baseEmaPeriod As Integer = 3, Optional maxEmaPeriod As Integer = 12, Optional minMinSwing As Double = 0.03, Optional maxMinSwing As Double = 0.1, Optional slopeLookback As Integer = 5, Optional confirmBars As Integer = 1, Optional breakoutBars As Integer = 10, Optional weakSlopeThreshold As Double = 0.02, Optional zeroProximityThreshold As Double = 0.15) As ArrayList
        Dim supportOrResist As New ArrayList

        If prices Is Nothing OrElse prices.Count < 3 Then Return supportOrResist
        Dim n As Integer = prices.Count
        For i As Integer = 0 To n - 1
            supportOrResist.Add(0)
        Next

        Try
            ' --- Step 1: Copy the prices ---
            Dim priceArray(0 To n - 1) As Double
            For i As Integer = 0 To n - 1
                priceArray(i) = prices(i)
            Next

            ' --- Step 2: Calculate smoothing EMA ---
            Dim ema(0 To n - 1) As Double
            ema(0) = priceArray(0)

            Dim currentState As Integer = 0            ' 0 = init, 3 or 5 = last confirmed mark
            Dim referencePrice As Double = ema(0)      ' Last confirmed mark price
            Dim referenceIndex As Integer = 0

            ' Variables for dynamic calculation
            Dim dynamicEmaPeriod As Integer
            Dim smoothingFactor As Double
            Dim localSlope As Double
            For i As Integer = 1 To n - 1
                dynamicEmaPeriod = baseEmaPeriod
                localSlope = 0

                ' Calculate local slope (average absolute change over slopeLookback bars)
                If i >= slopeLookback Then
                    Dim slopeSum As Double = 0
                    For j As Integer = i - slopeLookback + 1 To i - 1
                        slopeSum += Math.Abs(ema(j) - ema(j - 1))
                    Next
                    localSlope = slopeSum / (slopeLookback - 1)
                End If

                ' Adjust dynamicEmaPeriod
                If localSlope < weakSlopeThreshold AndAlso Math.Abs(ema(i - 1)) < zeroProximityThreshold Then
                    Dim scale As Double = 1 - (localSlope / weakSlopeThreshold)
                    If scale < 0 Then scale = 0
                    If scale > 1 Then scale = 1
                    dynamicEmaPeriod = baseEmaPeriod + CInt((maxEmaPeriod - baseEmaPeriod) * scale)
                End If

                ' Now calculate EMA
                smoothingFactor = 2 / (dynamicEmaPeriod + 1)
                ema(i) = smoothingFactor * priceArray(i) + (1 - smoothingFactor) * ema(i - 1)
            Next

            ' --- Step 3: Find Peaks and Troughs ---
            Dim slopeSum2 As Double
            For i As Integer = 2 To n - 1
                Dim currentMinSwing As Double = minMinSwing
                ' --- Determine dynamic minimum swing based on slope ---
                If i >= slopeLookback Then
                    slopeSum2 = 0
                    For j As Integer = i - slopeLookback + 1 To i
                        slopeSum2 += Math.Abs(ema(j) - ema(j - 1))
                    Next
                    Dim avgSlope As Double = slopeSum2 / slopeLookback
                    Dim ratio As Double = avgSlope / maxMinSwing
                    If ratio > 1 Then ratio = 1
                    If ratio < 0 Then ratio = 0
                    currentMinSwing = minMinSwing + (maxMinSwing - minMinSwing) * ratio
                End If


                Dim slope1 As Double = ema(i - 1) - ema(i - 2)
                Dim slope2 As Double = ema(i) - ema(i - 1)

                ' --- Turn from rising to falling ---
                If slope1 > 0 AndAlso slope2 <= 0 Then
                    Dim candidate As Double = ema(i - 1)
                    Dim swing As Double = Math.Abs(candidate - referencePrice)
                    If swing >= currentMinSwing Then
                        ' As in the fixed version, confirmBars 1 checks only ema(i), which slope2
                        ' already keeps at or below the candidate.
                        Dim confirmed As Boolean = True
                        For j As Integer = 1 To confirmBars
                            If i + j - 1 < n Then
                                If ema(i + j - 1) > candidate Then
                                    confirmed = False
                                    Exit For
                                End If
                            End If
                        Next
                        If confirmed Then
                            supportOrResist(i) = 5
                            referencePrice = candidate
                            referenceIndex = i
                            currentState = 5
                        End If
                    End If
                End If

                ' --- Turn from falling to rising ---
                If slope1 < 0 AndAlso slope2 >= 0 Then
                    Dim candidate As Double = ema(i - 1)
                    Dim swing As Double = Math.Abs(candidate - referencePrice)
                    If swing >= currentMinSwing Then
                        Dim confirmed As Boolean = True
                        For j As Integer = 1 To confirmBars
                            If i + j - 1 < n Then
                                If ema(i + j - 1) < candidate Then
                                    confirmed = False
                                    Exit For
                                End If
                            End If
                        Next
                        If confirmed Then
                            supportOrResist(i) = 3
                            referencePrice = candidate
                            referenceIndex = i
                            currentState = 3
                        End If
                    End If
                End If

                ' --- Step 4: Breakout confirmation ---
                If currentState = 3 AndAlso i - referenceIndex >= breakoutBars Then
                    If ema(i) < referencePrice Then
                        supportOrResist(i) = 5
                        referencePrice = ema(i)
                        referenceIndex = i
                        currentState = 5
                    End If
                End If
                If currentState = 5 AndAlso i - referenceIndex >= breakoutBars Then
                    If ema(i) > referencePrice Then
                        supportOrResist(i) = 3
                        referencePrice = ema(i)
                        referenceIndex = i
                        currentState = 3
                    End If
                End If

            Next

        Catch ex As Exception

        End Try

        Return supportOrResist
    End Function

End Module
