Imports LorveRio

''' <summary>
''' The indicators over a daily series loaded through ichart.ImportCSV, each checked against the
''' textbook formula worked out here, at the last bar and where an average is seeded. The closes
''' are 100 or more with halves, so sums that round would show, and the highs and lows never
''' repeat.
''' </summary>
Public Class IndicatorTests
    ''' <summary>
    ''' Number of bars in the synthetic series.
    ''' </summary>
    Const N As Integer = 250
    Friend Shared ReadOnly c(N - 1), h(N - 1), l(N - 1), v(N - 1) As Double

    Shared Sub New()
        For i = 0 To N - 1
            ' Odd bars gain a half, and i \ 10 adds a slow climb, so bar 0 is 200 and bar 1 is 200
            ' + Round(5.91 + 1.10) + 0 + 0.5 = 207.5.
            c(i) = 200 + Math.Round(20 * Math.Sin(i * 0.3) + 10 * Math.Sin(i * 0.11)) + i \ 10 + (i Mod 2) / 2
            h(i) = c(i) + 1 + i * 0.001
            l(i) = c(i) - 1.5 - i * 0.0007
            ' Volume cycles through eleven values, from 1000 to 1370.
            v(i) = 1000 + 37 * (i Mod 11)
        Next
    End Sub

    ''' <summary>
    ''' Writes the series as import.dat rows and loads it the way Form13 does with CSV import.
    ''' </summary>
    Friend Shared Sub Load()
        ' ImportCSV is expected to yield N bars from N + 1 lines, so this first line is not read
        ' as a bar.
        Dim rows As New List(Of String) From {"settings line"}
        For i = 0 To N - 1
            ' Each row is a yyyyMMdd date, a fixed 160000 time, then open (half below the close),
            ' high, low, close and volume, written in the invariant culture so the decimal mark is
            ' always a point.
            rows.Add(New Date(2020, 1, 1).AddDays(i).ToString("yyyyMMdd") & ",160000," & String.Join(",", {c(i) - 0.5, h(i), l(i), c(i), v(i)}.Select(Function(x) x.ToString(Globalization.CultureInfo.InvariantCulture))))
        Next
        File.WriteAllLines("import.dat", rows)
        Try
            Assert.Equal(200, CInt(ichart.ImportCSV(0)))
        Finally
            ' The file is removed even when the import assertion fails.
            File.Delete("import.dat")
        End Try
        Assert.Equal(N, ichart.countlist(0))
        Assert.Equal(c(N - 1), CDbl(ichart.closelst(N - 1)))
    End Sub

    ''' <summary>
    ''' Textbook EMA: the seed at index period - 1 is the plain mean of the first period values,
    ''' entries before it stay 0, and k defaults to 2 / (period + 1), for example 2 / 13 for period
    ''' 12.
    ''' </summary>
    Friend Shared Function Ema(x() As Double, period As Integer, Optional k As Double = 0) As Double()
        If k = 0 Then k = 2 / (period + 1)
        Dim e(x.Length - 1) As Double
        e(period - 1) = x.Take(period).Average()
        For i = period To x.Length - 1
            e(i) = x(i) * k + e(i - 1) * (1 - k)
        Next
        Return e
    End Function

    Friend Shared Sub Near(expected As Double, actual As Object, Optional within As Double = 0.0001)
        Assert.InRange(CDbl(actual), expected - within, expected + within)
    End Sub

    ''' <summary>
    ''' The Franklin gap from bar 74 on: the 50-bar weighted average (weights 1 to 50) less its
    ''' 25-bar EMA, in percent of the average.
    ''' </summary>
    Friend Shared Function Franklin(x() As Double) As Double()
        ' Weights 1 to 50 sum to 50 × 51 / 2 = 1275; the first 49 bars have no full window and are
        ' set to 0.
        Dim wma = x.Select(Function(p, i) If(i < 49, 0, Enumerable.Range(0, 50).Sum(Function(j) x(i - 49 + j) * (j + 1)) / 1275)).ToArray()
        ' The EMA runs over the WMA from bar 49 on, so e(i - 49) belongs to bar i and its seed
        ' e(24) falls on bar 73.
        Dim e = Ema(wma.Skip(49).ToArray(), 25)
        ' Below bar 74 the raw WMA, or 0, is passed through unchanged rather than a gap.
        Return wma.Select(Function(w, i) If(i < 74, w, (w - e(i - 49)) / w * 100)).ToArray()
    End Function

    <Fact>
    Public Sub MovingAverageGivesTheEmaOfTheCloses()
        Load()
        MovingAverage.Ema12Values.Clear()
        MovingAverage.create(12)
        MovingAverage.create(26)
        Near(Ema(c, 12)(N - 1), MovingAverage.GetEmaValue(12, N - 1))
        Near(Ema(c, 26)(N - 1), MovingAverage.GetEmaValue(26, N - 1))
        ' Checks the seed bar, where the EMA must equal the simple mean of the first twelve
        ' closes.
        Near(c.Take(12).Average(), MovingAverage.GetEmaValue(12, 11))
        MovingAverage.emalist.Clear()
        MovingAverage.createall(20, 0)
        Near(c.Take(20).Average(), MovingAverage.GetEmaListValue(0, 19))
    End Sub

    <Fact>
    Public Sub MacdIsEma12LessEma26WithItsSignal()
        Load()
        MovingAverage.Ema12Values.Clear()
        MovingAverage.create(12)
        MovingAverage.create(26)
        MacdIndicator.create()
        Dim e12 = Ema(c, 12), e26 = Ema(c, 26)
        ' MACD is 0 until bar 25, the first bar with a seeded 26-bar EMA.
        Dim macd = Enumerable.Range(0, N).Select(Function(i) If(i < 25, 0, e12(i) - e26(i))).ToArray()
        Near(macd(N - 1), MacdIndicator.macddata(N - 1))
        Dim signal = Ema(macd.Skip(25).ToArray(), 9, 0.2)
        Near(signal(signal.Length - 1), MacdIndicator.signaldata(N - 1))
        Near(signal(8), MacdIndicator.signaldata(33))
        Near(signal(9), MacdIndicator.signaldata(34))
    End Sub

    <Fact>
    Public Sub RsiUsesWildersAveragesOfGainsAndLosses()
        Load()
        RsiCalculator.create(14)
        Dim gain = 0.0, loss = 0.0
        For i = 1 To N - 1
            Dim d = c(i) - c(i - 1)
            ' The first fourteen changes are averaged plainly; after that Wilder's smoothing keeps
            ' 13/14 of the old average and adds 1/14 of the new change.
            If i <= 14 Then
                gain += Math.Max(d, 0) / 14
                loss += Math.Max(-d, 0) / 14
            Else
                gain = (gain * 13 + Math.Max(d, 0)) / 14
                loss = (loss * 13 + Math.Max(-d, 0)) / 14
            End If
        Next
        Near(100 - 100 / (1 + gain / loss), RsiCalculator.rsidata(N - 1))
        ' Bars 1 to 6 only rise: no losses give 100.
        Near(100, RsiCalculator.rsidata(6))
    End Sub

    <Fact>
    Public Sub StochasticPlacesTheCloseInItsRange()
        Load()
        ' The fast line places the close within the high and low of the last m closes, not of the
        ' bar highs and lows.
        Dim fast = Function(i As Integer, m As Integer) 100 * (c(i) - c.Skip(i - m + 1).Take(m).Min()) / (c.Skip(i - m + 1).Take(m).Max() - c.Skip(i - m + 1).Take(m).Min())
        stochastic.create(30, 16)
        Near(fast(N - 1, 30), stochastic.fastdata(N - 1))
        ' The slow line is the plain mean of the last 16 fast values.
        Near(Enumerable.Range(N - 16, 16).Average(Function(i) fast(i, 30)), stochastic.slowdata(N - 1))
        ' The 14-bar lists, with a slow length other than 3.
        stochastic.create(14, 5)
        Near(Enumerable.Range(N - 5, 5).Average(Function(i) fast(i, 14)), stochastic.slowdata143(N - 1))
    End Sub

    <Fact>
    Public Sub AroonCountsBarsSinceTheHighAndTheLow()
        Load()
        aroon.create(25)
        Dim highs = h.Skip(N - 25).ToList(), lows = l.Skip(N - 25).ToList()
        ' 24 - IndexOf gives the bars since the 25-bar high; a high on the last bar gives (25 - 0)
        ' / 25 × 100 = 100, and distinct highs make IndexOf unambiguous.
        Dim up = (25 - (24 - highs.IndexOf(highs.Max()))) / 25 * 100
        Dim down = (25 - (24 - lows.IndexOf(lows.Min()))) / 25 * 100
        Near(up, aroon.aroonupdata(N - 1))
        Near(down, aroon.aroondowndata(N - 1))
        Near(up - down, aroon.oscillator(N - 1))
    End Sub

    <Fact>
    Public Sub MoneyFlowIndexWeighsTypicalPriceByVolume()
        Load()
        MoneyFlowIndex.create(14)
        Dim pos = 0.0, neg = 0.0
        For i = N - 14 To N - 1
            Dim t = (h(i) + l(i) + c(i)) / 3, tp = (h(i - 1) + l(i - 1) + c(i - 1)) / 3
            ' A typical price that does not rise counts as negative flow.
            If t > tp Then pos += t * v(i) Else neg += t * v(i)
        Next
        Near(100 - 100 / (1 + pos / neg), MoneyFlowIndex.mfidata(N - 1))
    End Sub

    <Fact>
    Public Sub RateOfChangeComparesWithTheCloseTwelveBarsBack()
        Load()
        RocCalculator.create(12)
        Near((c(N - 1) - c(N - 13)) / c(N - 13) * 100, RocCalculator.rocdata(N - 1))
    End Sub

    <Fact>
    Public Sub ChaikinMoneyFlowSumsMoneyFlowVolumeOverVolume()
        Load()
        chaikin.create(21)
        Dim flow = 0.0, vol = 0.0
        For i = N - 21 To N - 1
            ' The money-flow multiplier runs from -1 at the low to +1 at the high and is weighted
            ' by volume; the sum over 21 bars is divided by the total volume.
            flow += ((c(i) - l(i)) - (h(i) - c(i))) / (h(i) - l(i)) * v(i)
            vol += v(i)
        Next
        Near(flow / vol, chaikin.GetMoneyFlowValue(N - 1))
    End Sub

    <Fact>
    Public Sub FranklinIsTheGapOfTheWmaOverItsEma()
        Load()
        TradingSimulator.create(50, 25, 5)
        Dim f = Franklin(c)
        ' The window c(N - 51) to c(N - 2) is the WMA ending at bar N - 2, so wmadata at that
        ' index is checked against it.
        Near(Enumerable.Range(0, 50).Sum(Function(j) c(N - 51 + j) * (j + 1)) / 1275, TradingSimulator.wmadata(N - 2))
        Near(f(N - 1), TradingSimulator.franklin(N - 1))
        ' Its 5-bar EMA is seeded at bar 78 with the mean of the first five gaps.
        Near(f.Skip(74).Take(5).Average(), TradingSimulator.franklinema(78))
    End Sub

    <Fact>
    Public Sub SimulatedCloseEntersTheFranklinGap()
        Load()
        ' Cancelled, startsimulation only loads the last 79 closes as the path.
        TradingSimulator.cancelsimulation = True
        TradingSimulator.startsimulation(2.5)
        TradingSimulator.cancelsimulation = False
        ' Eighty values: the last 79 closes plus a trial close 20 above the last one, at index 79.
        Dim path = c.Skip(N - 79).Concat({c(N - 1) + 20}).ToArray()
        Dim pair As KeyValuePair(Of Double, Double) = TradingSimulator.simulateFranklin(path(79))
        ' With 80 values the gap EMA is seeded at bar 73, so index 79 is the sixth gap; a wider
        ' 0.001 tolerance is used here.
        Near(Franklin(path)(79), pair.Key, 0.001)
    End Sub
End Class
