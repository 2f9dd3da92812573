Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Xml
Imports Newtonsoft.Json

''' <summary>
''' The price history of the stock on the main chart, and its loaders. The lists are parallel:
''' index i in each is the same bar, oldest first. Every loader clears them all before it fills
''' them, and returns 200 on success.
''' </summary>
Module ichart
    Dim dateList, d3dateList, timeList, openList, highList, lowList, closeList, volList, endList, ind1List, ind2List As New ArrayList
    ''' <summary>
    ''' The Unix time of each bar, read through steptimelst (the step and signal times of Form13).
    ''' </summary>
    Public lasttimestamp As New ArrayList
    ''' <summary>
    ''' One cookie jar for every Yahoo request of the program; getCookies fills it.
    ''' </summary>
    Public cookiejar As New CookieContainer
    ''' <summary>
    ''' False once the chart service has failed, so callers use the spark service instead.
    ''' </summary>
    Public yahooresponse As Boolean = True
    Public noYahoodata As Boolean = False
    ''' <summary>
    ''' 1 when the Wingdings 3 font is installed for the arrow labels.
    ''' </summary>
    Public havewings As Integer = 0
    ''' <summary>
    ''' Bars wanted per chart: YahooAPI asks for period times the interval plus the lead-in days.
    ''' </summary>
    Public period As Integer = 850
    Public timeinterval As Integer = 1
    ''' <summary>
    ''' Bars the scanner reads (plus its 80 lead-in bars) from a local end-of-day or intraday
    ''' folder; getarray and getfullarray read the same windows.
    ''' </summary>
    Public dailybars As Integer = 850
    Public intrabars As Integer = 850
    ''' <summary>
    ''' Unix bounds set by equity_backfill for the period-based chart requests.
    ''' </summary>
    Public dtstart, dtend As Long
    Dim exch As String = ""
    Const agent As String = "Mozilla/5.0 (Windows NT 5.1; rv:2.0.1) Gecko/20100101 Firefox/4.0.1"

    Public Function UnixTimestampToDateTime(ByVal _UnixTimeStamp As Long) As DateTime
        Return New DateTime(1970, 1, 1, 0, 0, 0).AddSeconds(_UnixTimeStamp)
    End Function

    Public Function DateTimeToUnixTimestamp(ByVal _DateTime As DateTime) As Long
        Return CLng(_DateTime.Subtract(New DateTime(1970, 1, 1, 0, 0, 0)).TotalSeconds)
    End Function

    ''' <summary>
    ''' One GET with the cookie jar and the headers of the other Yahoo loaders. It returns the body
    ''' and sets status; an error status or a failed connection throws.
    ''' </summary>
    Friend Function webget(ByVal url As String, ByVal referer As String, ByRef status As Integer) As String
        Dim wReq As HttpWebRequest = WebRequest.Create(url)
        wReq.CookieContainer = cookiejar
        wReq.UserAgent = agent
        wReq.Accept = "*/*"
        wReq.Referer = referer
        wReq.Proxy = Nothing
        wReq.Timeout = 20000
        Using wResp As HttpWebResponse = wReq.GetResponse()
            status = wResp.StatusCode
            Using reader As New StreamReader(wResp.GetResponseStream)
                Return reader.ReadToEnd
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Loads a Yahoo chart or spark reply into the lists: url1 first, url2 if url1 fails. A null
    ''' close repeats the previous close, and a missing open, high or low takes the bar's close.
    ''' Returns 200, 500 for another status or no bars, or 501 when both requests fail.
    ''' </summary>
    Private Function load(ByVal url1 As String, ByVal url2 As String, ByVal referer As String)
        Dim json As String = Nothing
        Dim status As Integer = 501
        clear()
        For Each url In {url1, url2}
            Try
                json = webget(url, referer, status)
                Exit For
            Catch ex As Exception
                status = 501
            End Try
        Next
        If status <> 200 Then Return If(status = 501, 501, 500)
        Try
            Dim doc As XmlDocument = JsonConvert.DeserializeXmlNode(json, "result")
            Dim ts As XmlNodeList = doc.GetElementsByTagName("timestamp")
            Dim cl As XmlNodeList = doc.GetElementsByTagName("close")
            Dim op As XmlNodeList = pick(doc, "open", "unadjopen")
            Dim hi As XmlNodeList = pick(doc, "high", "unadjhigh")
            Dim lo As XmlNodeList = pick(doc, "low", "unadjlow")
            Dim vo As XmlNodeList = doc.GetElementsByTagName("volume")
            Dim name As XmlNodeList = doc.GetElementsByTagName("exchangeName")
            If name.Count > 0 Then exch = name(0).InnerText
            For i = 0 To Math.Min(ts.Count, cl.Count) - 1
                Dim c = num(cl, i, Nothing)
                If c Is Nothing Then
                    If closeList.Count = 0 Then Continue For
                    c = closeList(closeList.Count - 1)
                End If
                addbar(UnixTimestampToDateTime(ts(i).InnerText).ToLocalTime, num(op, i, c), num(hi, i, c), num(lo, i, c), c, num(vo, i, 0))
            Next
        Catch ex As Exception
            clear()
        End Try
        If closeList.Count = 0 Then Return 500
        Return 200
    End Function

    Private Function pick(ByVal doc As XmlDocument, ByVal name As String, ByVal alt As String) As XmlNodeList
        Dim list As XmlNodeList = doc.GetElementsByTagName(name)
        If list.Count = 0 Then list = doc.GetElementsByTagName(alt)
        Return list
    End Function

    Private Function num(ByVal list As XmlNodeList, ByVal i As Integer, ByVal other As Object) As Object
        If i < list.Count AndAlso IsNumeric(list(i).InnerText) Then Return Val(list(i).InnerText)
        Return other
    End Function

    Private Sub addbar(ByVal t As DateTime, ByVal o As Object, ByVal h As Object, ByVal l As Object, ByVal c As Object, ByVal v As Object, Optional ByVal i1 As Object = 0, Optional ByVal i2 As Object = 0)
        dateList.Add(t.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture))
        d3dateList.Add(t.ToString("dd-MM-yyyy", CultureInfo.InvariantCulture))
        timeList.Add(t.ToString("HHmmss", CultureInfo.InvariantCulture))
        lasttimestamp.Add(DateTimeToUnixTimestamp(t))
        openList.Add(o)
        highList.Add(h)
        lowList.Add(l)
        closeList.Add(c)
        endList.Add(c)
        volList.Add(v)
        ind1List.Add(i1)
        ind2List.Add(i2)
    End Sub

    ''' <summary>
    ''' Daily or longer bars from the chart service. interval 1, 2, 5, 20 or 60 selects bars of
    ''' 1d, 5d, 1wk, 1mo or 3mo, over interval * period + emax - 1 days.
    ''' </summary>
    Public Function YahooAPI(ByVal stock As String, Optional ByVal emax As Integer = 75, Optional ByVal interval As Integer = 1)
        Dim bar As String = "1d"
        Select Case interval
            Case 2 : bar = "5d"
            Case 5 : bar = "1wk"
            Case 20 : bar = "1mo"
            Case 60 : bar = "3mo"
        End Select
        Dim days As Integer = interval * period + emax - 1
        Dim startdate As Long = DateTimeToUnixTimestamp(Date.Today.AddDays(-days).AddHours(1))
        Dim enddate As Long = DateTimeToUnixTimestamp(Date.Today.AddHours(22))
        Return load("https://query1.finance.yahoo.com/v8/finance/chart/" & stock & "?region=US&lang=en-US&includePrePost=false&interval=" & bar & "&useYfid=true&range=" & Math.Round(days / 365, 0) & "y&corsDomain=finance.yahoo.com&.tsrc=finance",
                    "https://query2.finance.yahoo.com/v8/finance/chart/" & stock & "?formatted=true&lang=en-US&region=US&period1=" & startdate & "&period2=" & enddate & "&interval=" & bar & "&events=div%7Csplit&corsDomain=finance.yahoo.com",
                    "https://finance.yahoo.com/chart/" & stock & "?ltr=1")
    End Function

    ''' <summary>
    ''' Intraday bars of interval minutes (1, 2, 5, 15 or 60), each with its own lookback.
    ''' </summary>
    Public Function intraday(ByVal stock As String, Optional ByVal interval As Integer = 1)
        Dim range As String = "3d"
        Select Case interval
            Case 2 : range = "5d"
            Case 5 : range = "6d"
            Case 15 : range = "1mo"
            Case 60 : range = "3mo"
        End Select
        equity_backfill(stock, range, interval & "m")
        Return load("https://query1.finance.yahoo.com/v8/finance/chart/" & stock & "?region=US&lang=en-US&includePrePost=false&interval=" & interval & "m&useYfid=true&range=" & range & "&corsDomain=finance.yahoo.com&.tsrc=finance",
                    "https://query2.finance.yahoo.com/v8/finance/chart/" & stock & "?formatted=true&lang=en-US&region=US&period1=" & dtstart & "&period2=" & dtend & "&interval=" & interval & "m&events=div%7Csplit&corsDomain=finance.yahoo.com",
                    "https://finance.yahoo.com/chart/" & stock & "?ltr=1")
    End Function

    ''' <summary>
    ''' Bars from the spark service (closes, unadjusted open, high and low), as
    ''' MarketDataService.YahooPartner asks for them.
    ''' </summary>
    Public Function YahooPartner(ByVal stock As String, ByVal range As String, Optional ByVal interval As String = "1d", Optional ByVal indicators As String = "quote")
        Return load("https://partner-query.finance.yahoo.com/v7/finance/spark?symbols=" & stock & "&range=" & range & "&interval=" & interval & "&indicators=" & indicators & "&includeTimestamps=false&includePrePost=false&corsDomain=finance.yahoo.com",
                    "https://query1.finance.yahoo.com/v7/finance/spark?symbols=" & stock & "&range=" & range & "&interval=" & interval & "&indicators=" & indicators & "&includeTimestamps=false&includePrePost=false&corsDomain=finance.yahoo.com&.tsrc=finance",
                    "https://finance.yahoo.com/quote/" & stock & "/history?p=" & stock)
    End Function

    ''' <summary>
    ''' The fallback when YahooAPI fails: two years of daily bars from the spark service.
    ''' </summary>
    Public Function download(ByVal stock As String, Optional ByVal emax As Integer = 75)
        Return YahooPartner(stock, "2y", "1d")
    End Function

    ''' <summary>
    ''' One month of daily bars, for the quote columns of the portfolio and watch lists.
    ''' </summary>
    Public Function Onemonth(ByVal stock As String)
        Return load("https://query1.finance.yahoo.com/v8/finance/chart/" & stock & "?region=US&lang=en-US&includePrePost=false&interval=1d&useYfid=true&range=1mo&corsDomain=finance.yahoo.com&.tsrc=finance",
                    "https://query2.finance.yahoo.com/v8/finance/chart/" & stock & "?formatted=true&lang=en-US&region=US&period1=" & DateTimeToUnixTimestamp(Date.Today.AddDays(-31)) & "&period2=" & DateTimeToUnixTimestamp(Date.Today.AddHours(22)) & "&interval=1d&events=div%7Csplit&corsDomain=finance.yahoo.com",
                    "https://finance.yahoo.com/quote/" & stock & "/history?p=" & stock)
    End Function

    ''' <summary>
    ''' The last quote of five days of daily bars as the JSON of a trade.
    ''' </summary>
    Public Function Oneweek(ByVal stock As String) As String
        Dim quote As New trade
        quote.response = load("https://query1.finance.yahoo.com/v8/finance/chart/" & stock & "?region=US&lang=en-US&includePrePost=false&interval=1d&useYfid=true&range=5d&corsDomain=finance.yahoo.com&.tsrc=finance",
                              "https://query2.finance.yahoo.com/v8/finance/chart/" & stock & "?formatted=true&lang=en-US&region=US&period1=" & DateTimeToUnixTimestamp(Date.Today.AddDays(-7)) & "&period2=" & DateTimeToUnixTimestamp(Date.Today.AddHours(22)) & "&interval=1d&events=div%7Csplit&corsDomain=finance.yahoo.com",
                              "https://finance.yahoo.com/quote/" & stock & "?p=" & stock)
        If quote.response = 200 Then
            Dim last As Integer = countlist(0) - 1
            quote.lasttime = DateTime.ParseExact(dateList(last) & timeList(last), "yyyy-MM-ddHHmmss", CultureInfo.InvariantCulture)
            quote.lastclose = closeList(last)
            quote.lastopen = openList(last)
            quote.lastchange = percentchange()
        End If
        Return JsonConvert.SerializeObject(quote)
    End Function

    ''' <summary>
    ''' Sets dtstart and dtend to the Unix bounds of the last range ("3d", "1wk", "1mo", "2y")
    ''' up to now, for the period-based requests made when a range-based one fails.
    ''' </summary>
    Public Function equity_backfill(ByVal stock As String, ByVal range As String, ByVal interval As String)
        Dim days As Integer = Val(range) * If(range.EndsWith("mo"), 31, If(range.EndsWith("y"), 366, If(range.EndsWith("wk"), 7, 1)))
        dtend = DateTimeToUnixTimestamp(Date.UtcNow)
        dtstart = dtend - days * 86400L
        Return 200
    End Function

    ''' <summary>
    ''' Opens the Yahoo finance page so its cookies land in cookiejar; returns the status, 0 on
    ''' failure.
    ''' </summary>
    Public Function getCookies()
        Dim status As Integer = 0
        Try
            webget("https://finance.yahoo.com/", "https://finance.yahoo.com/", status)
        Catch ex As Exception
        End Try
        Return status
    End Function

    ''' <summary>
    ''' For a licensed user when Yahoo gives no data: the program opens with no price history and
    ''' marks Yahoo as unavailable, so the local databases and CSV import stay usable.
    ''' </summary>
    Public Function NoYahoo()
        clear()
        noYahoodata = True
        yahooresponse = False
        Return 200
    End Function

    ''' <summary>
    ''' Records of a local end-of-day folder (MetaStock format) for stock.
    ''' </summary>
    Public Function getarray(ByVal stock As String, ByVal eoddir As String)
        Return metaload(stock, eoddir, (dailybars + 80) * Math.Max(timeinterval, 1))
    End Function

    ''' <summary>
    ''' Records of a local intraday folder (MetaStock format) for stock.
    ''' </summary>
    Public Function getfullarray(ByVal stock As String, ByVal realdir As String)
        Return metaload(stock, realdir, (intrabars + 80) * Math.Max(timeinterval, 1))
    End Function

    ''' <summary>
    ''' Reads the last bars records of stock from dir. Returns 200, or 0 when the folder or the
    ''' symbol is missing or holds no records.
    ''' </summary>
    Private Function metaload(ByVal stock As String, ByVal dir As String, ByVal bars As Integer)
        Dim ml As New TradingTools.MetaLib
        Try
            clear()
            ml.OpenDirectory(dir, FileAccess.Read)
            If Not ml.OpenSecuritySymbol(stock) Then
                ml.CloseDirectory()
                Return 0
            End If
            If ml.PriceRecordsLeft > bars Then ml.Seek(ml.PriceRecordsLeft - bars)
            While ml.PriceRecordsLeft > 0
                Dim r As TradingTools.PriceRecord = ml.ReadPriceRecord
                addbar(DateTime.ParseExact(r.Date.MLDate & CStr(r.Time).PadLeft(6, "0"c), "yyyyMMddHHmmss", CultureInfo.InvariantCulture), r.Open, r.High, r.Low, r.Close, r.Volume)
            End While
            ml.CloseDirectory()
        Catch ex As Exception
            clear()
        End Try
        If closeList.Count = 0 Then Return 0
        Return 200
    End Function

    ''' <summary>
    ''' Loads import.dat, or custom.dat when customindicator > 0, as Form13.RefreshCSV writes
    ''' them: a settings line, then rows "yyyyMMdd,HHmmss,open,high,low,close,volume" with up to
    ''' two custom indicator values after the volume. Rows that do not parse are skipped.
    ''' </summary>
    Public Function ImportCSV(ByVal customindicator As Integer)
        Try
            clear()
            Dim rows() As String = File.ReadAllLines(If(customindicator > 0, "custom.dat", "import.dat"))
            For Each row In rows.Skip(1)
                Try
                    Dim f() As String = row.Split(","c)
                    addbar(DateTime.ParseExact(f(0) & f(1), "yyyyMMddHHmmss", CultureInfo.InvariantCulture), Val(f(2)), Val(f(3)), Val(f(4)), Val(f(5)), Val(f(6)), If(f.Length > 7, Val(f(7)), 0), If(f.Length > 8, Val(f(8)), 0))
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
        End Try
        If closeList.Count = 0 Then Return 0
        Return 200
    End Function

    ''' <summary>
    ''' Regroups the bars into bars of interval source bars: the open of the first, the highest
    ''' high, the lowest low, the sum of the volumes and the rest from the last. With intra = 1 a
    ''' bar also ends at a change of date.
    ''' </summary>
    Public Sub timeperiod(ByVal interval As Integer, Optional ByVal intra As Integer = 1)
        If interval <= 1 Then Exit Sub
        Dim lists() As ArrayList = {dateList, d3dateList, timeList, lasttimestamp, closeList, endList, ind1List, ind2List, openList, highList, lowList, volList}
        Dim old() As ArrayList = lists.Select(Function(x) New ArrayList(x)).ToArray
        clear()
        Dim a As Integer = 0
        For b = 0 To old(0).Count - 1
            If b = old(0).Count - 1 OrElse b - a + 1 = interval OrElse (intra = 1 AndAlso old(0)(b + 1) <> old(0)(b)) Then
                For k = 0 To 7
                    lists(k).Add(old(k)(b))
                Next
                openList.Add(old(8)(a))
                highList.Add(old(9).GetRange(a, b - a + 1).Cast(Of Object).Max(Function(x) CDbl(x)))
                lowList.Add(old(10).GetRange(a, b - a + 1).Cast(Of Object).Min(Function(x) CDbl(x)))
                volList.Add(old(11).GetRange(a, b - a + 1).Cast(Of Object).Sum(Function(x) CDbl(x)))
                a = b + 1
            End If
        Next
    End Sub

    Public Function clear()
        For Each list In {dateList, d3dateList, timeList, lasttimestamp, openList, highList, lowList, closeList, volList, endList, ind1List, ind2List}
            list.Clear()
        Next
        exch = ""
        Return 0
    End Function

    ''' <summary>
    ''' The number of bars less offset.
    ''' </summary>
    Public Function countlist(Optional ByVal offset As Integer = 0) As Integer
        Return closeList.Count - offset
    End Function

    ''' <summary>
    ''' Bar n of a list, or Nothing outside it.
    ''' </summary>
    Private Function nth(ByVal list As ArrayList, ByVal n As Integer)
        If n >= 0 AndAlso n < list.Count Then Return list(n)
        Return Nothing
    End Function

    Public Function closelst(ByVal n As Integer)
        Return nth(closeList, n)
    End Function
    Public Function openlst(ByVal n As Integer)
        Return nth(openList, n)
    End Function
    Public Function highlst(ByVal n As Integer)
        Return nth(highList, n)
    End Function
    Public Function lowlst(ByVal n As Integer)
        Return nth(lowList, n)
    End Function
    Public Function volume(ByVal n As Integer)
        Return nth(volList, n)
    End Function
    ''' <summary>
    ''' The date as yyyy-MM-dd.
    ''' </summary>
    Public Function datelst(ByVal n As Integer)
        Return nth(dateList, n)
    End Function
    ''' <summary>
    ''' The time as HHmmss.
    ''' </summary>
    Public Function timelst(ByVal n As Integer)
        Return nth(timeList, n)
    End Function
    Public Function steptimelst(ByVal n As Integer)
        Return nth(lasttimestamp, n)
    End Function

    ''' <summary>
    ''' The close before the last bar, or Nothing with fewer than two bars.
    ''' </summary>
    Public Function previousopen()
        Return closelst(closeList.Count - 2)
    End Function
    Public Function dayschange()
        Try
            Return Math.Round(closeList(closeList.Count - 1) - closeList(closeList.Count - 2), 2)
        Catch ex As Exception
        End Try
    End Function
    Public Function percentchange()
        Try
            Return Math.Round((closeList(closeList.Count - 1) - closeList(closeList.Count - 2)) / closeList(closeList.Count - 2) * 100, 2)
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' The exchange named in the last Yahoo reply, or "".
    ''' </summary>
    Public Function exchange()
        Return exch
    End Function

    ''' <summary>
    ''' These return GetRange(m, n) of a list, or Nothing when the range falls outside it.
    ''' </summary>
    Private Function slice(ByVal list As ArrayList, ByVal m As Integer, ByVal n As Integer)
        Try
            Return list.GetRange(m, n)
        Catch ex As Exception
        End Try
    End Function

    Public Function datelists(ByVal m As Integer, ByVal n As Integer)
        Return slice(dateList, m, n)
    End Function
    Public Function openlists(ByVal m As Integer, ByVal n As Integer)
        Return slice(openList, m, n)
    End Function
    Public Function highlists(ByVal m As Integer, ByVal n As Integer)
        Return slice(highList, m, n)
    End Function
    Public Function lowlists(ByVal m As Integer, ByVal n As Integer)
        Return slice(lowList, m, n)
    End Function
    Public Function closelists(ByVal m As Integer, ByVal n As Integer)
        Return slice(closeList, m, n)
    End Function
    Public Function endlists(ByVal m As Integer, ByVal n As Integer)
        Return slice(endList, m, n)
    End Function
    Public Function vollists(ByVal m As Integer, ByVal n As Integer)
        Return slice(volList, m, n)
    End Function
    Public Function indicator1lists(ByVal m As Integer, ByVal n As Integer)
        Return slice(ind1List, m, n)
    End Function
    Public Function indicator2lists(ByVal m As Integer, ByVal n As Integer)
        Return slice(ind2List, m, n)
    End Function

    ''' <summary>
    ''' "yyyy-MM-dd-HH-mm-ss-close" for each bar from m, as splitchart1.datetimelists gives them.
    ''' </summary>
    Public Function datetimelists(ByVal m As Integer, ByVal n As Integer)
        Try
            Dim list As New ArrayList
            For i = m To m + n - 1
                Dim t As String = timeList(i)
                list.Add(dateList(i) & "-" & t.Substring(0, 2) & "-" & t.Substring(2, 2) & "-" & t.Substring(4, 2) & "-" & closeList(i))
            Next
            Return list
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Chart labels for the bars from m, in the formats splitchart1.d3datelists gives for
    ''' Form13.pdata: "dd MMM yyyy" for Daily, "dd-MMM-yyyy hh:mm.ss tt" for Intraday, and
    ''' dd-MM-yyyy otherwise.
    ''' </summary>
    Public Function d3datelists(ByVal m As Integer, ByVal n As Integer)
        Try
            Dim format As String = Nothing
            If String.Equals(Form13.pdata, "Daily") Then format = "dd MMM yyyy"
            If String.Equals(Form13.pdata, "Intraday") Then format = "dd-MMM-yyyy hh:mm.ss tt"
            If format Is Nothing Then Return slice(d3dateList, m, n)
            Dim list As New ArrayList
            For i = m To m + n - 1
                list.Add(DateTime.ParseExact(dateList(i) & timeList(i), "yyyy-MM-ddHHmmss", CultureInfo.InvariantCulture).ToString(format, CultureInfo.InvariantCulture))
            Next
            Return list
        Catch ex As Exception
        End Try
    End Function

End Module

''' <summary>
''' The last quote of a symbol as Oneweek returns it: the status, the time, close and open of the
''' last bar, and its change in percent from the close before.
''' </summary>
Public Class trade
    Public response As Integer
    Public lasttime As Date
    Public lastclose As Object
    Public lastopen As Object
    Public lastchange As Object
End Class
