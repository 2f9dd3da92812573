' Loads one symbol's price bars into seven parallel module-level lists and serves them to the rest
' of the program through small accessors. The bars come either from a local price directory read
' with TradingTools.MetaLib, or from finance web endpoints whose JSON replies Newtonsoft converts
' to XML before the values are pulled out by element name. Each loader clears the lists it fills
' and returns a status: 200 when enough bars arrived, 0 (directory loaders) or 500 (web loaders)
' when too few, 501 from dataends and YahooScan on an exception, and Nothing wherever an exception
' is swallowed. Because the lists are shared, a loader must run before scantime, checkduplicate,
' Volumecheck or any accessor, and dataends must run before YahooScan so that datestart and
' dateend are set. Loaders that fill only some lists leave the others as an earlier call left
' them.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Net
Imports System.Xml
Imports Newtonsoft.Json


Module MarketDataService
    ''' <summary>
    ''' Counts YahooPartner calls that ended in an exception; nothing in this module resets it.
    ''' </summary>
    Public badresults As Integer = 0
    ''' <summary>
    ''' Unix timestamp of the first minute bar returned to dataends, which sets it back to 0 before
    ''' each request; YahooScan sends it as period1.
    ''' </summary>
    Public datestart As Integer = 0
    ''' <summary>
    ''' Last timestamp returned to dataends plus 300 seconds; YahooScan sends it as period2.
    ''' </summary>
    Public dateend As Integer = 0
    ''' <summary>
    ''' When a loader fills all seven lists, index i in each describes the same bar and the last
    ''' index is the newest bar; checkduplicate removes from all seven together to keep them
    ''' aligned.
    ''' </summary>
    Dim dateList As New ArrayList()
    Dim openList As New ArrayList()
    Dim highList As New ArrayList()
    Dim lowList As New ArrayList()
    Dim closeList As New ArrayList()
    Dim volList As New ArrayList()
    ''' <summary>
    ''' Every loader except download stores the close here as well; download stores the seventh CSV
    ''' column instead. countlist returns this list's length and closelst() uses it as an index into
    ''' closeList, so the two lists must stay the same size.
    ''' </summary>
    Dim endList As New ArrayList()

    ''' <summary>
    ''' Reads the newest bars of a symbol from a local directory, leaving the newest offset bars
    ''' unread. Returns 200 if more than 100 bars were read, 0 if fewer or the symbol is missing; an
    ''' exception is swallowed and the result is Nothing, with the lists partly filled.
    ''' </summary>
    Public Function scandata(stock As String, realdir As String, Optional offset As Integer = 0)
        Dim r As New TradingTools.MetaLib
        Try
            dateList.Clear()
            openList.Clear()
            highList.Clear()
            lowList.Clear()
            closeList.Clear()
            volList.Clear()
            endList.Clear()

            r.OpenDirectory(realdir, FileAccess.Read)

            If Not r.OpenSecuritySymbol(stock) Then
                r.CloseDirectory()
                Return 0
            End If
            r.SeekForLastRecord()
            ' After SeekForLastRecord, the negative argument asks for 200 + offset records before
            ' the end, so with offset 5 about 205 records remain and the loop below reads 200 of
            ' them.
            r.Seek(-200 - offset)
            ' Stops while offset records are still unread, which drops the newest offset bars.
            Do While r.PriceRecordsLeft > offset
                Dim pr As TradingTools.PriceRecord = r.ReadPriceRecord
                Dim dd As String = pr.Date.MLDate
                ' MLDate is an eight-digit year-month-day string; slicing and joining with "-"
                ' turns "12345678" into "1234-56-78", the form the rest of the module parses back
                ' into DateTime.
                Dim clist() As String = {dd.Substring(0, 4), dd.Substring(4, 2), dd.Substring(6, 2)}
                Dim date2 As String = Join(clist, "-")
                dateList.Add(date2)
                openList.Add(pr.Open)
                closeList.Add(pr.Close)
                highList.Add(pr.High)
                lowList.Add(pr.Low)
                endList.Add(pr.Close)
                volList.Add(pr.Volume)

            Loop

            r.CloseDirectory()
            If closeList.Count > 100 Then Return 200
            Return 0
        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Loads every end-of-day bar first and then every bar from realdir, appending both to the same
    ''' lists in that order; overlapping dates are neither merged nor removed. Returns 200 if more
    ''' than 85 bars were read in total, otherwise 0.
    ''' </summary>
    Public Function scanfulldata(stock As String, eoddir As String, realdir As String)
        Dim r As New TradingTools.MetaLib
        Try
            dateList.Clear()
            openList.Clear()
            highList.Clear()
            lowList.Clear()
            closeList.Clear()
            volList.Clear()
            endList.Clear()

            'open eod first
            r.OpenDirectory(eoddir, FileAccess.Read)

            If Not r.OpenSecuritySymbol(stock) Then
                r.CloseDirectory()
                Return 0
            End If
            ' Reads from the first record to the last, since no seek is made on this directory.
            Do While r.PriceRecordsLeft > 0
                Dim pr As TradingTools.PriceRecord = r.ReadPriceRecord
                Dim dd As String = pr.Date.MLDate
                Dim clist() As String = {dd.Substring(0, 4), dd.Substring(4, 2), dd.Substring(6, 2)}
                Dim date2 As String = Join(clist, "-")
                dateList.Add(date2)
                openList.Add(pr.Open)
                closeList.Add(pr.Close)
                highList.Add(pr.High)
                lowList.Add(pr.Low)
                endList.Add(pr.Close)
                volList.Add(pr.Volume)
            Loop
            r.CloseDirectory()

            'open real dir second
            r.OpenDirectory(realdir, FileAccess.Read)

            ' A symbol missing from realdir returns 0, although the end-of-day bars are already in
            ' the lists.
            If Not r.OpenSecuritySymbol(stock) Then
                r.CloseDirectory()
                Return 0
            End If
            Do While r.PriceRecordsLeft > 0
                Dim pr As TradingTools.PriceRecord = r.ReadPriceRecord
                Dim dd As String = pr.Date.MLDate
                Dim clist() As String = {dd.Substring(0, 4), dd.Substring(4, 2), dd.Substring(6, 2)}
                Dim date2 As String = Join(clist, "-")
                dateList.Add(date2)
                openList.Add(pr.Open)
                closeList.Add(pr.Close)
                highList.Add(pr.High)
                lowList.Add(pr.Low)
                endList.Add(pr.Close)
                volList.Add(pr.Volume)

            Loop

            r.CloseDirectory()
            If closeList.Count > 85 Then Return 200
            Return 0
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Fills only dateList, closeList and endList from one directory, keeping about
    ''' ichart.dailybars + 80 of the newest bars; opens, highs, lows and volumes keep whatever an
    ''' earlier load left. Returns 200 on any bar read, else 0.
    ''' </summary>
    Public Function fullscan(stock As String, dir As String)
        Dim r As New TradingTools.MetaLib
        Try
            dateList.Clear()
            closeList.Clear()
            endList.Clear()

            r.OpenDirectory(dir, FileAccess.Read)

            If Not r.OpenSecuritySymbol(stock) Then
                r.CloseDirectory()
                Return 0
            End If
            ' With 1000 records and dailybars at 300, barstart is 620 and the loop reads records
            ' from there to the end; when barstart is zero or negative no seek is made and every
            ' record is read.
            Dim barstart As Integer = r.PriceRecordsLeft - ichart.dailybars - 80
            If barstart > 0 Then
                r.Seek(barstart)
            End If
            Do While r.PriceRecordsLeft > 0
                Dim pr As TradingTools.PriceRecord = r.ReadPriceRecord
                Dim eot As String = pr.Date.MLDate
                Dim mlist() As String = {eot.Substring(0, 4), eot.Substring(4, 2), eot.Substring(6, 2)}
                Dim datestr As String = Join(mlist, "-")
                dateList.Add(datestr)
                closeList.Add(pr.Close)
                endList.Add(pr.Close)
            Loop
            r.CloseDirectory()
            If closeList.Count > 0 Then Return 200
            Return 0
        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Same as fullscan, except the number of bars kept is sized by ichart.intrabars.
    ''' </summary>
    Public Function metascan(stock As String, dir As String)
        Dim r As New TradingTools.MetaLib
        Try
            dateList.Clear()
            closeList.Clear()
            endList.Clear()

            r.OpenDirectory(dir, FileAccess.Read)

            If Not r.OpenSecuritySymbol(stock) Then
                r.CloseDirectory()
                Return 0
            End If
            ' With 500 records and intrabars at 200, barstart is 220; a smaller file is read
            ' whole.
            Dim barstart As Integer = r.PriceRecordsLeft - ichart.intrabars - 80
            If barstart > 0 Then
                r.Seek(barstart)
            End If
            Do While r.PriceRecordsLeft > 0
                Dim pr As TradingTools.PriceRecord = r.ReadPriceRecord
                Dim eot As String = pr.Date.MLDate
                Dim mlist() As String = {eot.Substring(0, 4), eot.Substring(4, 2), eot.Substring(6, 2)}
                Dim datestr As String = Join(mlist, "-")
                dateList.Add(datestr)
                closeList.Add(pr.Close)
                endList.Add(pr.Close)
            Loop
            r.CloseDirectory()
            If closeList.Count > 0 Then Return 200
            Return 0
        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Groups consecutive bars into blocks of period bars and replaces closeList and endList with
    ''' the last close and end value of each block. A final short block keeps the last bar. Traced
    ''' with 10 bars and period 3, the indices kept are 2, 5, 8 and 9, giving four entries.
    ''' </summary>
    Public Function scantime(period As Integer, Optional intra As Integer = 1)
        Dim dlist As New ArrayList
        Dim clist As New ArrayList
        Dim elist As New ArrayList
        Dim loc As Integer = 0
        Dim latest As Double = closelst(countlist() - 1)
        Try

            ' The loop runs while a full block still fits at loc; after the final shrink of period
            ' below, loc passes countlist() - period and the loop ends.
            Do Until loc > countlist() - period
                ' dexit is the index of the block's last bar; with period 0 it becomes -1, the
                ' read below throws, and the catch leaves both lists unchanged.
                Dim dexit As Integer = loc + (period - 1), found As New DateTime
                If dlist.Count > 0 And intra = 1 Then
                    Dim lastdate As DateTime = dlist(dlist.Count - 1)
                    found = dateList(dexit)
                    If found.ToOADate > lastdate.ToOADate Then
                        Dim x As Integer = 0
                        Do While found.ToOADate > lastdate.ToOADate
                            x += 1
                            found = dateList(dexit - x)
                        Loop
                        loc -= x - 1
                        dexit = loc + (period - 1)
                    End If
                End If
                ' The grouped values are built in local lists first, so an exception part way
                ' through leaves closeList and endList untouched.
                clist.Add(closeList(dexit))
                elist.Add(endList(dexit))
                loc += period
                ' When the next block would run past the end, period shrinks to the number of bars
                ' left; with 10 bars and loc at 9, period becomes 1 and bar 9 forms the last
                ' block.
                If loc > countlist() - period Then
                    If countlist() - loc > 0 Then
                        period = countlist() - loc
                    End If
                End If
            Loop
            ' Cleared only after grouping has finished, because the loop reads from these lists.
            closeList.Clear()
            endList.Clear()
            ' closeList and endList are rebuilt from the grouped closes and end values, so
            ' countlist reports the grouped count while dates, opens, highs, lows and volumes keep
            ' one entry per bar.
            closeList.AddRange(clist)
            endList.AddRange(elist)
        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Downloads daily CSV bars covering 120 + emax - 1 days up to today into all seven lists, then
    ''' drops a bad final row through checkduplicate. Returns the HTTP status, changed to 500 when
    ''' fewer than 100 bars remain; an exception closes the response and returns Nothing.
    ''' </summary>
    Public Function download(stock As String, emax As Integer)
        Dim x1 As StreamReader
        Dim wrequest As WebRequest
        Dim wresponse As HttpWebResponse
        Dim mydate As DateTime = DateTime.Today
        ' Despite its name, yesterday holds today's OADate.
        Dim yesterday As Double = mydate.ToOADate
        Dim year As Integer
        Dim day As Integer
        Dim ystart As Integer, mstart As Integer, dstart As Integer
        Dim mend As Integer, dend As Integer
        Dim datefinish As DateTime
        Dim statcode As Integer = 0

        year = mydate.Year
        day = mydate.DayOfYear

        ' Counts back in whole days on the OADate scale; with emax 30 the start is 149 days before
        ' today.
        datefinish = DateTime.FromOADate(yesterday - (120 + emax - 1))
        ystart = datefinish.Year
        ' Start and end months are sent as Month - 1, so a date in March is sent as 2.
        mstart = datefinish.Month - 1
        dstart = datefinish.Day
        year = mydate.Year
        mend = mydate.Month - 1
        dend = mydate.Day
        dateList.Clear()
        openList.Clear()
        highList.Clear()
        lowList.Clear()
        closeList.Clear()
        volList.Clear()
        endList.Clear()

        Try
            ' An "&" in the symbol is escaped so that it is not read as a query separator; it is
            ' put back after the URL is built.
            stock = stock.Replace("&", "%26")
            wrequest = System.Net.WebRequest.Create("http://ichart.finance.yahoo.com/table.csv?d=" & mend & "&e=" & dend & "&f=" & year & _
                "&g=d&a=" & mstart & "&b=" & dstart & "&c=" & ystart & "&ignore=.csv&s=" & stock)
            stock = stock.Replace("%26", "&")
            wrequest.Proxy = Nothing
            wrequest.Timeout = 15000
            wresponse = CType(wrequest.GetResponse, HttpWebResponse)
            If Not wresponse Is Nothing Then
                statcode = wresponse.StatusCode
            End If

            If statcode = 200 Then
                x1 = New StreamReader(wresponse.GetResponseStream)
                Dim line As String
                line = x1.ReadLine
                ' The first line read is the CSV header and is discarded; this line takes the
                ' first data row.
                line = x1.ReadLine
                Do Until line Is Nothing
                    ' Columns are taken by position: date, open, high, low, close, volume, then a
                    ' seventh column stored in endList. A row with fewer than seven fields throws,
                    ' and the catch returns Nothing.
                    Dim y() As String = line.Split(",")
                    Dim d1 As String = y(0).Replace("""", "")
                    dateList.Add(d1)
                    openList.Add(y(1))
                    highList.Add(y(2))
                    lowList.Add(y(3))
                    closeList.Add(y(4))
                    volList.Add(y(5))
                    endList.Add(y(6))
                    line = x1.ReadLine
                Loop

                ' Reversing every list by the same amount keeps the rows aligned and flips the
                ' file's order, since the rest of the module treats the last index as the newest
                ' bar.
                dateList.Reverse()
                openList.Reverse()
                highList.Reverse()
                lowList.Reverse()
                closeList.Reverse()
                volList.Reverse()
                endList.Reverse()
                ' Runs after the reversal, because checkduplicate inspects the last two entries.
                checkduplicate()


                If closeList.Count < 100 Then statcode = 500
            End If
            wrequest.Abort()
            Return statcode

        Catch ex As Exception
            If wresponse IsNot Nothing Then wresponse.Close()
        End Try

    End Function

    ''' <summary>
    ''' Fetches about 140 days of daily bars as JSON and keeps only the closes, in closeList and
    ''' endList; dates, opens, highs, lows and volumes stay empty after the clear above. Returns the
    ''' HTTP status, or 500 when fewer than 100 closes were found.
    ''' </summary>
    Public Function scanfast(stock As String)
        Dim x1 As StreamReader
        Dim wrequest As HttpWebRequest
        Dim wresponse As HttpWebResponse
        Dim mydate As DateTime = DateTime.Today
        Dim yesterday As Double = mydate.ToOADate
        Dim year As Integer
        Dim prevyear As Integer
        Dim day As Integer
        Dim prevday As Integer
        Dim prevmonth As Integer
        Dim month As Integer
        Dim statcode As Integer = 0
        Dim datelwr As New DateTime
        Dim dlower
        Dim dupper
        Dim stockarray As String = ""


        datelwr = DateTime.FromOADate(yesterday - 140)
        prevyear = datelwr.Year
        prevmonth = datelwr.Month
        prevday = datelwr.Day

        year = mydate.Year
        month = mydate.Month
        day = mydate.Day
        ' The window runs from 01:00 on the start day to 22:00 today, converted to Unix timestamps
        ' by ichart; the string hour arguments are converted to Integer by Visual Basic.
        dlower = ichart.DateTimeToUnixTimestamp(New DateTime(prevyear, prevmonth, prevday, "01", "00", "00").ToString)
        dupper = ichart.DateTimeToUnixTimestamp(New DateTime(year, month, day, "22", "00", "00").ToString)

        dateList.Clear()
        openList.Clear()
        highList.Clear()
        lowList.Clear()
        closeList.Clear()
        volList.Clear()
        endList.Clear()
        Try
            ' The first endpoint is tried once; if GetResponse throws, the request is aborted and
            ' a second chart endpoint is tried with the same window, whose failure reaches the
            ' outer catch.
            wrequest = System.Net.WebRequest.Create("https://l1-query.finance.yahoo.com/v7/finance/chart/" & stock & "?period2=" & dupper & "&period1=" & dlower & "&interval=1d&indicators=quote&includeTimestamps=true&includePrePost=true&events=div%7Csplit%7Cearn&corsDomain=finance.yahoo.com")
            wrequest.CookieContainer = ichart.cookiejar
            wrequest.UserAgent = "Mozilla/5.0 (Windows NT 5.1; rv:2.0.1) Gecko/20100101 Firefox/4.0.1"
            wrequest.Accept = "*/*"
            wrequest.Referer = ("https://finance.yahoo.com/chart/" & stock & "?ltr=1")
            wrequest.Proxy = Nothing
            wrequest.Timeout = 20000
            Try
                wresponse = CType(wrequest.GetResponse, HttpWebResponse)
            Catch ex As Exception
                wrequest.Abort()
                wrequest = System.Net.WebRequest.Create("https://query2.finance.yahoo.com/v8/finance/chart/" & stock & "?formatted=true&crumb=CRUMB_PLACEHOLDER_1&lang=en-US&region=US&period1=" _
                                                        & dlower & "&period2=" & dupper & "&interval=1d&events=div%7Csplit&corsDomain=finance.yahoo.com")
                wrequest.CookieContainer = ichart.cookiejar
                wrequest.UserAgent = "Mozilla/5.0 (Windows NT 5.1; rv:2.0.1) Gecko/20100101 Firefox/4.0.1"
                wrequest.Accept = "*/*"
                wrequest.Referer = ("https://finance.yahoo.com/chart/" & stock & "?ltr=1")
                wrequest.Proxy = Nothing
                wrequest.Timeout = 20000
                wresponse = CType(wrequest.GetResponse, HttpWebResponse)

            End Try
            If Not wresponse Is Nothing Then
                statcode = wresponse.StatusCode
            End If

            If statcode = 200 Then
                x1 = New StreamReader(wresponse.GetResponseStream)
                Dim line As String
                line = x1.ReadLine
                Do Until line Is Nothing
                    stockarray += line
                    line = x1.ReadLine
                Loop

                ' Newtonsoft wraps the JSON under a root element named result and turns each JSON
                ' array item into a repeated element of the same name, so every close value
                ' becomes its own close element.
                Dim doc As Xml.XmlDocument = Newtonsoft.Json.JsonConvert.DeserializeXmlNode(stockarray, "result")
                Dim nodeList As XmlNodeList = doc.GetElementsByTagName("close")
                For Each node As XmlNode In nodeList
                    ' Empty close elements (null values) are skipped rather than filled, so a gap
                    ' shortens the list instead of holding a place.
                    If node.InnerText <> "" Then
                        closeList.Add(node.InnerText)
                        endList.Add(node.InnerText)
                    End If
                Next


            End If
            wrequest.Abort()
            ' This check sits outside the status test, so a non-200 reply also ends as 500.
            If closeList.Count < 100 Then statcode = 500
            Return statcode
        Catch ex As Exception
            If wresponse IsNot Nothing Then wresponse.Close()
        End Try
    End Function
    ''' <summary>
    ''' Appends one quote row for the symbol unless the newest stored bar is already dated today,
    ''' then lets checkduplicate drop it if it repeats an earlier date or has zero volume. On empty
    ''' lists the first index throws and the catch leaves everything unchanged.
    ''' </summary>
    Public Function latestdownload(stock As String)
        Dim x1 As StreamReader
        Dim wrequest As WebRequest
        Dim wresponse As HttpWebResponse
        Dim mydate As DateTime = DateTime.Today
        Dim yesterday As Double = mydate.ToOADate
        Dim lastdate As DateTime
        Try
            ' The stored "yyyy-mm-dd" string is converted to DateTime by Visual Basic on
            ' assignment.
            lastdate = dateList(closeList.Count - 1)
            If lastdate.ToOADate <> yesterday Then
                stock = stock.Replace("&", "%26")
                wrequest = System.Net.WebRequest.Create("http://finance.yahoo.com/d/quotes.csv?s=" & stock & "&f=d1ohgl1vl1")
                stock = stock.Replace("%26", "&")
                wrequest.Proxy = Nothing
                wrequest.Timeout = 15000
                wresponse = CType(wrequest.GetResponse, HttpWebResponse)
                x1 = New StreamReader(wresponse.GetResponseStream)
                Dim line As String = x1.ReadLine
                Dim y() As String = line.Split(",")
                Dim d1 As String = y(0).Replace("""", "")
                Dim p() As String = d1.Split("/")
                ' The quote date arrives as month/day/year and is reordered to year-month-day; the
                ' parts are copied as received, with no zero padding added.
                Dim newdate As String = p(2) & "-" & p(0) & "-" & p(1)
                ' A row is added only when its close field converts to a number above zero; the
                ' string is compared through late-bound conversion.
                If y(4) > 0 Then
                    dateList.Add(newdate)
                    openList.Add(y(1))
                    highList.Add(y(2))
                    lowList.Add(y(3))
                    closeList.Add(y(4))
                    volList.Add(y(5))
                    endList.Add(y(6))
                End If

                wrequest.Abort()
                checkduplicate()

            End If
        Catch ex As Exception
            If wresponse IsNot Nothing Then wresponse.Close()
        End Try
    End Function

    ''' <summary>
    ''' Removes the newest bar from all seven lists when its date is not later than the previous
    ''' bar's, and then removes the newest remaining bar if its volume is zero, so at most two bars
    ''' go per call. With fewer than two bars an index throws and nothing changes.
    ''' </summary>
    Public Function checkduplicate()
        Try
            Dim lastdate As DateTime = dateList(closeList.Count - 1)
            Dim prevdate As DateTime = dateList(closeList.Count - 2)
            ' A last bar dated the same day as or earlier than the one before it is treated as a
            ' repeat.
            If lastdate.ToOADate <= prevdate.ToOADate Then
                dateList.RemoveAt(closeList.Count - 1)
                openList.RemoveAt(closeList.Count - 1)
                highList.RemoveAt(closeList.Count - 1)
                lowList.RemoveAt(closeList.Count - 1)
                volList.RemoveAt(closeList.Count - 1)
                endList.RemoveAt(closeList.Count - 1)
                ' closeList is removed last in each block because its Count gives the index used
                ' for the other six lists; removing it earlier would shift that index by one.
                closeList.RemoveAt(closeList.Count - 1)
            End If
            If volList(closeList.Count - 1) = 0 Then
                dateList.RemoveAt(closeList.Count - 1)
                openList.RemoveAt(closeList.Count - 1)
                highList.RemoveAt(closeList.Count - 1)
                lowList.RemoveAt(closeList.Count - 1)
                volList.RemoveAt(closeList.Count - 1)
                endList.RemoveAt(closeList.Count - 1)
                closeList.RemoveAt(closeList.Count - 1)
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Returns n closes starting at index m; a range outside the list makes GetRange throw and the
    ''' result is Nothing.
    ''' </summary>
    Public Function closelists(m As Integer, n As Integer)
        Try
            Return closeList.GetRange(m, n)
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Returns close n, or Nothing for an index outside the list.
    ''' </summary>
    Public Function closelst(n As Integer)
        Try
            Return closeList.Item(n)
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Counts endList, so after scantime this is the number of grouped closes, not of bars.
    ''' </summary>
    Public Function countlist()
        Dim cnt As Integer = endList.Count

        Try
            Return cnt
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Formats the newest date as month/day/year without padding; on empty lists the catch returns
    ''' today's date as a Date value rather than a string.
    ''' </summary>
    Public Function datelst()

        Try
            Dim x As DateTime = dateList(dateList.Count - 1)
            Return x.Month & "/" & x.Day & "/" & x.Year
        Catch ex As Exception
            Return Date.Now.Date
        End Try
    End Function
    ''' <summary>
    ''' Reads closeList at endList's last index, which assumes both lists have the same length.
    ''' </summary>
    Public Function closelst()
        Try
            Return closeList.Item(endList.Count - 1)
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Not touched by scantime, so after grouping this is still the low of the newest single bar.
    ''' </summary>
    Public Function lowlst()
        Try
            Return lowList.Item(lowList.Count - 1)
        Catch ex As Exception

        End Try
    End Function
    Public Function openlst()
        Try
            Return openList.Item(openList.Count - 1)
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Returns 2 straight away for a symbol that contains ".NS" or ".BO" at any position from index
    ''' 1 on, for example "ABC.NS"; otherwise returns 1 when the newest bar is not dated today and 2
    ''' when it is. Empty lists make the lookup throw, and the result is Nothing.
    ''' </summary>
    Public Function checkdate(stock As String)

        Dim lastdate As DateTime
        Dim mydate As DateTime = DateTime.Today
        Dim yesterday As Double = mydate.ToOADate
        Try
            Dim matchNS As Regex = New Regex("\.NS")
            Dim matchBO As Regex = New Regex("\.BO")
            ' The search starts at index 1, so a suffix at the very start of the string is not
            ' matched.
            Dim NSmatch As Match = matchNS.Match(stock, 1)
            Dim BOmatch As Match = matchBO.Match(stock, 1)


            If NSmatch.Success = True Or BOmatch.Success = True Then
                Return 2
            End If

            lastdate = dateList(closeList.Count - 1)
            If lastdate.ToOADate <> yesterday Then
                Return 1
            End If
            Return 2
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Returns 0 when the last three volumes add up to zero and 1 otherwise; fewer than three bars
    ''' throws and gives Nothing. After YahooPartner, which stores 0 for every volume, this always
    ''' returns 0.
    ''' </summary>
    Public Function Volumecheck()
        Try
            Dim vchk = volList(closeList.Count - 1) + volList(closeList.Count - 2) + volList(closeList.Count - 3)
            If vchk = 0 Then
                Return 0
            Else
                Return 1
            End If
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Fetches bars for a range and interval from a spark endpoint, with one retry on a second host
    ''' if the first request throws, and fills all seven lists. Gaps in closes are filled as
    ''' commented below, volumes are always 0, and fewer than 100 closes turns the status into 500.
    ''' </summary>
    Public Function YahooPartner(stock As String, period As String, Optional interval As String = "1d", Optional indicators As String = "quote")
        Dim wrequest As HttpWebRequest
        Dim wresponse As HttpWebResponse
        Dim stockarray As String = ""
        Dim x1 As StreamReader
        Dim statcode As Integer = 0
        Try
            dateList.Clear()
            openList.Clear()
            highList.Clear()
            lowList.Clear()
            closeList.Clear()
            volList.Clear()
            endList.Clear()
            wrequest = System.Net.WebRequest.Create("https://partner-query.finance.yahoo.com/v7/finance/spark?symbols=" & stock & "&range=" & period & "&interval=" & interval & "&indicators=" & indicators & "&includeTimestamps=false&includePrePost=false&corsDomain=finance.yahoo.com")
            wrequest.CookieContainer = ichart.cookiejar
            wrequest.UserAgent = "Mozilla/5.0 (Windows NT 5.1; rv:2.0.1) Gecko/20100101 Firefox/4.0.1"
            wrequest.Accept = "*/*"
            wrequest.Referer = "https://finance.yahoo.com/quote/" & stock & "/history?p=" & stock
            wrequest.Proxy = Nothing
            wrequest.Timeout = 20000
            Try
                wresponse = CType(wrequest.GetResponse, HttpWebResponse)
            Catch ex As Exception
                wrequest.Abort()
                wrequest = System.Net.WebRequest.Create("https://query1.finance.yahoo.com/v7/finance/spark?symbols=" & stock & "&range=" & period & "&interval=" & interval & "&indicators=" & indicators & "&includeTimestamps=false&includePrePost=false&corsDomain=finance.yahoo.com&.tsrc=finance")
                wrequest.CookieContainer = ichart.cookiejar
                wrequest.UserAgent = "Mozilla/5.0 (Windows NT 5.1; rv:2.0.1) Gecko/20100101 Firefox/4.0.1"
                wrequest.Accept = "*/*"
                wrequest.Referer = "https://finance.yahoo.com/trending-tickers"
                wrequest.Proxy = Nothing
                wrequest.Timeout = 20000
                wresponse = CType(wrequest.GetResponse, HttpWebResponse)
            End Try
            If Not wresponse Is Nothing Then
                statcode = wresponse.StatusCode
            End If

            If statcode = 200 Then
                x1 = New StreamReader(wresponse.GetResponseStream)
                Dim line As String
                line = x1.ReadLine
                Do Until line Is Nothing
                    stockarray += line
                    line = x1.ReadLine
                Loop

                ' If no close in the reply is numeric, the gap fill's First call throws on the
                ' first gap, and the catch counts it in badresults and returns Nothing.
                Dim doc As Xml.XmlDocument = Newtonsoft.Json.JsonConvert.DeserializeXmlNode(stockarray, "result")
                Dim nodelist1 As XmlNodeList = doc.GetElementsByTagName("close")
                For Each node As XmlNode In nodelist1
                    If IsNumeric(node.InnerText) Then
                        closeList.Add(node.InnerText)
                        endList.Add(node.InnerText)
                    Else
                        ' A gap repeats the previous close. A gap in the very first close takes
                        ' the first close that follows.
                        closeList.Add(If(closeList.Count > 0, closeList(closeList.Count - 1), nodelist1.Cast(Of XmlNode).First(Function(n) IsNumeric(n.InnerText)).InnerText))
                        endList.Add(closeList(closeList.Count - 1))

                    End If
                Next
                ' Opens, highs and lows are read from the unadjusted series, while closes come
                ' from the close series.
                nodelist1 = doc.GetElementsByTagName("unadjopen")
                For Each node As XmlNode In nodelist1
                    If IsNumeric(node.InnerText) Then
                        openList.Add(node.InnerText)
                    Else
                        ' closeList is complete by now, so gaps in opens, highs and lows take the
                        ' same bar's close.
                        openList.Add(closeList(openList.Count))

                    End If
                Next
                nodelist1 = doc.GetElementsByTagName("unadjhigh")
                For Each node As XmlNode In nodelist1
                    If IsNumeric(node.InnerText) Then
                        highList.Add(node.InnerText)
                    Else
                        ' Indexing closeList by the current highList count picks the close of the
                        ' same bar, since one high has been added per bar so far.
                        highList.Add(closeList(highList.Count))

                    End If
                Next
                nodelist1 = doc.GetElementsByTagName("unadjlow")
                For Each node As XmlNode In nodelist1
                    If IsNumeric(node.InnerText) Then
                        lowList.Add(node.InnerText)
                    Else
                        lowList.Add(closeList(lowList.Count))
                    End If
                Next

                nodelist1 = doc.GetElementsByTagName("timestamp")
                For Each node As XmlNode In nodelist1
                    ' Timestamps are converted to local time and padded to "yyyy-mm-dd", so day 5
                    ' of month 3 gives "-03-05".
                    Dim mydate As DateTime = ichart.UnixTimestampToDateTime(node.InnerText).ToLocalTime
                    Dim mdate As String = mydate.Month
                    Dim ddate As String = mydate.Day
                    If mdate.Length = 1 Then mdate = mdate.Insert(0, "0")
                    If ddate.Length = 1 Then ddate = ddate.Insert(0, "0")
                    Dim mstr As String = mydate.Year & "-" & mdate & "-" & ddate
                    dateList.Add(mstr)
                    ' No volume is read from this reply; each bar gets 0, which checkduplicate
                    ' would treat as a zero-volume bar.
                    volList.Add(0)
                Next
            End If
            wrequest.Abort()
            If closeList.Count < 100 Then statcode = 500
            Return statcode
        Catch ex As Exception
            If wresponse IsNot Nothing Then wresponse.Close()
            badresults = badresults + 1
        End Try
    End Function
    ''' <summary>
    ''' Asks for one-minute closes over 3, 5 or 6 days, picked by Form13.scanperiod 0, 1 or 2, and
    ''' stores the first and last timestamps in datestart and dateend for YahooScan. Returns 200 on
    ''' success, 500 for a non-200 status and 501 on an exception.
    ''' </summary>
    Public Function dataends(stock As String)
        Dim wrequest As HttpWebRequest
        Dim wresponse As HttpWebResponse
        Dim stockarray As String = ""
        Dim x1 As StreamReader
        Dim statcode As Integer = 0
        Dim periodstr
        Dim timestampList As New ArrayList
        Try
            ' Both bounds are reset first, so a failed call leaves them at 0 rather than at a
            ' previous symbol's values.
            datestart = 0
            dateend = 0
            ' Any other scanperiod leaves periodstr unset, and it is then sent as an empty range.
            If My.Forms.Form13.scanperiod = 0 Then
                periodstr = "3d"
            ElseIf My.Forms.Form13.scanperiod = 1 Then
                periodstr = "5d"
            ElseIf My.Forms.Form13.scanperiod = 2 Then
                periodstr = "6d"
            End If
            wrequest = WebRequest.Create("https://partner-query.finance.yahoo.com/v7/finance/spark?symbols=" & stock & "&range=" & periodstr & _
                   "&interval=1m&indicators=close&includeTimestamps=false&includePrePost=false&corsDomain=finance.yahoo.com")
            wrequest.CookieContainer = ichart.cookiejar
            wrequest.UserAgent = "Mozilla/5.0 (Windows NT 5.1; rv:2.0.1) Gecko/20100101 Firefox/4.0.1"
            wrequest.Accept = "*/*"
            wrequest.Referer = "https://finance.yahoo.com/quote/" & stock & "/history?p=" & stock
            wrequest.Proxy = Nothing
            wrequest.Timeout = 20000
            wresponse = CType(wrequest.GetResponse, HttpWebResponse)

            If Not wresponse Is Nothing Then
                statcode = wresponse.StatusCode
            End If

            If statcode = 200 Then
                x1 = New StreamReader(wresponse.GetResponseStream)
                Dim line As String
                line = x1.ReadLine
                Do Until line Is Nothing
                    stockarray += line
                    line = x1.ReadLine
                Loop

                Dim doc As Xml.XmlDocument = Newtonsoft.Json.JsonConvert.DeserializeXmlNode(stockarray, "result")
                Dim nodelist1 As XmlNodeList = doc.GetElementsByTagName("timestamp")
                For Each node As XmlNode In nodelist1
                    timestampList.Add(node.InnerText)
                Next
                ' An empty timestamp list throws here, which makes the call return 501 with
                ' datestart and dateend still 0.
                datestart = timestampList(0)
                ' 300 seconds past the last timestamp, so the window set for YahooScan runs five
                ' minutes beyond the last bar.
                dateend = timestampList(timestampList.Count - 1) + 300

            Else
                statcode = 500
            End If

            Return statcode
        Catch ex As Exception
            If wresponse IsNot Nothing Then wresponse.Close()
            Return 501
        End Try
    End Function
    ''' <summary>
    ''' Fetches minute bars between datestart and dateend, so dataends must run first, and replaces
    ''' only closeList and endList. Returns 200, 500 when the status is not 200 or fewer than 10
    ''' closes arrive, or 501 on an exception.
    ''' </summary>
    Public Function YahooScan(stock As String, Optional interval As Integer = 1)
        Dim wrequest As HttpWebRequest
        Dim wresponse As HttpWebResponse
        Dim stockarray As String = ""
        Dim x1 As StreamReader
        Dim statcode As Integer = 0
        Dim dstart = datestart
        Dim dend = dateend
        closeList.Clear()
        endList.Clear()

        Try
            ' interval is sent with an "m" suffix, so 5 asks for five-minute bars.
            wrequest = WebRequest.Create("https://query2.finance.yahoo.com/v8/finance/chart/" & stock & "?formatted=true&crumb=CRUMB_PLACEHOLDER_1&lang=en-US&region=US&period1=" & dstart & "&period2=" _
                                         & dend & "&interval=" & interval & "m&events=div%7Csplit&corsDomain=finance.yahoo.com")
            wrequest.CookieContainer = ichart.cookiejar
            wrequest.UserAgent = "Mozilla/5.0 (Windows NT 5.1; rv:2.0.1) Gecko/20100101 Firefox/4.0.1"
            wrequest.Accept = "*/*"
            wrequest.Referer = ("https://finance.yahoo.com/chart/" & stock & "?ltr=1")
            wrequest.Proxy = Nothing
            wrequest.Timeout = 20000
            Try
                wresponse = CType(wrequest.GetResponse, HttpWebResponse)
            Catch ex As Exception
                wrequest.Abort()
                ' The retry differs from the first request only in its crumb value; its failure
                ' reaches the outer catch.
                wrequest = System.Net.WebRequest.Create("https://query2.finance.yahoo.com/v8/finance/chart/" & stock & "?formatted=true&crumb=CRUMB_PLACEHOLDER_2&lang=en-US&region=US&period1=" _
                                                        & dstart & "&period2=" & dend & "&interval=" & interval & "m&events=div%7Csplit&corsDomain=finance.yahoo.com")
                wrequest.CookieContainer = ichart.cookiejar
                wrequest.UserAgent = "Mozilla/5.0 (Windows NT 5.1; rv:2.0.1) Gecko/20100101 Firefox/4.0.1"
                wrequest.Accept = "*/*"
                wrequest.Referer = ("https://finance.yahoo.com/chart/" & stock & "?ltr=1")
                wrequest.Proxy = Nothing
                wrequest.Timeout = 20000
                wresponse = CType(wrequest.GetResponse, HttpWebResponse)
            End Try
            If Not wresponse Is Nothing Then
                statcode = wresponse.StatusCode
            End If

            If statcode = 200 Then
                x1 = New StreamReader(wresponse.GetResponseStream)
                Dim line As String
                line = x1.ReadLine
                Do Until line Is Nothing
                    stockarray += line
                    line = x1.ReadLine
                Loop

                Dim doc As Xml.XmlDocument = Newtonsoft.Json.JsonConvert.DeserializeXmlNode(stockarray, "result")
                Dim nodeList As XmlNodeList = doc.GetElementsByTagName("close")
                For Each node As XmlNode In nodeList
                    If IsNumeric(node.InnerText) Then
                        closeList.Add(node.InnerText)
                        endList.Add(node.InnerText)
                    Else
                        ' Non-numeric closes are filled the same way as in YahooPartner: the
                        ' previous close, or the first numeric close when the gap is at the start.
                        closeList.Add(If(closeList.Count > 0, closeList(closeList.Count - 1), nodeList.Cast(Of XmlNode).First(Function(n) IsNumeric(n.InnerText)).InnerText))
                        endList.Add(closeList(closeList.Count - 1))
                    End If
                Next
            Else
                statcode = 500
            End If
            wrequest.Abort()
            ' The threshold here is 10 closes, against 100 for the daily loaders.
            If closeList.Count < 10 Then statcode = 500
            Return statcode
        Catch ex As Exception
            If wresponse IsNot Nothing Then wresponse.Close()
            Return 501
        End Try
    End Function

End Module
