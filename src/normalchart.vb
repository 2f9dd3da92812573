' Loads one symbol's price series into module-level parallel lists and turns it into JavaScript
' array text for charts. Data comes from remote chart and spark JSON responses (loaddata,
' intraday, peerCompare) or from local price files read through TradingTools.MetaLib (metaday,
' metadaily), and each loader clears the lists it fills before loading. The range accessors hand
' out slices of those lists by start index and count, while timeperiod and Normalize rewrite them
' in place. GetJsonString and GetNormalString read the current date labels and closes and append
' them as a series to ndata or to one of data1 through data5. A loader must therefore run first,
' and any resampling or normalizing must come before the string builders. normallist, comparedate,
' callcount and errorcall carry state across calls, so symbols loaded one after another are
' checked against each other.
Imports System.Net
Imports System.IO
Imports System.Xml
Imports Newtonsoft.Json
Imports System.Drawing.Drawing2D
Imports Microsoft.VisualBasic
Imports System.Text.RegularExpressions
Imports System.Threading
Imports TradingTools
Imports System.Runtime.CompilerServices
Module normalchart
    ''' <summary>
    ''' Symbol whose data the lists hold. Failed loads set it to an empty string, and the two string
    ''' builders shorten it in place: they cut it at its first dot, when the dot is not the first
    ''' character, and strip spaces, ampersands, dots and carets.
    ''' </summary>
    Dim currentsymbol As String
    ''' <summary>
    ''' Dates as yyyy-mm-dd text. The per-record lists share indexes, so entry i of each list
    ''' belongs to the same record, and the string builders use countlist, which reads closeList, as
    ''' the slice length.
    ''' </summary>
    Dim dateList As ArrayList = New ArrayList()
    ''' <summary>
    ''' The same dates as dd-mm-yyyy text. They serve as chart labels unless d3datelists reformats
    ''' them.
    ''' </summary>
    Dim d3dateList As ArrayList = New ArrayList()
    ''' <summary>
    ''' Times as six-digit hhmmss text; metadaily stores a fixed 221500 for each daily record.
    ''' </summary>
    Dim timeList As ArrayList = New ArrayList()
    Dim openList As ArrayList = New ArrayList()
    Dim highList As ArrayList = New ArrayList()
    Dim lowList As ArrayList = New ArrayList()
    Dim closeList As ArrayList = New ArrayList()
    ''' <summary>
    ''' Volumes as response text, except that blank volumes are stored as the integer 0, so the list
    ''' mixes strings and numbers.
    ''' </summary>
    Dim volList As ArrayList = New ArrayList()
    Dim finaldate As String
    Dim finalclose As String
    Dim totalrecords As Integer
    ''' <summary>
    ''' Label mode read by d3datelists: Daily and Intraday select formatted labels, and any other
    ''' value keeps the dd-mm-yyyy dates.
    ''' </summary>
    Dim pdata As String
    ''' <summary>
    ''' OLE Automation date of the last record of the first symbol loaded from local files while
    ''' normallist is empty. Later local loads must end on this same date or they return 100.
    ''' </summary>
    Public comparedate
    ''' <summary>
    ''' Accumulated JavaScript array text built by GetJsonString. Each series appends objects with
    ''' symbol, date and price fields, and the closing bracket and semicolon are removed before the
    ''' next append and put back after it.
    ''' </summary>
    Public ndata As String = "var data = ["
    ''' <summary>
    ''' Copy of the closes read by loaddata, with blanks filled the same way as in closeList.
    ''' </summary>
    Dim endList As ArrayList = New ArrayList()
    ''' <summary>
    ''' Symbols registered by GetJsonString or GetNormalString when called with loader 0. A
    ''' registered symbol is not appended again, and GetNormalString uses the count to decide how
    ''' many data slots are live.
    ''' </summary>
    Public normallist As ArrayList = New ArrayList()
    Public allow As Integer = 4
    ''' <summary>
    ''' Number of series GetNormalString has built. It picks which of data1 to data5 receives the
    ''' newest series, and nothing in this module resets it.
    ''' </summary>
    Public callcount = 0
    ''' <summary>
    ''' Set to 1 by metaday, metadaily and intraday when a load fails; nothing in this module sets
    ''' it back to 0.
    ''' </summary>
    Public errorcall = 0
    ''' <summary>
    ''' Raw, not normalized, closes of the symbol passed to peerCompare, written as an array of
    ''' objects with Date and Close keys.
    ''' </summary>
    Public targetData As String = "var data = [{"
    ''' <summary>
    ''' Five chart slots filled by GetNormalString. Each starts as, and is reset to, a one-entry
    ''' placeholder with an empty date and a price of 0.
    ''' </summary>
    Public data1 As String = "var data1 = [{date:'',price:'0'}]"
    Public data2 As String = "var data2 = [{date:'',price:'0'}]"
    Public data3 As String = "var data3 = [{date:'',price:'0'}]"
    Public data4 As String = "var data4 = [{date:'',price:'0'}]"
    Public data5 As String = "var data5 = [{date:'',price:'0'}]"
    ''' <summary>
    ''' Fetches a chart response for stock between startdate and enddate at the given interval and
    ''' fills all nine lists from it: open, high, low, close, volume, endList, and the timestamps
    ''' split into date, label date and time. Returns the HTTP status, which is 200 on success, or 0
    ''' for an empty symbol or any exception.
    ''' </summary>
    Public Function loaddata(stock As String, startdate As Integer, enddate As Integer, interval As String, period As String)
        Dim strJson As String = ""
        Dim httpWebRequest As System.Net.HttpWebRequest
        Dim httpWebResponse As System.Net.HttpWebResponse
        Dim httpStatusCode As Integer = 0
        Try
            ' An empty symbol returns 0 at once and leaves the lists as they were.
            If stock = "" Then
                loaddata = 0
            Else

                ' The label mode is taken from period, so d3datelists formats this load's dates
                ' accordingly.
                pdata = period
                ' Clearing happens before the request, so a failed or non-200 request leaves every
                ' list empty rather than still holding the previous symbol.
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
                ' startdate and enddate are written as whole numbers into period1 and period2. The
                ' symbol is concatenated into the path without escaping.
                httpWebRequest = CType(WebRequest.Create("https://l1-query.finance.yahoo.com/v7/finance/chart/" + stock + "?period2=" + CStr(enddate) + "&period1=" + CStr(startdate) + "&interval=" + interval + "&indicators=quote&includeTimestamps=true&includePrePost=true&events=div%7Csplit%7Cearn&corsDomain=finance.yahoo.com"), HttpWebRequest)
                ' cookiejar is the cookie container shared by the module's requests, so cookies
                ' set by one response are sent with the next request.
                httpWebRequest.CookieContainer = cookiejar
                httpWebRequest.UserAgent = "Mozilla/5.0 (Windows NT 5.1; rv:2.0.1) Gecko/20100101 Firefox/4.0.1"
                httpWebRequest.Accept = "*/*"
                httpWebRequest.Referer = "https://finance.yahoo.com/chart/" + stock + "?ltr=1"
                httpWebRequest.Proxy = Nothing
                ' Timeout is in milliseconds, so GetResponse waits up to 20 seconds.
                httpWebRequest.Timeout = 20000
                Try
                    ' GetResponse throws on timeouts and on error status codes, so any such
                    ' failure falls to the Catch below, which retries on a second endpoint.
                    httpWebResponse = CType(httpWebRequest.GetResponse(), System.Net.HttpWebResponse)

                Catch ex As Exception
                    httpWebRequest.Abort()
                    ' Fallback request on a different endpoint, with the same symbol, range and
                    ' interval. It has no Try of its own, so a second failure goes to the outer
                    ' Catch and the function returns 0.
                    httpWebRequest = CType(WebRequest.Create("https://query2.finance.yahoo.com/v8/finance/chart/" + stock + "?formatted=true&crumb=4hNG.Se9Wae&lang=en-US&region=US&period1=" + CStr(startdate) + "&period2=" + CStr(enddate) + "&interval=" + interval + "&events=div%7Csplit&corsDomain=finance.yahoo.com"), HttpWebRequest)
                    httpWebRequest.CookieContainer = cookiejar
                    httpWebRequest.UserAgent = "Mozilla/5.0 (Windows NT 5.1; rv:2.0.1) Gecko/20100101 Firefox/4.0.1"
                    httpWebRequest.Accept = "*/*"
                    httpWebRequest.Referer = "https://finance.yahoo.com/chart/" + stock + "?ltr=1"
                    httpWebRequest.Proxy = Nothing
                    httpWebRequest.Timeout = 20000
                    httpWebResponse = CType(httpWebRequest.GetResponse(), System.Net.HttpWebResponse)
                End Try
                ' Only a 200 status leads to parsing. Any other status clears currentsymbol, and
                ' that status is returned.
                If Not httpWebResponse Is Nothing Then httpStatusCode = httpWebResponse.StatusCode

                If httpStatusCode = 200 Then
                ' The lines are joined without separators, which is harmless for JSON because line
                ' breaks there are only whitespace.
                Dim reader As New StreamReader(httpWebResponse.GetResponseStream())
                Dim line As String = reader.ReadLine()

                    Do While Not line Is Nothing
                        strJson &= line
                    line = reader.ReadLine()
                    Loop

                    ' Json.NET turns the JSON into XML under a root element named result, and each
                    ' JSON array becomes repeated elements named after the array.
                    ' GetElementsByTagName therefore returns the array entries in their original
                    ' order.
                    Dim doc As XmlDocument = JsonConvert.DeserializeXmlNode(strJson, "result") '' get the json and convert

                ' Closes must be read first, because the open, high and low loops fill gaps from
                ' closeList. A blank first close takes the first close that follows.
                Dim nodes As XmlNodeList = doc.GetElementsByTagName("close")
                    ' Each element named close is read in document order, and its position becomes
                    ' the record index shared with the other lists.
                    For Each node As XmlNode In nodes
                        If node.InnerText IsNot "" Then
                        closeList.Add(node.InnerText)
                        ' endList receives the same value as closeList, filled values included.
                        endList.Add(node.InnerText)
                    Else
                        ' A blank close repeats the previous close. If no close in the response
                        ' has text, First throws and the outer Catch returns 0.
                        closeList.Add(If(closeList.Count > 0, closeList(closeList.Count - 1), nodes.Cast(Of XmlNode).First(Function(n) n.InnerText <> "").InnerText))
                        endList.Add(closeList(closeList.Count - 1))
                    End If
                Next
                Dim nodes2 As XmlNodeList = doc.GetElementsByTagName("open")
                    For Each node As XmlNode In nodes2
                        ' A non-numeric open takes the close at the same index, because
                        ' openList.Count equals the index of the node being read. This needs at
                        ' least as many closes as opens; otherwise the index is out of range and
                        ' the outer Catch returns 0.
                        If IsNumeric(node.InnerText) Then
                        openList.Add(node.InnerText)
                    Else
                        openList.Add(closeList(openList.Count))
                    End If
                Next
                Dim nodes3 As XmlNodeList = doc.GetElementsByTagName("high")
                    For Each node As XmlNode In nodes3
                        ' Highs follow the same rule: a non-numeric high becomes the close at the
                        ' same index.
                        If IsNumeric(node.InnerText) Then
                        highList.Add(node.InnerText)
                    Else
                        highList.Add(closeList(highList.Count))
                    End If
                Next
                Dim nodes4 As XmlNodeList = doc.GetElementsByTagName("low")
                    For Each node As XmlNode In nodes4
                        ' Lows likewise fall back to the close at the same index.
                        If IsNumeric(node.InnerText) Then
                        lowList.Add(node.InnerText)
                    Else
                        lowList.Add(closeList(lowList.Count))
                    End If
                Next
                Dim nodes5 As XmlNodeList = doc.GetElementsByTagName("volume")
                    For Each node As XmlNode In nodes5
                        ' There is no close to borrow for volume, so a blank volume is stored as
                        ' zero.
                        If node.InnerText <> "" Then
                        volList.Add(node.InnerText)
                    Else
                        volList.Add(0)
                    End If
                Next
                Dim nodes6 As XmlNodeList = doc.GetElementsByTagName("timestamp")
                    For Each node As XmlNode In nodes6
                        ' Each timestamp is turned into a DateTime by UnixTimestampToDateTime and
                        ' shifted to the machine's local time zone, so the stored date and time
                        ' depend on where the program runs.
                        Dim unixDate As DateTime = UnixTimestampToDateTime(CType(node.InnerText, Long)).ToLocalTime()
                        ' Assigning an Integer to a String gives digits with no padding, so the
                        ' lines below pad single digits with a zero.
                        Dim m As String = unixDate.Month
                        Dim d As String = unixDate.Day
                        Dim h As String = unixDate.Hour
                        Dim mins As String = unixDate.Minute
                        Dim s As String = unixDate.Second
                        If m.Length = 1 Then m = m.Insert(0, "0")
                        If d.Length = 1 Then d = d.Insert(0, "0")
                        If h.Length = 1 Then h = h.Insert(0, "0")
                        If mins.Length = 1 Then mins = mins.Insert(0, "0")
                        If s.Length = 1 Then s = s.Insert(0, "0")
                        ' Worked example: month 3, day 7 and 9:05:07 in year Y give Y-03-07 in
                        ' dateList, 07-03-Y in d3dateList and 090507 in timeList.
                        Dim newdate As String = unixDate.Year & "-" & m & "-" & d
                        Dim d3date As String = d & "-" & m & "-" & unixDate.Year
                        Dim newtime As String = h & mins & s
                        dateList.Add(newdate)
                        d3dateList.Add(d3date)
                        timeList.Add(newtime)
                    Next
                Else
                        ' A non-200 status means no symbol is loaded; the lists are already empty.
                        currentsymbol = ""
                    End If
                ' Abort ends the request, and the status code is returned on both the success path
                ' and the non-200 path.
                httpWebRequest.Abort()
                    loaddata = httpStatusCode
                End If
        Catch ex As Exception
            ' Any exception, whether from the fallback request, the JSON conversion or a fill
            ' rule, closes the response if one was received and returns 0. Lists filled before the
            ' exception keep their entries.
            If httpWebResponse IsNot Nothing Then httpWebResponse.Close()
            loaddata = 0
        End Try
    End Function

    ''' <summary>
    ''' Reads the most recent one to four trading days of records for stock from the price files in
    ''' realdir through TradingTools.MetaLib, filling the date, label date, time and close lists.
    ''' Returns 200 on success, 100 when the last date differs from comparedate, and 0 with
    ''' errorcall set to 1 on any failure.
    ''' </summary>
    Function metaday(stock As String, realdir As String, type As String, period As String)
        Dim rangetp As Integer
        Dim metaStock As New TradingTools.MetaLib
        Try
            If stock = "" Then
                errorcall = 1
                metaday = 0
            Else

                Dim startoffset As Object
                Dim dates As New DateTime
                dateList.Clear()
                d3dateList.Clear()
                timeList.Clear()
                closeList.Clear()
                pdata = type
                ' The directory is opened read-only, and every exit path below closes it before
                ' returning.
                metaStock.OpenDirectory(realdir, IO.FileAccess.Read)
                If metaStock.OpenSecuritySymbol(stock) = False Then
                    currentsymbol = ""
                    metaStock.CloseDirectory()
                    errorcall = 1
                    metaday = 0
                Else
                    currentsymbol = stock
                    ' The period text maps to a number of distinct days; any other text leaves
                    ' rangetp at 0.
                    If period = "1d" Then rangetp = 1
                    If period = "2d" Then rangetp = 2
                    If period = "3d" Then rangetp = 3
                    If period = "4d" Then rangetp = 4
                    ' seekStart opens its own MetaLib instance on the same directory to find how
                    ' far back from the last record the requested days begin.
                    startoffset = seekStart(stock, realdir, rangetp)
                    ' seekStart returns 0 when the file has no earlier day to step back to.
                    If startoffset = 0 Then
                        metaStock.CloseDirectory()
                        errorcall = 1
                        metaday = 0
                    Else
                        ' startoffset is the offset back from the last record where the earliest
                        ' requested day begins, so reading runs from there to the end of the file.
                        metaStock.SeekForLastRecord()
                        metaStock.Seek(-startoffset)
                        Do While (metaStock.PriceRecordsLeft > 0)
                            Dim r As TradingTools.PriceRecord = metaStock.ReadPriceRecord()
                            ' MLDate is treated as yyyymmdd text: characters 0 to 3 are the year,
                            ' 4 and 5 the month, and 6 and 7 the day.
                            Dim mldatestr As String = r.Date.MLDate
                            Dim dateparts As String() = {mldatestr.Substring(0, 4), mldatestr.Substring(4, 2), mldatestr.Substring(6, 2)}
                            ' CDate throws on a date that does not parse, which sends control to
                            ' the Catch and returns 0.
                            Dim date1 As Date = CDate(Join(dateparts, "-"))
                            Dim d3date As String = mldatestr.Substring(6, 2) & "-" & mldatestr.Substring(4, 2) & "-" & mldatestr.Substring(0, 4)
                            Dim realdate As String = Join(dateparts, "-")
                            Dim realtime As String = r.Time
                            ' A five-digit time has lost its leading zero, so 93000 becomes 093000
                            ' to match the hhmmss width that other code slices.
                            If realtime.Length = 5 = True Then realtime = realtime.Insert(0, "0")
                            dateList.Add(realdate)
                            d3dateList.Add(d3date)
                            timeList.Add(realtime)
                            ' The close is stored as the record's value, whereas the remote
                            ' loaders store response text.
                            closeList.Add(r.Close)
                        Loop
                        metaStock.CloseDirectory()
                        ' The last date, which is yyyy-mm-dd text, is converted to a DateTime so
                        ' it can be compared as an OLE Automation date.
                        dates = dateList(dateList.Count - 1)
                        ' The first symbol of a comparison, loaded while normallist is empty, sets
                        ' comparedate, and each later symbol must end on that same date. A
                        ' mismatch returns 100 and, unlike in metadaily, leaves the loaded lists
                        ' in place.
                        If normallist.Count = 0 Then
                            comparedate = dates.ToOADate
                        Else
                            If dates.ToOADate <> comparedate Then
                                metaday = 100
                                Exit Function
                            End If
                        End If
                        ' At least three records are needed for success; two or fewer count as a
                        ' failure.
                        If dateList.Count > 2 Then
                            metaday = 200
                        Else
                            errorcall = 1
                            metaday = 0
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' The directory may already be closed, so a failure here is ignored and the function
            ' still returns 0.
            Try
                metaStock.CloseDirectory()
            Catch ex2 As Exception
            End Try
            errorcall = 1
            metaday = 0
        End Try

    End Function

    ''' <summary>
    ''' Finds how many records back from the last one the x most recent days begin, so that metaday
    ''' can seek by that amount. Each pass steps back one record further from the last record, reads
    ''' that record and compares its date with the newest date seen, and each older date found
    ''' counts as one day boundary. Returns 0 when the early record and the last record share a
    ''' date.
    ''' </summary>
    Function seekStart(stock As String, realdir As String, x As Integer)
        Dim metaStock As New TradingTools.MetaLib
        Dim valx As Integer = 0

        Dim maxTry As Integer = 1
        Try
            metaStock.OpenDirectory(realdir, IO.FileAccess.Read)
            metaStock.OpenSecuritySymbol(stock)
            ' The record count bounds the search: steps run from 1 up to recordcount - 2.
            Dim recordcount As Integer = metaStock.ActiveMasterRecord.PriceRecords.Count
            metaStock.SeekForFirstRecord()
            metaStock.Seek(1)
            Dim r As TradingTools.PriceRecord = metaStock.ReadPriceRecord()
            Dim dateFirst As String = r.Date.MLDate
            metaStock.SeekForLastRecord()
            Dim s As TradingTools.PriceRecord = metaStock.ReadPriceRecord()
            Dim dateLast As String = s.Date.MLDate
            ' Matching dates mean there is no earlier day to find, so 0 tells metaday to fail.
            If dateFirst = dateLast Then
                seekStart = 0
                Exit Function
            End If
            metaStock.SeekForLastRecord()
            Do While valx < x
                Do While maxTry < recordcount - 1
                    metaStock.Seek(-maxTry)
                    Dim r2 As TradingTools.PriceRecord = metaStock.ReadPriceRecord()
                    Dim dateNext As String = r2.Date.MLDate
                    Dim timeNext As String = CType(r2.Time, String)
                    ' Dates are compared as yyyymmdd text, which for fixed-width digits orders the
                    ' same way as the dates themselves. dateLast moves to each older date found,
                    ' so each day boundary is counted once.
                    If dateNext < dateLast Then
                        dateLast = dateNext
                        valx += 1
                        If valx >= x Then
                            ' The result is one less than the step that read the older date, so
                            ' the record from the earlier day is left out. Example with x = 1:
                            ' steps 1 and 2 read the last date, step 3 reads an older one, valx
                            ' becomes 1 and 2 is returned.
                            seekStart = maxTry - 1
                            Exit Function
                        End If
                    End If
                    ' Returning to the last record before each pass keeps Seek(-maxTry) measured
                    ' from the same point.
                    metaStock.SeekForLastRecord()
                    maxTry += 1
                Loop
                ' Leaves the outer loop once the steps run out before x boundaries are found.
                If maxTry >= recordcount - 1 Then Exit Do
            Loop
        Catch ex As Exception

        Finally
            ' The Finally block closes the directory on every path, the early returns included,
            ' and ignores a failure to close.
            Try
                metaStock.CloseDirectory()
            Catch ex2 As Exception
            End Try
        End Try
    End Function

    ''' <summary>
    ''' Reads the last rangetp daily records for stock from the price files in eoddir, filling the
    ''' date, label date, time and close lists. The return codes follow metaday: 200 on success, 100
    ''' when the last date differs from comparedate, and 0 with errorcall set to 1 otherwise.
    ''' </summary>
    Function metadaily(stock As String, eoddir As String, type As String, period As String)
        Dim metaStock As New TradingTools.MetaLib
        Dim vald As Integer = 0
        Dim rangetp As Integer
        Try
            If stock = "" Then
                errorcall = 1
                metadaily = 0
            Else
                Dim dates As DateTime
                dateList.Clear()
                d3dateList.Clear()
                timeList.Clear()
                closeList.Clear()
                pdata = type
                metaStock.OpenDirectory(eoddir, IO.FileAccess.Read)
                If metaStock.OpenSecuritySymbol(stock) = False Then
                    currentsymbol = ""
                    metaStock.CloseDirectory()
                    errorcall = 1
                    metadaily = 0
                Else
                    currentsymbol = stock
                    ' Periods map to record counts at 20 trading records a month: 6 months gives
                    ' 120, 1 year 240, 2 years 480 and 5 years 1200. Any other text leaves rangetp
                    ' at 0.
                    If period = "6mo" Then rangetp = 120
                    If period = "1y" Then rangetp = 240
                    If period = "2y" Then rangetp = 480
                    If period = "5y" Then rangetp = 1200
                    Dim recordcount As Integer = metaStock.ActiveMasterRecord.PriceRecords.Count
                    metaStock.SeekForLastRecord()
                    ' Steps back rangetp records from the last one, then the loop reads forward to
                    ' the end.
                    metaStock.Seek(-rangetp)
                    Do While (metaStock.PriceRecordsLeft > 0)
                        Dim r As TradingTools.PriceRecord = metaStock.ReadPriceRecord()
                        Dim mldatestr As String = r.Date.MLDate
                        Dim dateparts As String() = {mldatestr.Substring(0, 4), mldatestr.Substring(4, 2), mldatestr.Substring(6, 2)}
                        Dim date1 As Date = CDate(Join(dateparts, "-"))
                        Dim d3date As String = mldatestr.Substring(6, 2) & "-" & mldatestr.Substring(4, 2) & "-" & mldatestr.Substring(0, 4)
                        Dim realdate As String = Join(dateparts, "-")
                        dateList.Add(realdate)
                        d3dateList.Add(d3date)
                        ' Daily records carry no time, so each gets 221500; this keeps timeList
                        ' the same length and six-digit width as the other lists.
                        timeList.Add("221500")
                        closeList.Add(r.Close)

                    Loop
                    metaStock.CloseDirectory()
                    dates = dateList(dateList.Count - 1)
                    If normallist.Count = 0 Then
                        comparedate = dates.ToOADate
                    Else
                        ' Unlike in metaday, a date mismatch empties all the lists before
                        ' returning 100, so nothing of this symbol remains for the string
                        ' builders.
                        If dates.ToOADate <> comparedate Then
                            clearall()
                            metadaily = 100
                            Exit Function
                        End If
                    End If
                    ' As in metaday, three or more records are needed for success.
                    If dateList.Count > 2 Then
                        metadaily = 200
                    Else
                        errorcall = 1
                        metadaily = 0
                    End If
                End If
            End If

        Catch ex As Exception
            Try
                metaStock.CloseDirectory()
            Catch ex2 As Exception
            End Try
            errorcall = 1
            metadaily = 0
        End Try
    End Function

    ''' <summary>
    ''' Builds one text entry per record for the slice of n records starting at m, joining with
    ''' dashes the date, the time split into hours, minutes and seconds, and the close. Example:
    ''' Y-03-07, 090507 and 12.5 give Y-03-07-09-05-07-12.5. Any exception, such as a slice past the
    ''' end or a time shorter than six characters, leaves the result as Nothing.
    ''' </summary>
    Private Function datetimelists(ByVal m As Integer, ByVal n As Integer)

        Dim list1 As ArrayList = New ArrayList()
        Dim list2 As ArrayList = New ArrayList()
        Dim list3 As ArrayList = New ArrayList()
        Dim new3dateList As ArrayList = New ArrayList()
        Try
            ' ArrayList.GetRange takes a start index and a count, and it throws if they reach past
            ' the end of the list.
            list1 = dateList.GetRange(m, n)
            list2 = timeList.GetRange(m, n)
            list3 = closeList.GetRange(m, n)
            Dim count As Integer = 0
            For Each item As String In list2
                new3dateList.Add(list1(count) & "-" & item.Substring(0, 2) & "-" & item.Substring(2, 2) & "-" & item.Substring(4, 2) & "-" & list3(count))
                count = count + 1
            Next

            datetimelists = new3dateList
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Returns chart labels for the slice of n records starting at m, formatted according to pdata.
    ''' Daily gives day, abbreviated month name and year; Intraday adds a 12-hour time; any other
    ''' mode returns the stored dd-mm-yyyy dates. Errors leave the result as Nothing.
    ''' </summary>
    Function d3datelists(ByVal m As Integer, ByVal n As Integer)
        Try
            ' GetRange returns a view onto d3dateList, not a copy, so the Clear and Add calls
            ' below replace that slice of d3dateList itself with the formatted labels.
            Dim list1 As ArrayList = d3dateList.GetRange(m, n)
            If String.Equals(pdata, "Daily") Then
                list1.Clear()
                Dim list2 As ArrayList = dateList.GetRange(m, n)
                Dim mon As String
                For Each item As String In list2
                    mon = item
                    mon = mon.Replace("-", "")
                    ' Removing the dashes gives yyyymmdd, and the month digits are converted to a
                    ' number for MonthName, which abbreviates according to the current culture.
                    ' Example: Y-03-07 becomes 07 Mar Y with English month names.
                    list1.Add(mon.Substring(6, 2) & " " & StrConv(MonthName(mon.Substring(4, 2), True), VbStrConv.ProperCase) & " " & mon.Substring(0, 4))
                Next
            End If

            If String.Equals(pdata, "Intraday") Then
                list1.Clear()
                Dim list2 As ArrayList = dateList.GetRange(m, n)
                Dim list3 As ArrayList = timelists(m, n)
                Dim mon As String
                Dim tme As String
                Dim count As Integer = 0
                For Each item As String In list2
                    mon = item
                    tme = list3(count)
                    mon = mon.Replace("-", "")
                    ' A time that is not numeric falls back to 091500.
                    If IsNumeric(tme) = False Then
                        tme = "091500"
                    End If
                    If tme.Length = 5 = True Then
                        tme = tme.Insert(0, "0")
                    End If
                    Dim timeParam() As String = {tme.Substring(0, 2), tme.Substring(2, 2)}
                    Dim sufx As String
                    Dim prefx As String
                    ' The hour text is compared as a number. Hours 00 to 11 are AM and keep their
                    ' value, so midnight shows as 00; hours 12 to 23 are PM and lose 12, except
                    ' that 12 itself is kept as 12. Example: 143005 becomes 02:30.05 PM.
                    If tme.Substring(0, 2) < 12 Then
                        sufx = " AM"
                        prefx = tme.Substring(0, 2)
                    Else
                        sufx = " PM"
                        prefx = tme.Substring(0, 2) - 12
                        If prefx = 0 Then
                            prefx = 12
                        End If
                    End If
                    If (prefx.Length = 1) Then
                        prefx = prefx.Insert(0, "0")
                    End If
                    ' The label joins day, month name and year with dashes, then adds the 12-hour
                    ' time with a colon before the minutes and a dot before the seconds.
                    list1.Add(mon.Substring(6, 2) & "-" & StrConv(MonthName(mon.Substring(4, 2), True), VbStrConv.ProperCase) & "-" & mon.Substring(0, 4) & " " & prefx & ":" & tme.Substring(2, 2) & "." & tme.Substring(4, 2) & sufx)
                    count = count + 1
                Next
            End If


            ' The returned list is the same view, whose contents now sit in d3dateList.
            d3datelists = list1
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Returns a view of n times starting at m. A later change made directly to timeList, such as a
    ''' loader's Clear, invalidates the view. Errors leave the result as Nothing.
    ''' </summary>
    Function timelists(ByVal m As Integer, ByVal n As Integer)
        Try
            Dim list1 As ArrayList = timeList.GetRange(m, n)
            timelists = list1
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Returns a view of n closes starting at m; GetJsonString and GetNormalString copy it with
    ''' AddRange before it is used.
    ''' </summary>
    Function closelists(ByVal m As Integer, ByVal n As Integer)
        Try
            Dim list1 As ArrayList = closeList.GetRange(m, n)
            closelists = list1
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' The close count is the length the string builders use for their slices, so the label and
    ''' time lists must be at least this long for those calls.
    ''' </summary>
    Function countlist()
        Dim cnt As Integer = closeList.Count
        Try
            countlist = cnt
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' High, low, end and volume slices are filled only by loaddata and emptied by clearall, so
    ''' after the other loaders or timeperiod a request for them can fail and return Nothing.
    ''' </summary>
    Function highlists(ByVal m As Integer, ByVal n As Integer)
        Try
            Dim list1 As ArrayList = highList.GetRange(m, n)
            highlists = list1
        Catch ex As Exception

        End Try
    End Function
    Function lowlists(ByVal m As Integer, ByVal n As Integer)
        Try
            Dim list1 As ArrayList = lowList.GetRange(m, n)
            lowlists = list1
        Catch ex As Exception

        End Try
    End Function
    Function endlists(ByVal m As Integer, ByVal n As Integer)
        Try
            Dim list1 As ArrayList = endList.GetRange(m, n)
            endlists = list1
        Catch ex As Exception

        End Try
    End Function
    Function vollists(ByVal m As Integer, ByVal n As Integer)
        Try
            Dim list1 As ArrayList = volList.GetRange(m, n)
            vollists = list1
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Empties all nine per-record lists but leaves ndata, normallist, currentsymbol and the data
    ''' slots as they are.
    ''' </summary>
    Function clearall()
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
    ''' Shortens a symbol the way series are labelled in ndata. Text from the first dot on is
    ''' dropped when that dot is not the first character, then spaces, ampersands, dots and carets
    ''' are removed. Example: AB&amp;C.L becomes ABC.
    ''' </summary>
    Private Function seriesname(ByVal sym As String) As String
        Dim headerlen As Integer = sym.IndexOf(".")
        If headerlen > 0 Then sym = sym.Remove(headerlen)
        Return sym.Replace(" ", "").Replace("&", "").Replace(".", "").Replace("^", "")
    End Function

    ''' <summary>
    ''' Resamples the loaded series in place by keeping the last record of each group of period
    ''' records. Only the date, label date, time and close lists are rebuilt; the others end up
    ''' empty. period should be 1 or more, because row advances by it. With intra = 1, a group that
    ''' would reach into a later date is cut back to end at that date's first record.
    ''' </summary>
    Public Function timeperiod(ByVal period As Integer, Optional ByVal intra As Integer = 1)
        Dim newdateList As ArrayList = New ArrayList()
        Dim newd3dateList As ArrayList = New ArrayList()
        Dim newtimeList As ArrayList = New ArrayList()
        Dim newhighList As ArrayList = New ArrayList()
        Dim newlowList As ArrayList = New ArrayList()
        Dim newopenList As ArrayList = New ArrayList()
        Dim newcloseList As ArrayList = New ArrayList()
        Dim newvolList As ArrayList = New ArrayList()
        Dim row As Integer = 0
        Dim gap As Integer
        Dim itd As String
        Try
            ' countlist is read again on each pass, but it stays fixed during the loop because the
            ' lists are only replaced after the loop ends.
            While row <= countlist() - period
                gap = row + (period - 1)
                If newdateList.Count > 0 And intra = 1 Then
                    ' The kept dates are yyyy-mm-dd text and are converted to Date here for the
                    ' comparison.
                    Dim date1 As Date = newdateList(newdateList.Count - 1)
                    Dim date2 As Date = dateList(gap)
                    If date2.ToOADate > date1.ToOADate Then
                        Dim y As Integer = 0
                        ' Steps back from the group's end until the date is no later than the last
                        ' kept date; y then points one step past the first record of the new date.
                        Do While date2.ToOADate > date1.ToOADate
                            y = y + 1
                            date2 = dateList(gap - y)
                        Loop
                        ' Moving row back by y - 1 makes gap land on the first record of the new
                        ' date. Example with period 3 and dates A A A A B B B B: index 2 is kept,
                        ' then the group ending at index 5 is pulled back so that index 4, the
                        ' first B, is kept, and the next group ends at index 7.
                        row = row - (y - 1)
                        gap = row + (period - 1)
                    End If
                End If
                newdateList.Add(dateList(gap))
                itd = dateList(gap)
                Dim dateparts As String() = itd.Split(New Char() {"-"c})
                Dim date3 As String = dateparts(2) & "-" & dateparts(1) & "-" & dateparts(0)
                newd3dateList.Add(date3)
                newtimeList.Add(timeList(gap))
                newcloseList.Add(closeList(gap))
                row = row + period
                ' When fewer than period records remain, period shrinks to the remainder so the
                ' last record is still kept. Example with intra = 0, ten records and period 4:
                ' indexes 3 and 7 are kept, then period becomes 2 and index 9 is kept.
                If row > countlist() - period Then
                    If countlist() - row > 0 Then
                        period = countlist() - row
                    End If
                End If
            End While

            ' The lists are replaced only after the loop, so an exception inside the loop,
            ' swallowed by the Catch, leaves the original series unchanged.
            clearall()
            dateList.AddRange(newdateList)
            d3dateList.AddRange(newd3dateList)
            timeList.AddRange(newtimeList)
            closeList.AddRange(newcloseList)
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Rescales every close to its fractional change from the first close: c becomes (c - c0) / c0.
    ''' Example: 50, 55 and 45 become 0, 0.1 and -0.1. An empty closeList throws on index 0, and the
    ''' Catch leaves the list unchanged.
    ''' </summary>
    Public Function Normalize()
        Dim newdateList As ArrayList = New ArrayList()
        Dim newd3dateList As ArrayList = New ArrayList()
        Dim newtimeList As ArrayList = New ArrayList()
        Dim newhighList As ArrayList = New ArrayList()
        Dim newlowList As ArrayList = New ArrayList()
        Dim newopenList As ArrayList = New ArrayList()
        Dim newcloseList As ArrayList = New ArrayList()
        Dim newvolList As ArrayList = New ArrayList()
        Try
            Dim d As Object = closeList(0)
            Dim cnt As Integer = closeList.Count - 1
            For x = 0 To cnt
                ' Closes may be stored as text, and the arithmetic converts them to numbers, so
                ' the rebuilt list holds numbers.
                newcloseList.Add((closeList(x) - d) / d)
            Next
            closeList.Clear()
            closeList.AddRange(newcloseList)
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Appends the current symbol's date labels and closes to ndata as objects with symbol, date
    ''' and price fields, then returns ndata. Loader 1 or 3 returns ndata untouched. Loader 0 first
    ''' registers the symbol in normallist and returns ndata untouched if the symbol is already
    ''' registered. Any other loader, such as the 2 that peerCompare passes, skips that
    ''' registration.
    ''' </summary>
    Public Function GetJsonString(loader As Integer)
        Try

            If loader = 1 Or loader = 3 Then
                GetJsonString = ndata
            Else
                Dim listlocal As ArrayList = New ArrayList()
                Dim listlocal2 As ArrayList = New ArrayList()
                Dim countx = countlist()
                Dim flagged As Integer = 0
                If loader = 0 Then
                    If normallist.Count > 0 Then
                        For Each item In normallist
                            If Object.Equals(item, currentsymbol) Then
                                flagged = 1
                                Exit For
                            End If
                        Next
                        If flagged = 1 Then
                            GetJsonString = ndata
                            Exit Function
                        Else
                            normallist.Add(currentsymbol)
                        End If
                    Else
                        ' The first symbol registered starts a fresh array, discarding any earlier
                        ' text.
                        ndata = "var data = ["
                        normallist.Add(currentsymbol)
                    End If

                End If

                ' The shortened symbol is matched, case-insensitively, against the symbol fields
                ' already in the text. Any match skips appending.
                Dim m As Match = Regex.Match(ndata, "symbol:'" & Regex.Escape(seriesname(currentsymbol)) & "'", RegexOptions.IgnoreCase)
                If m.Success Then
                    GetJsonString = ndata
                Else
                    ' Labels come from d3datelists, so pdata decides their format, and both slices
                    ' span the whole series of countlist records.
                    listlocal.AddRange(d3datelists(0, countx))
                    listlocal2.AddRange(closelists(0, countx))
                    ' The closing bracket and semicolon are removed so the new objects go inside
                    ' the same array, and they are put back afterwards. Each object keeps a
                    ' trailing comma, so the text ends in },];.
                    ndata = ndata.Replace("];", "")
                    Dim headerlen As Integer = currentsymbol.IndexOf(".")
                    ' The module-wide currentsymbol is shortened here, so later comparisons
                    ' against normallist see the shortened name.
                    If headerlen > 0 Then currentsymbol = currentsymbol.Remove(headerlen)
                    Dim newsymbol As String = currentsymbol.Replace(" ", "").Replace("&", "").Replace(".", "").Replace("^", "")

                    For h = 0 To listlocal.Count - 1
                        ' Example entry: {symbol:'ABC',date:'07-03-Y',price:'0.1'}, with the price
                        ' written as quoted text.
                        Dim oneline As String = "{symbol:'" & newsymbol & "',date:'" & listlocal(h) & "',price:'" & listlocal2(h) & "'},"
                        ndata = ndata & oneline
                    Next
                    ndata = ndata & "];"
                    GetJsonString = ndata
                End If
            End If
        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Fetches up to four related symbols for stock and adds stock itself when it is not among
    ''' them. It then loads each symbol's closes, normalizes them and appends them to ndata through
    ''' GetJsonString(2). Returns the ndata text left after the last series that loaded, or 0 for an
    ''' empty symbol or a failed related-symbols request. targetData keeps the raw closes of stock
    ''' itself.
    ''' </summary>
    Function peerCompare(stock As String, Optional period As String = "6mo", Optional interval As String = "1d") As Object
        Dim listlocal As ArrayList = New ArrayList()
        Dim httpWebRequest As System.Net.HttpWebRequest
        Dim httpWebResponse As System.Net.HttpWebResponse
        Dim httpStatusCode As Integer = 0
        Dim reader As StreamReader
        Dim lineJson As String = ""
        Dim getJson As String
        Dim newdate As String
        Dim timeSet As String
        Dim d3Date As String
        Try
            If stock = "" Then
                peerCompare = 0
            Else
                getJson = ""
                listlocal.Clear()
                ' Starting state for a new comparison: ndata holds only the opening bracket, the
                ' lists are empty, and no label mode is set, so the labels stay dd-mm-yyyy.
                ndata = "var data = ["
                clearall()
                currentsymbol = stock
                targetData = "var data = [{"
                pdata = ""
                httpWebRequest = CType(WebRequest.Create("https://query1.finance.yahoo.com/v6/finance/recommendationsbysymbol/" + stock + "?"), HttpWebRequest)
                httpWebRequest.CookieContainer = cookiejar
                httpWebRequest.UserAgent = "Mozilla/5.0 (Windows NT 5.1; rv:2.0.1) Gecko/20100101 Firefox/4.0.1"
                httpWebRequest.Accept = "*/*"
                httpWebRequest.Referer = "https://finance.yahoo.com/quote/" + stock + "/history?p=" + stock
                httpWebRequest.Proxy = Nothing
                httpWebRequest.Timeout = 20000
                Try
                    httpWebResponse = CType(httpWebRequest.GetResponse(), System.Net.HttpWebResponse)
                    If Not httpWebResponse Is Nothing Then httpStatusCode = httpWebResponse.StatusCode
                    If httpStatusCode = 200 Then
                        reader = New StreamReader(httpWebResponse.GetResponseStream())
                        Dim line As String = reader.ReadLine()
                        Do While Not line Is Nothing
                            lineJson += line
                            line = reader.ReadLine()
                        Loop
                        Dim doc As XmlDocument = JsonConvert.DeserializeXmlNode(lineJson, "result") '' get the json and convert
                        ' Every element named symbol in the response is taken, in document order.
                        Dim nodes As XmlNodeList = doc.GetElementsByTagName("symbol")
                        For Each node As XmlNode In nodes
                            listlocal.Add(node.InnerText)
                            ' Checking the count after each Add stops the loop once four symbols
                            ' are collected.
                            If listlocal.Count > 3 Then
                                Exit For
                            End If
                        Next
                    End If
                    httpWebRequest.Abort()
                Catch ex As Exception
                    ' A failure of the related-symbols request resets the outputs and returns 0
                    ' without loading any series.
                    getJson = "var data = [];"
                    targetData = "var data = [];"
                    ndata = "var data = ["
                    httpWebRequest.Abort()
                    peerCompare = 0
                    Exit Function
                End Try
                ' The requested symbol, when it is not already listed, is loaded last, so its
                ' series ends ndata.
                If listlocal.Contains(stock) = False Then listlocal.Add(stock)

                ' Each symbol gets fresh date, label date, time and close lists. A failure for one
                ' symbol is caught inside the loop, so the remaining symbols still load.
                For Each item In listlocal
                    Dim httpWebRequest2 As System.Net.HttpWebRequest
                    Dim httpWebResponse2 As System.Net.HttpWebResponse
                    Dim strJson As String = ""
                    Dim reader2 As StreamReader
                    Dim count As Integer = 0
                    d3dateList.Clear()
                    closeList.Clear()
                    dateList.Clear()
                    timeList.Clear()
                    currentsymbol = item
                    Try
                        ' WebRequest.Create is a shared method, so calling it through
                        ' httpWebRequest behaves the same. The symbol is escaped for the query
                        ' string here.
                        httpWebRequest2 = CType(httpWebRequest.Create("https://partner-query.finance.yahoo.com/v7/finance/spark?symbols=" & Uri.EscapeDataString(CStr(item)) & "&range=" & period & "&interval=" & interval & "&indicators=close&includeTimestamps=false&includePrePost=false&corsDomain=finance.yahoo.com"), HttpWebRequest)
                        httpWebRequest2.CookieContainer = cookiejar
                        httpWebRequest2.UserAgent = "Mozilla/5.0 (Windows NT 5.1; rv:2.0.1) Gecko/20100101 Firefox/4.0.1"
                        httpWebRequest2.Accept = "*/*"
                        httpWebRequest2.Referer = "https://finance.yahoo.com/quote/" + stock + "/history?p=" + stock
                        httpWebRequest2.Proxy = Nothing
                        httpWebRequest2.Timeout = 20000
                        Try
                            httpWebResponse2 = CType(httpWebRequest2.GetResponse(), System.Net.HttpWebResponse)

                        Catch ex As Exception
                            httpWebRequest2.Abort()
                            ' Fallback endpoint with the same query; a second failure goes to the
                            ' per-symbol Catch.
                            httpWebRequest2 = CType(httpWebRequest.Create("https://query1.finance.yahoo.com/v7/finance/spark?symbols=" & Uri.EscapeDataString(CStr(item)) & "&range=" & period & "&interval=" & interval & "&indicators=close&includeTimestamps=false&includePrePost=false&corsDomain=finance.yahoo.com&.tsrc=finance"), HttpWebRequest)
                            httpWebRequest2.CookieContainer = cookiejar
                            httpWebRequest2.UserAgent = "Mozilla/5.0 (Windows NT 5.1; rv:2.0.1) Gecko/20100101 Firefox/4.0.1"
                            httpWebRequest2.Accept = "*/*"
                            httpWebRequest2.Referer = "https://finance.yahoo.com/trending-tickers"
                            httpWebRequest2.Proxy = Nothing
                            httpWebRequest2.Timeout = 20000
                            httpWebResponse2 = CType(httpWebRequest2.GetResponse(), System.Net.HttpWebResponse)
                        End Try
                        ' count holds the HTTP status, and only 200 is parsed.
                        If Not httpWebResponse2 Is Nothing Then count = httpWebResponse2.StatusCode
                        If count = 200 Then
                            reader2 = New StreamReader(httpWebResponse2.GetResponseStream())
                            Dim line As String = reader2.ReadLine()
                            Do While Not line Is Nothing
                                strJson += line
                                line = reader2.ReadLine()
                            Loop
                            Dim doc As XmlDocument = JsonConvert.DeserializeXmlNode(strJson, "result") '' get the json and convert
                            Dim nodes As XmlNodeList = doc.GetElementsByTagName("close")
                            For Each node As XmlNode In nodes
                                        ' Zero, negative and non-numeric closes repeat the
                                        ' previous close. If the first close is one of these, it
                                        ' takes the first positive close that follows.
                                        If IsNumeric(node.InnerText) = True Then
                                            If CDbl(node.InnerText) > 0 Then
                                                closeList.Add(node.InnerText)
                                            Else
                                                ' If no close is positive, First throws, and the
                                                ' per-symbol Catch skips this symbol.
                                                closeList.Add(If(closeList.Count > 0, closeList(closeList.Count - 1), nodes.Cast(Of XmlNode).First(Function(n) IsNumeric(n.InnerText) AndAlso CDbl(n.InnerText) > 0).InnerText))
                                            End If
                                        Else
                                            closeList.Add(If(closeList.Count > 0, closeList(closeList.Count - 1), nodes.Cast(Of XmlNode).First(Function(n) IsNumeric(n.InnerText) AndAlso CDbl(n.InnerText) > 0).InnerText))

                                        End If
                                    Next
                                    ' Timestamps become the three date and time lists exactly as
                                    ' in loaddata, giving one entry per timestamp.
                                    Dim nodes6 As XmlNodeList = doc.GetElementsByTagName("timestamp")
                            For Each node As XmlNode In nodes6
                                Dim unixDate As DateTime = UnixTimestampToDateTime(CType(node.InnerText, Long)).ToLocalTime()
                                Dim m As String = unixDate.Month
                                Dim d As String = unixDate.Day
                                Dim h As String = unixDate.Hour
                                Dim mins As String = unixDate.Minute
                                Dim s As String = unixDate.Second
                                If m.Length = 1 Then m = m.Insert(0, "0")
                                If d.Length = 1 Then d = d.Insert(0, "0")
                                If h.Length = 1 Then h = h.Insert(0, "0")
                                If mins.Length = 1 Then mins = mins.Insert(0, "0")
                                If s.Length = 1 Then s = s.Insert(0, "0")
                                newdate = unixDate.Year & "-" & m & "-" & d
                                d3date = d & "-" & m & "-" & unixDate.Year
                                timeSet = h & mins & s
                                dateList.Add(newdate)
                                d3dateList.Add(d3date)
                                timeList.Add(timeSet)

                            Next
                            httpWebRequest2.Abort()

                            ' For the requested symbol, targetData gets each label date and raw
                            ' close before Normalize runs. Each pass adds a record plus an opening
                            ' brace for the next one; the last two characters, the comma and that
                            ' brace, are then removed and the array is closed. Example with closes
                            ' 10 and 11: var data = [{Date:'d1',Close:10},{Date:'d2',Close:11}];
                            If item = stock Then
                                For r = 0 To closeList.Count - 1
                                    targetData &= "Date:'" & d3dateList(r) & "',Close:" & closeList(r) & "},{"
                                Next
                                targetData = targetData.Remove(targetData.Length - 2, 2)
                                targetData = targetData & "];"
                            End If
                            ' Normalize must run after targetData is built and before
                            ' GetJsonString, so that ndata holds fractional changes while
                            ' targetData keeps prices.
                            Normalize()
                            ' Loader 2 skips the normallist check, but a symbol already named in
                            ' ndata is still not appended twice.
                            getJson = GetJsonString(2)
                        End If
                    Catch ex As Exception
                        If httpWebResponse2 IsNot Nothing Then httpWebResponse2.Close()
                        If httpWebRequest2 IsNot Nothing Then httpWebRequest2.Abort()
                    End Try
                Next
                ' getJson holds the ndata text returned after the last symbol that loaded, and it
                ' stays empty when none loaded.
                peerCompare = getJson
            End If
        Catch ex As Exception
            listlocal.Clear()
            getJson = "var data = [];"
            targetData = "var data = [];"
            ndata = "var data = ["
            peerCompare = 0
        End Try
    End Function

    ''' <summary>
    ''' Loads closes for symbol over period at interval into the date, label date, time and close
    ''' lists, with timeframe setting the label mode. The open, high, low, volume and end lists are
    ''' not touched. Returns 200 when at least one timestamp was read, otherwise 0 with errorcall
    ''' set to 1.
    ''' </summary>
    Function intraday(symbol As String, Optional period As String = "6mo", Optional interval As String = "1d", Optional timeframe As String = "Daily")

        Try
            Dim httpWebRequest As System.Net.HttpWebRequest
            Dim httpWebResponse As System.Net.HttpWebResponse
            Dim strJson As String = ""
            Dim reader As StreamReader
            Dim httpStatusCode As Integer = 0
            Dim newdate As String
            Dim timeSet As String
            Dim d3Date As String
            ' The lists are cleared and currentsymbol is set even when symbol is empty.
            d3dateList.Clear()
            closeList.Clear()
            dateList.Clear()
            timeList.Clear()
            currentsymbol = symbol
            pdata = timeframe
            Try
                If symbol = "" Then
                intraday = 0
                Else
                ' Unlike in peerCompare, the symbol is concatenated here without escaping.
                httpWebRequest = CType(WebRequest.Create("https://partner-query.finance.yahoo.com/v7/finance/spark?symbols=" + symbol + "&range=" + period + "&interval=" + interval + "&indicators=close&includeTimestamps=false&includePrePost=false&corsDomain=finance.yahoo.com"), HttpWebRequest)
                httpWebRequest.CookieContainer = cookiejar
                httpWebRequest.UserAgent = "Mozilla/5.0 (Windows NT 5.1; rv:2.0.1) Gecko/20100101 Firefox/4.0.1"
                httpWebRequest.Accept = "*/*"
                httpWebRequest.Referer = "https://finance.yahoo.com/quote/" + symbol + "/history?p=" + symbol
                httpWebRequest.Proxy = Nothing
                httpWebRequest.Timeout = 20000
                Try
                    httpWebResponse = CType(httpWebRequest.GetResponse(), System.Net.HttpWebResponse)

                Catch ex As Exception
                    httpWebRequest.Abort()
                    ' Fallback endpoint; if it also fails, the inner Catch returns 0.
                    httpWebRequest = CType(WebRequest.Create("https://query1.finance.yahoo.com/v7/finance/spark?symbols=" + symbol + "&range=" + period + "&interval=" + interval + "&indicators=close&includeTimestamps=false&includePrePost=false&corsDomain=finance.yahoo.com&.tsrc=finance"), HttpWebRequest)
                    httpWebRequest.CookieContainer = cookiejar
                    httpWebRequest.UserAgent = "Mozilla/5.0 (Windows NT 5.1; rv:2.0.1) Gecko/20100101 Firefox/4.0.1"
                    httpWebRequest.Accept = "*/*"
                    httpWebRequest.Referer = "https://finance.yahoo.com/trending-tickers"
                    httpWebRequest.Proxy = Nothing
                    httpWebRequest.Timeout = 20000
                    httpWebResponse = CType(httpWebRequest.GetResponse(), System.Net.HttpWebResponse)
                End Try
                If Not httpWebResponse Is Nothing Then httpStatusCode = httpWebResponse.StatusCode

                If httpStatusCode = 200 Then
                    reader = New StreamReader(httpWebResponse.GetResponseStream())
                    Dim line As String = reader.ReadLine()
                    Do While Not line Is Nothing
                        strJson += line
                        line = reader.ReadLine()
                    Loop
                    Dim doc As XmlDocument = JsonConvert.DeserializeXmlNode(strJson, "result") '' get the json and convert
                    Dim nodes As XmlNodeList = doc.GetElementsByTagName("close")
                    ' Closes follow the same fill rule as in peerCompare: zero, negative or
                    ' non-numeric values repeat the previous close, and a leading one takes the
                    ' first positive close.
                    For Each node As XmlNode In nodes
                        If IsNumeric(node.InnerText) = True Then
                            If CDbl(node.InnerText) > 0 Then
                                closeList.Add(node.InnerText)
                            Else
                                closeList.Add(If(closeList.Count > 0, closeList(closeList.Count - 1), nodes.Cast(Of XmlNode).First(Function(n) IsNumeric(n.InnerText) AndAlso CDbl(n.InnerText) > 0).InnerText))
                            End If
                        Else
                            closeList.Add(If(closeList.Count > 0, closeList(closeList.Count - 1), nodes.Cast(Of XmlNode).First(Function(n) IsNumeric(n.InnerText) AndAlso CDbl(n.InnerText) > 0).InnerText))
                        End If
                    Next

                    Dim nodes6 As XmlNodeList = doc.GetElementsByTagName("timestamp")
                    For Each node As XmlNode In nodes6
                        Dim unixDate As DateTime = UnixTimestampToDateTime(CType(node.InnerText, Long)).ToLocalTime()
                        Dim m As String = unixDate.Month
                        Dim d As String = unixDate.Day
                        Dim h As String = unixDate.Hour
                        Dim mins As String = unixDate.Minute
                        Dim s As String = unixDate.Second
                        If m.Length = 1 Then m = m.Insert(0, "0")
                        If d.Length = 1 Then d = d.Insert(0, "0")
                        If h.Length = 1 Then h = h.Insert(0, "0")
                        If mins.Length = 1 Then mins = mins.Insert(0, "0")
                        If s.Length = 1 Then s = s.Insert(0, "0")
                        newdate = unixDate.Year & "-" & m & "-" & d
                        d3Date = d & "-" & m & "-" & unixDate.Year
                        timeSet = h & mins & s
                        dateList.Add(newdate)
                        d3dateList.Add(d3Date)
                        timeList.Add(timeSet)
                    Next
                Else
                        ' A non-200 status leaves the lists empty and clears currentsymbol, so the
                        ' count check below returns 0.
                        currentsymbol = ""
                    End If
                    httpWebRequest.Abort()
                    ' Success is judged by the number of timestamps, not the number of closes.
                    If dateList.Count > 0 Then
                        intraday = 200
                    Else
                        errorcall = 1
                        intraday = 0
                    End If
                End If
            Catch ex As Exception
                errorcall = 1
                intraday = 0
            End Try
        Catch ex As Exception
            errorcall = 1
            intraday = 0
        End Try

    End Function


    ''' <summary>
    ''' Builds the current symbol's series the same way as GetJsonString, but ndata is restarted so
    ''' it holds only this series. The result goes into one of data1 to data5 instead of being
    ''' returned. Loader 1 or 3 returns an empty string, and loader 0 registers the symbol in
    ''' normallist and returns an empty string when it is already registered.
    ''' </summary>
    Public Function GetNormalString(loader As Integer)
        Try
            If loader = 1 Or loader = 3 Then
                GetNormalString = ""
            Else
                Dim listlocal As ArrayList = New ArrayList()
                Dim listlocal2 As ArrayList = New ArrayList()
                Dim countx = countlist()
                Dim flagged As Integer = 0
                If loader = 0 Then
                    If normallist.Count > 0 Then
                        For Each item In normallist
                            If Object.Equals(item, currentsymbol) Then
                                flagged = 1
                                Exit For
                            End If
                        Next
                        If flagged = 1 Then
                            GetNormalString = ""
                            Exit Function
                        Else
                            normallist.Add(currentsymbol)
                        End If
                    Else
                        normallist.Add(currentsymbol)
                    End If
                End If
                ' ndata here holds whatever the previous call left, so a symbol named there is
                ' skipped.
                Dim m As Match = Regex.Match(ndata, "symbol:'" & Regex.Escape(currentsymbol) & "'", RegexOptions.IgnoreCase)
                If m.Success Then
                    GetNormalString = ""
                Else
                    ' The array restarts as a bare bracket without the var prefix, because each
                    ' dataN assignment adds its own prefix.
                    ndata = "["
                    listlocal.AddRange(d3datelists(0, countx))
                    listlocal2.AddRange(closelists(0, countx))
                    ndata = ndata.Replace("];", "")
                    Dim headerlen As Integer = currentsymbol.IndexOf(".")
                    If headerlen > 0 Then currentsymbol = currentsymbol.Remove(headerlen)
                    Dim newsymbol As String = currentsymbol.Replace(" ", "").Replace("&", "").Replace(".", "").Replace("^", "")

                    For h = 0 To listlocal.Count - 1
                        Dim oneline As String = "{symbol:'" & newsymbol & "',date:'" & listlocal(h) & "',price:'" & listlocal2(h) & "'},"
                        ndata = ndata & oneline
                    Next
                    ndata = ndata & "];"
                    ' callcount counts the series built across calls and serves as the slot number
                    ' below.
                    callcount = callcount + 1


                    ' normallist.Count sets how many slots are live: slots beyond it are reset to
                    ' placeholders, and the series goes to the slot numbered by callcount when
                    ' that number is within the count. Example: with three registered symbols and
                    ' callcount 2, data2 receives ndata, data4 and data5 are reset, and data1 and
                    ' data3 keep their series.
                    If normallist.Count = 1 Then
                        data1 = "var data1 = " & ndata
                        data2 = "var data2 = [{date:'',price:'0'}]"
                        data3 = "var data3 = [{date:'',price:'0'}]"
                        data4 = "var data4 = [{date:'',price:'0'}]"
                        data5 = "var data5 = [{date:'',price:'0'}]"
                    End If
                    If normallist.Count = 2 Then
                        data3 = "var data3 = [{date:'',price:'0'}]"
                        data4 = "var data4 = [{date:'',price:'0'}]"
                        data5 = "var data5 = [{date:'',price:'0'}]"
                        Select Case callcount
                            Case 1
                                data1 = "var data1 = " & ndata
                            Case 2
                                data2 = "var data2 = " & ndata
                        End Select
                    End If
                    If normallist.Count = 3 Then
                        data4 = "var data4 = [{date:'',price:'0'}]"
                        data5 = "var data5 = [{date:'',price:'0'}]"
                        Select Case callcount
                            Case 1
                                data1 = "var data1 = " & ndata
                            Case 2
                                data2 = "var data2 = " & ndata
                            Case 3
                                data3 = "var data3 = " & ndata
                        End Select
                    End If
                    If normallist.Count = 4 Then
                        data5 = "var data5 = [{date:'',price:'0'}]"
                        Select Case callcount
                            Case 1
                                data1 = "var data1 = " & ndata
                            Case 2
                                data2 = "var data2 = " & ndata
                            Case 3
                                data3 = "var data3 = " & ndata
                            Case 4
                                data4 = "var data4 = " & ndata
                        End Select
                    End If
                    ' With five symbols no slot is reset. A callcount above 5, or a normallist
                    ' longer than five, matches no case and stores nothing.
                    If normallist.Count = 5 Then
                        Select Case callcount
                            Case 1
                                data1 = "var data1 = " & ndata
                            Case 2
                                data2 = "var data2 = " & ndata
                            Case 3
                                data3 = "var data3 = " & ndata
                            Case 4
                                data4 = "var data4 = " & ndata
                            Case 5
                                data5 = "var data5 = " & ndata
                        End Select
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any exception resets all five slots to placeholders.
            data1 = "var data1 = [{date:'',price:'0'}]"
            data2 = "var data2 = [{date:'',price:'0'}]"
            data3 = "var data3 = [{date:'',price:'0'}]"
            data4 = "var data4 = [{date:'',price:'0'}]"
            data5 = "var data5 = [{date:'',price:'0'}]"
        End Try

    End Function

End Module
