' Replacement for the outside servers of LorveRio: a stand-in, on 127.0.0.1 only, for Yahoo's finance hosts
' (query1, query2, l1-query and partner-query.finance.yahoo.com, finance.yahoo.com/d/quotes.csv,
' ichart.finance.yahoo.com/table.csv), the RSS news feed and the licence server (www.vendor.example/cgi-bin/verify.cgi).
' The program sends those hosts' requests here, unchanged, when settings.xml has <dataserver> (src/DataServerSetting.vb).
' Every answer is computed from the request and the files in data/:
'   symbols.csv          the symbols held: name, exchange, type, currency, stock list, UTC offset (s), session open/close
'   daily/<symbol>.csv   about three years and two months (785 trading days) of daily bars: Date,Open,High,Low,Close,Volume
'   minute/<symbol>.csv  one-minute bars (exchange time) of the last three days in daily/: Date,Time,Open,High,Low,Close,Volume;
'                        each of those days' daily bar sums its minutes up
'   fundamentals.csv     the stocks' fiscal years: year end, revenue, cost of revenue, selling/general/administrative,
'                        interest, income tax, shares, cash, debt, equity (millions) and dividend per share
'   news.txt             news items, tab-separated: UTC time, symbols, title, description
' All dates are moved forward by whole weeks so that the newest day falls within the last seven days (the fiscal year
' ends stay as they are).
' The licence path always refuses: it never reads the request's content and never sends what a pass needs.
' Start: mono DataServer.exe <port> [data folder]      (listens on http://127.0.0.1:<port>/)
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Module DataServer

    Class Bar
        Public T As Long        ' Unix time (UTC) of the bar's start
        Public Day As Date      ' trading day, exchange time
        Public O, H, L, C As Double
        Public V As Long
        Public Minute As TimeSpan ' exchange time of a one-minute bar
    End Class

    Class Sym
        Public Symbol, Name, Exchange, Type, Currency, List As String
        Public Offset As Integer
        Public SessionOpen As TimeSpan
        Public Daily As New List(Of Bar)
        Public Minute As New List(Of Bar)
        Public Years As New List(Of FiscalYear)

        Function Unix(day As Date, time As TimeSpan) As Long
            Return CLng((day.Add(time) - New Date(1970, 1, 1)).TotalSeconds) - Offset
        End Function
    End Class

    Class FiscalYear
        Public YearEnd As Date
        Public Revenue, Cost, Sga, Interest, Tax, Shares, Cash, Debt, Equity, Dividend As Double

        Function Net() As Double
            Return Revenue - Cost - Sga - Interest - Tax
        End Function
    End Class

    Class NewsItem
        Public Time As Date
        Public Symbols As String()
        Public Title, Description As String
    End Class

    Dim syms As New List(Of Sym)
    Dim news As New List(Of NewsItem)
    Dim inv As CultureInfo = CultureInfo.InvariantCulture

    Sub Main(args As String())
        If args.Length < 1 Then
            Console.Error.WriteLine("usage: DataServer.exe <port> [data folder]")
            Environment.Exit(2)
        End If
        Dim port As Integer = CInt(args(0))
        Load(If(args.Length > 1, args(1), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data")))
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        listener.Start()
        Console.WriteLine("DataServer listening on http://127.0.0.1:" & port & "/")
        Do
            ThreadPool.QueueUserWorkItem(AddressOf Answer, listener.GetContext())
        Loop
    End Sub

    Sub Load(folder As String)
        For Each line In File.ReadAllLines(Path.Combine(folder, "symbols.csv")).Skip(1)
            Dim f = line.Split(","c)
            Dim s As New Sym With {.Symbol = f(0), .Name = f(1), .Exchange = f(2), .Type = f(3), .Currency = f(4), .List = f(5),
                                   .Offset = CInt(f(6)), .SessionOpen = TimeSpan.Parse(f(7), inv)}
            For Each r In File.ReadAllLines(Path.Combine(folder, "daily", s.Symbol & ".csv")).Skip(1)
                Dim b = ParseBar(r)
                b.Day = Date.ParseExact(r.Split(","c)(0), "yyyy-MM-dd", inv)
                s.Daily.Add(b)
            Next
            For Each r In File.ReadAllLines(Path.Combine(folder, "minute", s.Symbol & ".csv")).Skip(1)
                Dim b = ParseBar(r, 2)
                b.Day = Date.ParseExact(r.Split(","c)(0), "yyyy-MM-dd", inv)
                b.Minute = TimeSpan.Parse(r.Split(","c)(1), inv)
                s.Minute.Add(b)
            Next
            syms.Add(s)
        Next
        For Each line In File.ReadAllLines(Path.Combine(folder, "fundamentals.csv")).Skip(1)
            Dim f = line.Split(","c)
            Dim v = f.Skip(2).Select(Function(x) Double.Parse(x, inv) * 1000000.0).ToArray
            Find(f(0)).Years.Add(New FiscalYear With {.YearEnd = Date.ParseExact(f(1), "yyyy-MM-dd", inv), .Revenue = v(0), .Cost = v(1), .Sga = v(2),
                                 .Interest = v(3), .Tax = v(4), .Shares = v(5), .Cash = v(6), .Debt = v(7), .Equity = v(8), .Dividend = Double.Parse(f(11), inv)})
        Next
        For Each line In File.ReadAllLines(Path.Combine(folder, "news.txt")).Skip(1)
            Dim f = line.Split(ControlChars.Tab)
            news.Add(New NewsItem With {.Time = Date.ParseExact(f(0), "yyyy-MM-dd HH:mm", inv), .Symbols = f(1).Split(","c), .Title = f(2), .Description = f(3)})
        Next

        ' Whole weeks keep the weekdays of the data.
        Dim newest As Date = syms.Max(Function(x) x.Daily.Last.Day)
        Dim shift As Integer = CInt(Math.Floor((Date.UtcNow.Date - newest).TotalDays / 7)) * 7
        For Each s In syms
            For Each b In s.Daily
                b.Day = b.Day.AddDays(shift)
                b.T = s.Unix(b.Day, s.SessionOpen)
            Next
            For Each b In s.Minute
                b.Day = b.Day.AddDays(shift)
                b.T = s.Unix(b.Day, b.Minute)
            Next
        Next
        For Each n In news
            n.Time = n.Time.AddDays(shift)
        Next
    End Sub

    ' Open, high, low, close and volume from the fields that start at field first.
    Function ParseBar(line As String, Optional first As Integer = 1) As Bar
        Dim f = line.Split(","c).Skip(first).ToArray
        Return New Bar With {.O = Double.Parse(f(0), inv), .H = Double.Parse(f(1), inv), .L = Double.Parse(f(2), inv),
                             .C = Double.Parse(f(3), inv), .V = Long.Parse(f(4), inv)}
    End Function

    Function Find(symbol As String) As Sym
        Return syms.FirstOrDefault(Function(x) String.Equals(x.Symbol, symbol, StringComparison.OrdinalIgnoreCase))
    End Function

    Function Words(text As String) As String()
        Return If(text, "").Split({","c, " "c, "+"c}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    Sub Answer(state As Object)
        Dim ctx As HttpListenerContext = state
        Dim req = ctx.Request
        Dim q = req.QueryString
        Dim status As Integer = 200
        Dim type As String = "application/json"
        Dim body As String
        Try
            Dim p As String = Uri.UnescapeDataString(req.Url.AbsolutePath)
            Dim parts = p.Split("/"c)
            If p.EndsWith("/cgi-bin/verify.cgi") Then
                type = "text/plain"
                body = Refusal(req)
            ElseIf p.IndexOf("rss", StringComparison.OrdinalIgnoreCase) >= 0 Then
                type = "application/rss+xml"
                body = Rss(q("s"), req.Url.GetLeftPart(UriPartial.Authority))
            ElseIf p.StartsWith("/news/") Then
                type = "text/html"
                body = Article(parts(2))
            ElseIf p.StartsWith("/v8/finance/chart/") Or p.StartsWith("/v7/finance/chart/") Then
                body = Chart(parts(4), q)
            ElseIf p = "/v7/finance/spark" Then
                body = Spark(q)
            ElseIf p = "/v1/finance/search" Then
                body = Search(q)
            ElseIf p.StartsWith("/v10/finance/quoteSummary/") Then
                body = Summary(parts(4), q("modules"), status)
            ElseIf p.StartsWith("/v6/finance/recommendationsbysymbol/") Then
                body = Recommend(parts(4))
            ElseIf p = "/d/quotes.csv" Then
                type = "text/csv"
                body = Quotes(q)
            ElseIf p = "/table.csv" Then
                type = "text/csv"
                body = Table(q)
            Else
                body = Nothing
            End If
            If body Is Nothing Then
                status = 404
                type = "text/plain"
                body = "Not Found"
            End If
        Catch ex As Exception
            status = 400
            type = "text/plain"
            body = ex.Message
        End Try
        Try
            Dim bytes = Encoding.UTF8.GetBytes(body)
            ctx.Response.StatusCode = status
            ctx.Response.ContentType = type & "; charset=utf-8"
            ctx.Response.ContentLength64 = bytes.Length
            ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
            ctx.Response.Close()
        Catch ex As Exception
        End Try
    End Sub

    ' ---- licence -------------------------------------------------------------------------------------------

    ' verify.vb takes the first line of a 200 answer as its reply and splits it into key;value pairs. This line is
    ' that reply in the module's plain (test=1) form: cusstatus/compstatus 1 refuse a licence or registration, status 1
    ' refuses a trial, and the computer IDs that a pass must echo are never sent. In the other form (test=0) the line
    ' does not decode to any key at all, which the module also treats as a refusal.
    Function Refusal(req As HttpListenerRequest) As String
        Using r As New StreamReader(req.InputStream)
            r.ReadToEnd()
        End Using
        Return Convert.ToBase64String(Encoding.ASCII.GetBytes("sendback;The licence server stand-in refuses every licence, trial and registration check.;cusstatus;1;compstatus;1;status;1")) & vbCrLf
    End Function

    ' ---- bars ----------------------------------------------------------------------------------------------

    Function IntervalMinutes(interval As String) As Integer
        Dim m = Regex.Match(interval, "^(\d+)m$")
        If m.Success Then Return CInt(m.Groups(1).Value)
        If interval = "1h" Then Return 60
        Return 0
    End Function

    ' Bars of the interval, from range (e.g. 5d, 3mo, 2y, ytd, max) or from period1/period2 (Unix times).
    Function Bars(s As Sym, interval As String, range As String, period1 As String, period2 As String) As List(Of Bar)
        If interval = "" Then interval = "1d"
        Dim src = If(IntervalMinutes(interval) > 0, s.Minute, s.Daily)
        Dim sel As List(Of Bar)
        If period1 <> "" Or period2 <> "" Then
            Dim a As Long = If(period1 = "", Long.MinValue, CLng(period1))
            Dim b As Long = If(period2 = "", Long.MaxValue, CLng(period2))
            sel = src.Where(Function(x) x.T >= a And x.T <= b).ToList
        Else
            If range = "" Then range = "1mo"
            Dim last As Date = src.Last.Day
            Dim m = Regex.Match(range, "^([1-9]\d*)(d|wk|mo|y)$")
            Dim from As Date
            If range = "max" Then
                from = Date.MinValue
            ElseIf range = "ytd" Then
                from = New Date(last.Year, 1, 1)
            ElseIf Not m.Success Then
                Throw New ArgumentException("Invalid range " & range)
            Else
                Dim n = CInt(m.Groups(1).Value)
                Select Case m.Groups(2).Value
                    Case "d" : from = src.Select(Function(x) x.Day).Distinct.Reverse.Take(n).Min
                    Case "wk" : from = last.AddDays(1 - 7 * n)
                    Case "mo" : from = last.AddMonths(-n).AddDays(1)
                    Case "y" : from = last.AddYears(-n).AddDays(1)
                End Select
            End If
            sel = src.Where(Function(x) x.Day >= from).ToList
        End If
        Return Group(s, sel, interval)
    End Function

    ' Joins consecutive bars that share a key: open of the first, highest high, lowest low, close of the last, summed volume.
    Function Group(s As Sym, bars As List(Of Bar), interval As String) As List(Of Bar)
        Dim minutes = IntervalMinutes(interval)
        Dim keyOf As Func(Of Bar, Integer, String)
        Select Case interval
            Case "1m", "1d" : Return bars
            Case "5d" : keyOf = Function(b, i) CStr(i \ 5)
            Case "1wk" : keyOf = Function(b, i) b.Day.AddDays(-((CInt(b.Day.DayOfWeek) + 6) Mod 7)).ToString("yyyyMMdd")
            Case "1mo" : keyOf = Function(b, i) b.Day.ToString("yyyyMM")
            Case "3mo" : keyOf = Function(b, i) b.Day.Year & "Q" & (b.Day.Month - 1) \ 3
            Case Else
                If minutes = 0 Then Throw New ArgumentException("Invalid interval " & interval)
                keyOf = Function(b, i) b.Day.ToString("yyyyMMdd") & "/" & (b.T - s.Unix(b.Day, s.SessionOpen)) \ (60 * minutes)
        End Select
        Dim grouped As New List(Of Bar)
        Dim lastKey As String = Nothing
        For i = 0 To bars.Count - 1
            Dim b = bars(i)
            Dim k = keyOf(b, i)
            If k <> lastKey Then
                grouped.Add(New Bar With {.T = b.T, .Day = b.Day, .O = b.O, .H = b.H, .L = b.L, .C = b.C, .V = b.V})
                lastKey = k
            Else
                Dim g = grouped.Last
                g.H = Math.Max(g.H, b.H)
                g.L = Math.Min(g.L, b.L)
                g.C = b.C
                g.V += b.V
            End If
        Next
        Return grouped
    End Function

    ' ---- JSON (read by the program through JsonConvert.DeserializeXmlNode and GetElementsByTagName) -----------

    Function Meta(s As Sym, interval As String, range As String) As Object
        Dim d = s.Daily
        Return New With {.currency = s.Currency, .symbol = s.Symbol, .exchangeName = s.Exchange, .instrumentType = s.Type.ToUpperInvariant,
                         .gmtoffset = s.Offset, .regularMarketTime = d.Last.T, .regularMarketPrice = d.Last.C,
                         .previousClose = d(d.Count - 2).C, .dataGranularity = interval, .range = range}
    End Function

    Function Quote(bars As List(Of Bar)) As Object
        Return New With {.open = bars.Select(Function(b) b.O), .high = bars.Select(Function(b) b.H), .low = bars.Select(Function(b) b.L),
                         .close = bars.Select(Function(b) b.C), .volume = bars.Select(Function(b) b.V)}
    End Function

    Function Chart(symbol As String, q As Specialized.NameValueCollection) As String
        Dim s = Find(symbol)
        If s Is Nothing Then Return Nothing
        Dim bs = Bars(s, q("interval"), q("range"), q("period1"), q("period2"))
        Dim result = New With {.meta = Meta(s, q("interval"), q("range")), .timestamp = bs.Select(Function(b) b.T),
                               .indicators = New With {.quote = {Quote(bs)}}}
        Return JsonConvert.SerializeObject(New With {.chart = New With {.result = {result}, .[error] = CObj(Nothing)}})
    End Function

    ' indicators=close gives closes only; otherwise the quote plus the unadjusted open/high/low/close.
    Function Spark(q As Specialized.NameValueCollection) As String
        Dim results As New List(Of Object)
        For Each symbol In Words(q("symbols"))
            Dim s = Find(symbol)
            If s Is Nothing Then Continue For
            Dim bs = Bars(s, q("interval"), q("range"), "", "")
            Dim ind As Object
            If q("indicators") = "close" Then
                ind = New With {.quote = {New With {.close = bs.Select(Function(b) b.C)}}}
            Else
                ind = New With {.quote = {Quote(bs)}, .unadjquote = {New With {.unadjopen = bs.Select(Function(b) b.O),
                      .unadjhigh = bs.Select(Function(b) b.H), .unadjlow = bs.Select(Function(b) b.L), .unadjclose = bs.Select(Function(b) b.C)}}}
            End If
            results.Add(New With {.symbol = s.Symbol, .response = {New With {.meta = Meta(s, q("interval"), q("range")),
                                  .timestamp = bs.Select(Function(b) b.T), .indicators = ind}}})
        Next
        If results.Count = 0 Then Return Nothing
        Return JsonConvert.SerializeObject(New With {.spark = New With {.result = results, .[error] = CObj(Nothing)}})
    End Function

    ' Symbols or names that contain q, those starting with it first. Form2 reads each quote's children in order and
    ' adds a row when "symbol" changes, so "symbol" comes last.
    Function Search(q As Specialized.NameValueCollection) As String
        Dim text As String = If(q("q"), "").Trim
        Dim count As Integer = If(IsNumeric(q("quotesCount")), CInt(q("quotesCount")), 6)
        Dim found = syms.Where(Function(x) text <> "" AndAlso (x.Symbol.IndexOf(text, StringComparison.OrdinalIgnoreCase) >= 0 OrElse
                                                             x.Name.IndexOf(text, StringComparison.OrdinalIgnoreCase) >= 0)) _
                        .OrderBy(Function(x) If(x.Symbol.StartsWith(text, StringComparison.OrdinalIgnoreCase), 0, 1)).Take(count) _
                        .Select(Function(x) New With {.exchange = x.Exchange, .shortname = x.Name, .quoteType = x.Type.ToUpperInvariant,
                                                      .typeDisp = x.Type, .symbol = x.Symbol}).ToList
        Return JsonConvert.SerializeObject(New With {.count = found.Count, .quotes = found})
    End Function

    ' The other stocks of the same stock list, most correlated (daily returns) first.
    Function Recommend(symbol As String) As String
        Dim s = Find(symbol)
        If s Is Nothing Then Return Nothing
        Dim recs = syms.Where(Function(x) x IsNot s AndAlso x.List = s.List AndAlso x.Type <> "Index") _
                       .Select(Function(x) New With {.symbol = x.Symbol, .score = Math.Round(Correlation(s, x), 4)}) _
                       .OrderByDescending(Function(x) x.score).ToList
        Return JsonConvert.SerializeObject(New With {.finance = New With {.result = {New With {.symbol = s.Symbol, .recommendedSymbols = recs}},
                                                                          .[error] = CObj(Nothing)}})
    End Function

    ' With slope, the beta of a's daily returns on b's instead.
    Function Correlation(a As Sym, b As Sym, Optional slope As Boolean = False) As Double
        Dim other = b.Daily.ToDictionary(Function(x) x.Day, Function(x) x.C)
        Dim xs As New List(Of Double), ys As New List(Of Double)
        For i = 1 To a.Daily.Count - 1
            Dim d0 = a.Daily(i - 1), d1 = a.Daily(i)
            If other.ContainsKey(d0.Day) And other.ContainsKey(d1.Day) Then
                xs.Add(Math.Log(d1.C / d0.C))
                ys.Add(Math.Log(other(d1.Day) / other(d0.Day)))
            End If
        Next
        If xs.Count < 2 Then Return 0
        Dim mx = xs.Average, my = ys.Average
        Dim sxy = 0.0, sxx = 0.0, syy = 0.0
        For i = 0 To xs.Count - 1
            sxy += (xs(i) - mx) * (ys(i) - my)
            sxx += (xs(i) - mx) ^ 2
            syy += (ys(i) - my) ^ 2
        Next
        Return If(sxx = 0 Or syy = 0, 0, If(slope, sxy / syy, sxy / Math.Sqrt(sxx * syy)))
    End Function

    ' ---- quote summary (fundamentals) -----------------------------------------------------------------------

    ' A value as the service gives it with formatted=true: raw and its text, kind n (#,##0.00), b (big: k, M, B, T),
    ' % (raw is a fraction) or d (raw is a Unix time).
    Function Value(raw As Double, Optional kind As String = "n") As Object
        Dim text As String
        Select Case kind
            Case "%" : text = (raw * 100).ToString("0.00", inv) & "%"
            Case "d" : text = New Date(1970, 1, 1).AddSeconds(raw).ToString("yyyy-MM-dd", inv)
            Case "b"
                Dim i = 0
                While i < 4 AndAlso Math.Abs(raw) >= 1000.0 ^ (i + 1)
                    i += 1
                End While
                text = (raw / 1000.0 ^ i).ToString(If(i = 0, "0", "0.00"), inv) & {"", "k", "M", "B", "T"}(i)
            Case Else : text = raw.ToString("#,##0.00", inv)
        End Select
        Return New With {.raw = Math.Round(raw, 4), .fmt = text}
    End Function

    ' One year of incomeStatementHistory, endDate first; the profits follow from the file's revenue and costs.
    Function Statement(y As FiscalYear) As Object
        Dim gross = y.Revenue - y.Cost, operating = gross - y.Sga
        Return New With {.maxAge = 1, .endDate = Value(y.YearEnd.Subtract(New Date(1970, 1, 1)).TotalSeconds, "d"),
                         .totalRevenue = Value(y.Revenue, "b"), .costOfRevenue = Value(y.Cost, "b"), .grossProfit = Value(gross, "b"),
                         .sellingGeneralAdministrative = Value(y.Sga, "b"), .totalOperatingExpenses = Value(y.Cost + y.Sga, "b"),
                         .operatingIncome = Value(operating, "b"), .interestExpense = Value(-y.Interest, "b"),
                         .incomeBeforeTax = Value(operating - y.Interest, "b"), .incomeTaxExpense = Value(y.Tax, "b"), .netIncome = Value(y.Net(), "b")}
    End Function

    ' The modules asked (incomeStatementHistory, summaryDetail, price, financialData, defaultKeyStatistics) from the daily
    ' bars and the stock's fiscal years, newest first; an index has no fiscal years and gets only its market values.
    ' An unknown symbol gets the service's not-found answer.
    Function Summary(symbol As String, modules As String, ByRef status As Integer) As String
        Dim s = Find(symbol)
        If s Is Nothing Then
            status = 404
            Return JsonConvert.SerializeObject(New With {.quoteSummary = New With {.result = CObj(Nothing),
                .[error] = New With {.code = "Not Found", .description = "Quote not found for ticker symbol: " & symbol}}})
        End If
        Dim d = s.Daily, last = d.Last, prev = d(d.Count - 2), price = last.C
        Dim yearBars = d.Where(Function(b) b.Day > last.Day.AddYears(-1)).ToList
        Dim years = s.Years.OrderByDescending(Function(y) y.YearEnd).ToList
        Dim detail = JObject.FromObject(New With {.maxAge = 1, .previousClose = Value(prev.C), .open = Value(last.O), .dayLow = Value(last.L),
            .dayHigh = Value(last.H), .volume = Value(last.V, "b"), .averageVolume = Value(d.Skip(d.Count - 63).Average(Function(b) b.V), "b"),
            .fiftyTwoWeekLow = Value(yearBars.Min(Function(b) b.L)), .fiftyTwoWeekHigh = Value(yearBars.Max(Function(b) b.H)),
            .fiftyDayAverage = Value(d.Skip(d.Count - 50).Average(Function(b) b.C)),
            .twoHundredDayAverage = Value(d.Skip(d.Count - 200).Average(Function(b) b.C)), .currency = s.Currency})
        Dim quote = JObject.FromObject(New With {.maxAge = 1, .regularMarketPrice = Value(price), .regularMarketChange = Value(price - prev.C),
            .regularMarketChangePercent = Value(price / prev.C - 1, "%"), .regularMarketDayHigh = Value(last.H), .regularMarketDayLow = Value(last.L),
            .regularMarketVolume = Value(last.V, "b"), .regularMarketPreviousClose = Value(prev.C), .exchangeName = s.Exchange,
            .quoteType = s.Type.ToUpperInvariant, .symbol = s.Symbol, .shortName = s.Name, .longName = s.Name, .currency = s.Currency})
        Dim financial = JObject.FromObject(New With {.maxAge = 86400})
        Dim keys = JObject.FromObject(New With {.maxAge = 1})
        If years.Count > 0 Then
            Dim y = years(0), before = If(years.Count > 1, years(1), y)
            Dim cap = price * y.Shares, eps = y.Net / y.Shares, ev = cap + y.Debt - y.Cash
            Dim index = syms.FirstOrDefault(Function(x) x.List = s.List AndAlso x.Type = "Index")
            detail.Merge(JObject.FromObject(New With {.marketCap = Value(cap, "b"), .trailingPE = Value(price / eps), .dividendRate = Value(y.Dividend),
                .dividendYield = Value(y.Dividend / price, "%"), .payoutRatio = Value(y.Dividend / eps, "%"),
                .beta = Value(If(index Is Nothing, 1, Correlation(s, index, True)))}))
            quote("marketCap") = JToken.FromObject(Value(cap, "b"))
            financial.Merge(JObject.FromObject(New With {.currentPrice = Value(price), .totalCash = Value(y.Cash, "b"),
                .totalCashPerShare = Value(y.Cash / y.Shares), .totalDebt = Value(y.Debt, "b"), .debtToEquity = Value(100 * y.Debt / y.Equity),
                .totalRevenue = Value(y.Revenue, "b"), .revenuePerShare = Value(y.Revenue / y.Shares),
                .revenueGrowth = Value(y.Revenue / before.Revenue - 1, "%"), .grossProfits = Value(y.Revenue - y.Cost, "b"),
                .grossMargins = Value(1 - y.Cost / y.Revenue, "%"), .operatingMargins = Value(1 - (y.Cost + y.Sga) / y.Revenue, "%"),
                .profitMargins = Value(y.Net / y.Revenue, "%"), .returnOnEquity = Value(y.Net / y.Equity, "%"),
                .earningsGrowth = Value(y.Net / before.Net - 1, "%"), .financialCurrency = s.Currency}))
            keys.Merge(JObject.FromObject(New With {.enterpriseValue = Value(ev, "b"), .sharesOutstanding = Value(y.Shares, "b"),
                .bookValue = Value(y.Equity / y.Shares), .priceToBook = Value(cap / y.Equity), .trailingEps = Value(eps),
                .netIncomeToCommon = Value(y.Net(), "b"), .enterpriseToRevenue = Value(ev / y.Revenue),
                .lastFiscalYearEnd = Value(y.YearEnd.Subtract(New Date(1970, 1, 1)).TotalSeconds, "d")}))
        End If
        Dim result As New Dictionary(Of String, Object)
        For Each m In Words(modules)
            Select Case m
                Case "incomeStatementHistory" : result(m) = New With {.incomeStatementHistory = years.Select(Function(y) Statement(y)), .maxAge = 86400}
                Case "summaryDetail" : result(m) = detail
                Case "price" : result(m) = quote
                Case "financialData" : result(m) = financial
                Case "defaultKeyStatistics" : result(m) = keys
                Case Else : Throw New ArgumentException("Invalid module " & m)
            End Select
        Next
        Return JsonConvert.SerializeObject(New With {.quoteSummary = New With {.result = {result}, .[error] = CObj(Nothing)}})
    End Function

    ' ---- CSV -----------------------------------------------------------------------------------------------

    Function Num(x As Double) As String
        Return x.ToString(inv)
    End Function

    ' One line per symbol in s, with the fields of f in order (d1 date, o open, h high, g low, l1 last, v volume,
    ' p previous close, c1 change, p2 change in percent, s symbol, n name).
    Function Quotes(q As Specialized.NameValueCollection) As String
        Dim sb As New StringBuilder
        For Each symbol In Words(q("s"))
            Dim s = Find(symbol)
            Dim vals As New List(Of String)
            For Each f As Match In Regex.Matches(If(q("f"), "sl1"), "[a-z]\d?")
                If f.Value = "s" Then
                    vals.Add("""" & symbol & """")
                ElseIf s Is Nothing Then
                    vals.Add("N/A")
                Else
                    Dim last = s.Daily.Last, prev = s.Daily(s.Daily.Count - 2)
                    Dim chg = Math.Round(last.C - prev.C, 2)
                    Select Case f.Value
                        Case "n" : vals.Add("""" & s.Name & """")
                        Case "d1" : vals.Add("""" & last.Day.ToString("M/d/yyyy", inv) & """")
                        Case "o" : vals.Add(Num(last.O))
                        Case "h" : vals.Add(Num(last.H))
                        Case "g" : vals.Add(Num(last.L))
                        Case "l1" : vals.Add(Num(last.C))
                        Case "v" : vals.Add(last.V.ToString(inv))
                        Case "p" : vals.Add(Num(prev.C))
                        Case "c1" : vals.Add(chg.ToString("+0.00;-0.00;0.00", inv))
                        Case "p2" : vals.Add("""" & (100 * chg / prev.C).ToString("+0.00;-0.00;0.00", inv) & "%""")
                        Case Else : vals.Add("N/A")
                    End Select
                End If
            Next
            sb.Append(String.Join(",", vals)).Append(vbCrLf)
        Next
        Return sb.ToString
    End Function

    ' Daily (g=d), weekly (w) or monthly (m) bars from a/b/c (month-1/day/year) to d/e/f, newest first.
    Function Table(q As Specialized.NameValueCollection) As String
        Dim s = Find(q("s"))
        If s Is Nothing Then Return Nothing
        Dim from As Date = If(q("c") = "", Date.MinValue, New Date(CInt(q("c")), CInt(q("a")) + 1, CInt(q("b"))))
        Dim upto As Date = If(q("f") = "", Date.MaxValue, New Date(CInt(q("f")), CInt(q("d")) + 1, CInt(q("e"))))
        Dim interval As String = "1d"
        If q("g") = "w" Then interval = "1wk"
        If q("g") = "m" Then interval = "1mo"
        Dim sb As New StringBuilder("Date,Open,High,Low,Close,Volume,Adj Close" & vbLf)
        Dim bs = Group(s, s.Daily.Where(Function(b) b.Day >= from And b.Day <= upto).ToList, interval)
        For i = bs.Count - 1 To 0 Step -1
            Dim b = bs(i)
            sb.Append(b.Day.ToString("yyyy-MM-dd", inv) & "," & Num(b.O) & "," & Num(b.H) & "," & Num(b.L) & "," & Num(b.C) & "," &
                      b.V.ToString(inv) & "," & Num(b.C) & vbLf)
        Next
        Return sb.ToString
    End Function

    ' ---- news ----------------------------------------------------------------------------------------------

    ' RSS 2.0 of the news items about any symbol in s (all items without s) that are not in the future, newest first.
    Function Rss(s As String, site As String) As String
        Dim wanted = Words(s)
        Dim channel As New XElement("channel",
            New XElement("title", "Headlines" & If(wanted.Length > 0, ": " & String.Join(", ", wanted), "")),
            New XElement("link", site & "/"),
            New XElement("description", "News from the LorveRio data server stand-in"),
            New XElement("language", "en-US"),
            New XElement("lastBuildDate", Date.UtcNow.ToString("r", inv)))
        Dim shown = Enumerable.Range(0, news.Count).Where(Function(i) news(i).Time <= Date.UtcNow AndAlso
            (wanted.Length = 0 OrElse news(i).Symbols.Intersect(wanted, StringComparer.OrdinalIgnoreCase).Any))
        For Each i In shown.OrderByDescending(Function(j) news(j).Time)
            Dim n = news(i)
            channel.Add(New XElement("item",
                New XElement("title", n.Title),
                New XElement("link", site & "/news/" & i),
                New XElement("description", n.Description),
                New XElement("guid", New XAttribute("isPermaLink", "false"), "news-" & i),
                New XElement("pubDate", n.Time.ToString("r", inv))))
        Next
        Return "<?xml version=""1.0"" encoding=""utf-8""?>" & vbLf & New XElement("rss", New XAttribute("version", "2.0"), channel).ToString
    End Function

    ' The page an item's link opens.
    Function Article(id As String) As String
        Dim i As Integer
        If Not Integer.TryParse(id, i) OrElse i < 0 OrElse i >= news.Count Then Return Nothing
        Dim n = news(i)
        Return "<!DOCTYPE html><html><head><meta charset='utf-8'><title>" & WebUtility.HtmlEncode(n.Title) & "</title></head><body><h3>" &
               WebUtility.HtmlEncode(n.Title) & "</h3><p>" & n.Time.ToString("r", inv) & "</p><p>" & WebUtility.HtmlEncode(n.Description) & "</p></body></html>"
    End Function

End Module
