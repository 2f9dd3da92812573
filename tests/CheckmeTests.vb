Imports System.Reflection
Imports LorveRio

''' <summary>
''' The scanner's Franklin series and arrows over a symbol read from the sample end-of-day
''' MetaStock folder, the way Form13's scan reads it.
''' </summary>
Public Class CheckmeTests
    Private Shared ReadOnly Eod As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MetaStock", "eod")

    Private Shared Function Frankema() As ArrayList
        Return GetType(ichart).Assembly.GetType("LorveRio.checkme").GetField("frankema", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
    End Function

    <Fact>
    Public Sub AnalyzeGivesTheFranklinGapAndItsEma()
        Assert.Equal(200, CInt(MarketDataService.fullscan("INFY", Eod)))
        Dim c = Enumerable.Range(0, MarketDataService.countlist()).Select(Function(i) CDbl(MarketDataService.closelst(i))).ToArray()
        checkme.analyze()
        ' The closes are Singles and are weighted as such, hence the 1E-05.
        Dim f = IndicatorTests.Franklin(c)
        For i = 74 To c.Length - 1
            IndicatorTests.Near(f(i), checkme.syvanix(i), 0.00001)
        Next
        ' Its 5-bar EMA is seeded at bar 78 with the mean of the first five gaps.
        Dim e = IndicatorTests.Ema(f.Skip(74).ToArray(), 5)
        IndicatorTests.Near(e(4), Frankema()(78), 0.00001)
        IndicatorTests.Near(e(e.Length - 1), Frankema()(c.Length - 1), 0.00001)
    End Sub

    <Fact>
    Public Sub FindarrowsMarksWhereTheFranklinEmaCrossesItsBand()
        checkme.tradetype = 0
        For Each t In {checkme.uparrow, checkme.downarrow}
            If t.Columns.Count = 0 Then t.Columns.Add("symbol") : t.Columns.Add("name") : t.Columns.Add("bars back") : t.Columns.Add("franklin")
            t.Clear()
        Next
        Assert.Equal(200, CInt(MarketDataService.fullscan("RELIANCE", Eod)))
        checkme.analyze()
        ' The chart store holds another series, or none: the bands come from the scanned symbol.
        For Each loaded In {False, True}
            ichart.clear()
            If loaded Then IndicatorTests.Load()
            Assert.Equal(1, CInt(checkme.findarrows("RELIANCE", "Reliance")))
        Next
        Dim fe = Frankema(), k = fe.Count - 1 - CInt(checkme.uparrow.Rows(1)(2))
        Assert.Equal(checkme.uparrow.Rows(0).ItemArray, checkme.uparrow.Rows(1).ItemArray)
        ' A buy where the EMA rises through minus twice its spread over the 50 bars before (no
        ' spread is taken before bar 220).
        Dim band = Function(j As Integer)
                       If j < 220 Then Return 0.0
                       Dim w = fe.GetRange(j - 50, 50).Cast(Of Double)()
                       Return -2 * Math.Sqrt(w.Select(Function(x) (x - w.Average()) ^ 2).Average())
                   End Function
        Assert.True(fe(k - 1) < band(k - 1) AndAlso fe(k) > band(k))
    End Sub
End Class
