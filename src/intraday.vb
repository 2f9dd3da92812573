' Loads price series for one stock into module-level lists and hands them out through small
' accessor functions. Two groups of lists are kept. The full series (dateList, closeList and the
' rest) is filled by getdata from a directory read through TradingTools.MetaLib, or by download
' from Yahoo Finance. The latest-session values (dateLast, closeLast and the rest) are filled by
' getdata, getEOD or latestdownload. A loader must run before the accessors, because each accessor
' indexes the shared lists and a failure is swallowed, so the function returns Nothing. Some
' accessors sort lists in place, which changes what later index-based reads return.
Imports System.IO
Imports System.Net
Imports Newtonsoft.Json

Module intraday
    Dim timemin As String
    Dim timemax As String
    ''' <summary>
    ''' Full series, kept in step by index: element i of each list describes the same bar until a
    ''' sort or timeperiod rewrites one of them.
    ''' </summary>
    Dim dateList As New ArrayList
    Dim openList As New ArrayList
    Dim highList As New ArrayList
    Dim lowList As New ArrayList
    Dim closeList As New ArrayList
    Dim endList As New ArrayList
    Dim volList As New ArrayList
    ''' <summary>
    ''' Latest-session values read by close, openlst, highlst, lowlst, low, high, lastdate,
    ''' lasttrade and lasttime.
    ''' </summary>
    Dim dateLast As New ArrayList
    Dim openLast As New ArrayList
    Dim highLast As New ArrayList
    Dim lowLast As New ArrayList
    Dim closeLast As New ArrayList
    Dim endLast As New ArrayList
    Dim volLast As New ArrayList
    ''' <summary>
    ''' Single-value lists read at index 0 by previousopen, dayschange and percentchange.
    ''' </summary>
    Dim prevopen As New ArrayList
    Dim chng As New ArrayList
    Dim perchg As New ArrayList
    Dim timeList As New ArrayList
    Dim timeLast As New ArrayList

    ''' <summary>
    ''' Returns 200 after loading, 0 when the symbol is not found, and Nothing when any step throws,
    ''' including a symbol with fewer than two records.
    ''' </summary>
    Function getdata(stock As String, realdir As String)
        Dim ml As New TradingTools.MetaLib
        Try
            dateList.Clear()
            timeList.Clear()
            openList.Clear()
            highList.Clear()
            lowList.Clear()
            closeList.Clear()
            volList.Clear()
            endList.Clear()
            dateLast.Clear()
            timeLast.Clear()
            openLast.Clear()
            highLast.Clear()
            lowLast.Clear()
            closeLast.Clear()
            volLast.Clear()
            endLast.Clear()
            prevopen.Clear()
            chng.Clear()
            perchg.Clear()

            ml.OpenDirectory(realdir, IO.FileAccess.Read)
            If ml.OpenSecuritySymbol(stock) = False Then
                ml.CloseDirectory()
                Return 0
            End If

            While ml.PriceRecordsLeft > 0
                Dim Pr As TradingTools.PriceRecord = ml.ReadPriceRecord
                Dim date1 As String = Pr.Date.MLDate
                ' The date text from MLDate is cut at fixed offsets 4 and 2 and 2, so eight digits
                ' YYYYMMDD become YYYY-MM-DD, a form CDate can parse further down.
                Dim datestring() = {date1.Substring(0, 4), date1.Substring(4, 2), date1.Substring(6, 2)}
                Dim datefull = Join(datestring, "-")

                dateList.Add(datefull)
                timeList.Add(Pr.Time)
                openList.Add(Pr.Open)
                closeList.Add(Pr.Close)
                highList.Add(Pr.High)
                lowList.Add(Pr.Low)

                endList.Add(Pr.Close)
                volList.Add(Pr.Volume)
            End While
            ml.CloseDirectory()
            ' The date of the final record marks the latest session, and the backward walk copies
            ' records until it reaches one from an earlier date.
            Dim dt As Date = dateList(dateList.Count - 1)
            Dim dtdate As Double = dt.ToOADate
            For i = dateList.Count - 1 To 1 Step -1
                If CDate(dateList(i)).ToOADate >= dtdate Then
                    dateLast.Add(dateList(i))
                    timeLast.Add(timeList(i))
                    openLast.Add(openList(i))
                    highLast.Add(highList(i))
                    lowLast.Add(lowList(i))
                    closeLast.Add(closeList(i))
                    volLast.Add(volList(i))
                    endLast.Add(endList(i))
                Else
                    Exit For
                End If
            Next
            ' Records were collected newest first, so reversing puts them back in chronological
            ' order. It must come before the difference below, which reads the last two entries.
            dateLast.Reverse()
            timeLast.Reverse()
            openLast.Reverse()
            highLast.Reverse()
            lowLast.Reverse()
            closeLast.Reverse()
            volLast.Reverse()
            endLast.Reverse()
            ' After sorting, endLast holds the session closes in ascending order, so low returns
            ' the lowest close and high returns the highest.
            endLast.Sort()
            chng.Add(closeLast(closeLast.Count - 1) - closeLast(closeLast.Count - 2))

            Return 200
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Reads daily records into the latest-session lists only and leaves the full series untouched.
    ''' </summary>
    Function getEOD(stock As String, eoddir As String)
        Dim ml As New TradingTools.MetaLib
        Try
            dateLast.Clear()
            timeLast.Clear()
            openLast.Clear()
            highLast.Clear()
            lowLast.Clear()
            closeLast.Clear()
            volLast.Clear()
            endLast.Clear()
            chng.Clear()

            ml.OpenDirectory(eoddir, IO.FileAccess.Read)
            If ml.OpenSecuritySymbol(stock) = False Then
                ml.CloseDirectory()
                Return 0
            End If

            While ml.PriceRecordsLeft > 0
                Dim Pr As TradingTools.PriceRecord = ml.ReadPriceRecord
                Dim date1 As String = Pr.Date.MLDate
                Dim datestring() = {date1.Substring(0, 4), date1.Substring(4, 2), date1.Substring(6, 2)}
                Dim datefull = Join(datestring, "-")

                dateLast.Add(datefull)
                timeLast.Add(Pr.Time)
                openLast.Add(Pr.Open)
                closeLast.Add(Pr.Close)
                highLast.Add(Pr.High)
                lowLast.Add(Pr.Low)
                volLast.Add(Pr.Volume)
            End While
            ml.CloseDirectory()
            ' endLast gets exactly two entries, the last record's low and then its high, so low
            ' and high report that bar's range.
            endLast.Add(lowLast(lowLast.Count - 1))
            endLast.Add(highLast(highLast.Count - 1))
            ' The change is the last close minus the close of the record before it, for example
            ' 10.5 − 10.0 = 0.5.
            chng.Add(closeLast(closeLast.Count - 1) - closeLast(closeLast.Count - 2))

            Return 200
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Fills the full series with one day of one-minute closes. It returns 200 on success, 500 when
    ''' the response status is not 200, and 501 when anything throws.
    ''' </summary>
    Function download(stock As String)
        Dim status As Integer = 0
        Try
            dateList.Clear()
            timeList.Clear()
            openList.Clear()
            highList.Clear()
            lowList.Clear()
            closeList.Clear()
            volList.Clear()
            endList.Clear()

            Dim request As HttpWebRequest = WebRequest.Create("https://partner-query.finance.yahoo.com/v7/finance/spark?symbols=" & stock & "&range=1d&interval=1m&indicators=close&includeTimestamps=false&includePrePost=false&corsDomain=finance.yahoo.com")

            ' The cookie container is shared with ichart, so cookies held there go out with this
            ' request.
            request.CookieContainer = ichart.cookiejar
            request.UserAgent = "Mozilla/5.0 (Windows NT 5.1; rv:2.0.1) Gecko/20100101 Firefox/4.0.1"
            request.Accept = "*/*"
            request.Referer = "https://finance.yahoo.com/quote/" & stock & "/history?p=" & stock
            request.Proxy = Nothing
            request.Timeout = 20000
            Dim response As HttpWebResponse = request.GetResponse
            If Not response Is Nothing Then
                status = response.StatusCode
            End If

            If status = 200 Then
                Dim receiveStream As Stream = response.GetResponseStream
                Dim readStream As New StreamReader(receiveStream)
                Dim line As String = readStream.ReadLine
                Dim xmlData As String = ""
                While Not line Is Nothing
                    xmlData = xmlData & line
                    line = readStream.ReadLine
                End While
                ' The JSON text is turned into an XML document under a root named result, which
                ' lets close and timestamp values be found by tag name.
                Dim xmlObj = JsonConvert.DeserializeXmlNode(xmlData, "result")

                Dim closeNodes = xmlObj.GetElementsByTagName("close")
                For Each node As Xml.XmlNode In closeNodes
                    If node.InnerText IsNot "" Then
                        closeList.Add(Val(node.InnerText))
                        endList.Add(Val(node.InnerText))
                    Else
                        ' A minute with no close takes the previous close. When the gap is at the
                        ' very start, it takes the first close that has text instead. For example,
                        ' blanks in "", 10, "", 11 give 10, 10, 10, 11.
                        closeList.Add(If(closeList.Count > 0, closeList(closeList.Count - 1), Val(closeNodes.Cast(Of Xml.XmlNode).First(Function(n) n.InnerText <> "").InnerText)))
                        endList.Add(closeList(closeList.Count - 1))
                    End If
                Next
                ' dateList holds the raw Unix timestamp text while timeList holds it as a local
                ' DateTime. Volume is not requested, so each minute gets 0.
                Dim dateNodes = xmlObj.GetElementsByTagName("timestamp")
                For Each node As Xml.XmlNode In dateNodes
                    Dim datetime = ichart.UnixTimestampToDateTime(node.InnerText).ToLocalTime
                    dateList.Add(node.InnerText)
                    timeList.Add(datetime)
                    volList.Add(0)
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
    ''' Nothing is returned. The result is only the refilled latest-session lists, which stay empty
    ''' if the request or parsing fails.
    ''' </summary>
    Function latestdownload(stock As String)
        'requests latest intraday data per stock in the format Date, Time, Open, 
        'High, Low, Last, Volume seperated by commas

        'This is used to update the intra chart live

        dateLast.Clear()
        openLast.Clear()
        highLast.Clear()
        lowLast.Clear()
        closeLast.Clear()
        volLast.Clear()
        endLast.Clear()
        prevopen.Clear()
        chng.Clear()
        perchg.Clear()
        Try
            ' An ampersand in the symbol is escaped so it is not read as the start of another
            ' query parameter.
            stock = stock.Replace("&", "%26")

            Dim request As WebRequest = System.Net.WebRequest.Create("http://finance.yahoo.com/d/quotes.csv?s=" & stock & "&f=d1ohgl1vl1pc1p2")
            request.Proxy = Nothing
            Dim response As HttpWebResponse = request.GetResponse
            Dim readStream As New StreamReader(response.GetResponseStream)
            Dim line As String = readStream.ReadLine
            Dim values() As String
            Dim dateval() As String
            Dim datestring As String
            ' Only the first line of the CSV is read, and its fields are taken by position: date
            ' first, then the nine values stored below.
            values = line.Split(",")
            ' Quotes are stripped and the month/day/year parts are reordered to year-month-day,
            ' the same shape the other loaders use.
            dateval = values(0).Replace(Chr(34), "").Split("/")
            datestring = dateval(2) & "-" & dateval(0) & "-" & dateval(1)
            dateLast.Add(datestring)
            openLast.Add(values(1))
            highLast.Add(values(2))
            lowLast.Add(values(3))
            closeLast.Add(values(4))
            volLast.Add(values(5))
            endLast.Add(values(6))
            prevopen.Add(values(7))
            chng.Add(values(8))
            perchg.Add(values(9).Replace(Chr(34), ""))

            request.Abort()
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' closeList is used as the length of the full series, so callers that index dateList, volList
    ''' or endList with it assume those lists have the same count.
    ''' </summary>
    Function countlist()
        Dim count As Integer = closeList.Count
        Try
            Return count
        Catch ex As Exception

        End Try
    End Function

    Function datelst(n As Integer)
        Try
            Return dateList(n)
        Catch ex As Exception

        End Try
    End Function

    Function vollst(n As Integer)
        Try
            Return volList(n)
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Sorting volList in place breaks its index match with dateList, so vollst and vollists return
    ''' reordered values after this call.
    ''' </summary>
    Function volmax()
        Try
            volList.Sort()
            Return volList(countlist() - 1)
        Catch ex As Exception

        End Try
    End Function

    Function volmin()
        Try
            volList.Sort()
            Return volList(0)
        Catch ex As Exception

        End Try
    End Function
    Function datelists(m As Integer, n As Integer)

        Try
            Return dateList.GetRange(m, n)
        Catch ex As Exception

        End Try
    End Function

    Function closelst(n As Integer)
        Try
            Return closeList(n)
        Catch ex As Exception

        End Try
    End Function


    ''' <summary>
    ''' Sorting endList in place gives its smallest value. closeList keeps its order, so closelst
    ''' still follows the timeline.
    ''' </summary>
    Function mini()
        Try
            endList.Sort()
            Return endList(0)
        Catch ex As Exception

        End Try
    End Function

    Function max()
        Try
            endList.Sort()
            Return endList(countlist() - 1)
        Catch ex As Exception

        End Try
    End Function

    Function tmax()
        Try
            Return timemax
        Catch ex As Exception

        End Try
    End Function

    Function tmin()
        Try
            Return timemin
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Reads the latest-session list, unlike open, which reads the full series.
    ''' </summary>
    Function close(n As Integer)
        Try
            Return closeLast(n)
        Catch ex As Exception

        End Try
    End Function

    Function openlst(n As Integer)
        Try
            Return openLast(n)
        Catch ex As Exception

        End Try
    End Function

    Function highlst(n As Integer)
        Try
            Return highLast(n)
        Catch ex As Exception

        End Try
    End Function

    Function lowlst(n As Integer)
        Try
            Return lowLast(n)
        Catch ex As Exception

        End Try
    End Function

    Function previousopen()
        Try
            Return prevopen(0)
        Catch ex As Exception

        End Try
    End Function

    Function dayschange()
        Try
            Return chng(0)
        Catch ex As Exception

        End Try
    End Function

    Function percentchange()
        Try
            Return perchg(0)
        Catch ex As Exception

        End Try
    End Function

    Function low()
        Try
            Return endLast(0)
        Catch ex As Exception

        End Try
    End Function

    Function high()
        Try
            Return endLast(endLast.Count - 1)
        Catch ex As Exception

        End Try
    End Function

    Function lastdate()
        Try
            Return dateLast(dateLast.Count - 1)
        Catch ex As Exception

        End Try
    End Function

    Function lasttrade()
        Try
            Return closeLast(closeLast.Count - 1)
        Catch ex As Exception

        End Try
    End Function

    Function open(n As Integer)
        Try
            Return openList(n)
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Formats an HHMMSS time value. For example, 93000 has five characters, so it becomes 093000,
    ''' then 09:3000, then 09:30:00, and then gets a leading space.
    ''' </summary>
    Function lasttime()
        Try
            Dim value As String = timeLast(timeLast.Count - 1)

            If value.Length = 5 Then
                value = value.Insert(0, "0")
            End If
            value = value.Insert(2, ":")
            value = value.Insert(5, ":")
            value = value.Insert(0, " ")
            Return value
        Catch ex As Exception

        End Try
    End Function

    Function vollists(m As Integer, n As Integer)
        Try
            Return volList.GetRange(m, n)
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Groups the full series into buckets of period points. Each bucket keeps the date, time,
    ''' close and end value of its last point and the sum of its volumes.
    ''' </summary>
    Function timeperiod(period As Integer)
        Dim tempdateList As New ArrayList
        Dim temptimeList As New ArrayList
        Dim tempcloseList As New ArrayList
        Dim tempendList As New ArrayList
        Dim tempvolList As New ArrayList
        Dim n As Integer = 0
        Dim itemsum As Integer = 0
        Try
            ' countlist reads closeList, which does not change until after the loop, so the bound
            ' stays fixed. For example, 10 points with period 3 use indices 2, 5 and 8, then a
            ' final bucket of 1 at index 9.
            While n <= countlist() - period
                Dim index As Integer = n + (period - 1)
                tempdateList.Add(dateList(index))
                Dim label As String = dateList(index)
                Dim dateElem() As String = label.Split("-")
                temptimeList.Add(timeList(index))
                tempcloseList.Add(closeList(index))
                tempendList.Add(endList(index))
                itemsum = 0
                For Each item In vollists(n, period)
                    Try
                        ' A volume that cannot be added is skipped, and the rest of the bucket is
                        ' still summed.
                        itemsum += item
                    Catch ex As Exception

                    End Try
                Next
                tempvolList.Add(itemsum)
                n = n + period
                If n > countlist() - period Then
                    ' When fewer than period points remain, period shrinks to the remainder so the
                    ' last partial bucket is still emitted.
                    If countlist() - n > 0 Then 'If there is still data points in the list
                        period = countlist() - n 'The update period
                    End If
                End If
            End While

            ' Only these five lists are replaced by the bucketed values.
            dateList.Clear()
            timeList.Clear()
            closeList.Clear()
            endList.Clear()
            volList.Clear()

            dateList.AddRange(tempdateList)
            timeList.AddRange(temptimeList)
            closeList.AddRange(tempcloseList)
            endList.AddRange(tempendList)
            volList.AddRange(tempvolList)

        Catch ex As Exception

        End Try
    End Function

End Module
