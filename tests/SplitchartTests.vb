Imports System.Reflection
Imports LorveRio

''' <summary>
''' The four split-chart modules. Their loaders need the network or a MetaStock folder holding
''' several days, so these tests fill the modules' lists directly.
''' </summary>
Public Class SplitchartTests
    Private Shared Function Fill(i As Integer, ParamArray lists() As Object) As Type
        Dim m = GetType(ichart).Assembly.GetType("LorveRio.splitchart" & i)
        For k = 0 To lists.Length - 1 Step 2
            Dim list As ArrayList = ListOf(m, lists(k))
            list.Clear()
            list.AddRange(lists(k + 1))
        Next
        Return m
    End Function

    Private Shared Function ListOf(m As Type, name As String) As ArrayList
        Return m.GetField(name, BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
    End Function

    <Theory, InlineData(1), InlineData(2), InlineData(3), InlineData(4)>
    Public Sub FindLastdayCountsTheBarsBeforeTheLastDay(i As Integer)
        Dim dates = {"2024-12-27", "2024-12-27", "2024-12-27", "2024-12-30", "2024-12-30", "2024-12-30", "2024-12-30", "2024-12-31"}
        Dim m = Fill(i, "dateList", dates, "endList", dates)
        Assert.Equal(7, CInt(m.GetMethod("findLastday").Invoke(Nothing, Nothing)))
    End Sub

    <Theory, InlineData(1), InlineData(2), InlineData(3), InlineData(4)>
    Public Sub CreateGivesTheFranklinGapAndItsEma(i As Integer)
        Dim c = IndicatorTests.c, f = IndicatorTests.Franklin(c)
        Dim m = Fill(i, "closeList", c, "endList", c)
        m.GetMethod("create").Invoke(Nothing, {50, 25, 3})
        IndicatorTests.Near(f(c.Length - 2), m.GetMethod("franklin").Invoke(Nothing, {c.Length - 2}))
        ' The 3-bar EMA of the gap is seeded at bar 76 with the mean of the first three gaps.
        IndicatorTests.Near(f.Skip(74).Take(3).Average(), m.GetMethod("franklinema").Invoke(Nothing, {76}))
    End Sub

    <Theory, InlineData(2), InlineData(3), InlineData(4)>
    Public Sub MetachartDrawsIntoItsOwnPanel(i As Integer)
        Dim m = Fill(i, "dateList", {"2024-12-31", "2024-12-31"}, "timeList", {"091500", "092000"}, "closeList", {101.5, 102.5}, "endList", {101.5, 102.5})
        Dim form = Global.LorveRio.My.MyProject.Forms.Form4
        Dim panels = {form.XyChartNETCtl1, form.XyChartNETCtl2, form.XyChartNETCtl3, form.XyChartNETCtl4}
        panels(0).ClearChartData()
        m.GetMethod("PlotMetachart").Invoke(Nothing, Nothing)
        Assert.Equal(102.5, panels(i - 1).ChartData(1, 1))
        Assert.Null(panels(0).ChartData)
    End Sub
    ''' <summary>
    ''' Web prices arrive as text: bars of 9.x and 10.x are merged and scaled by value. A group that runs
    ''' into a new day ends on that day's first bar and shares no bar with the group before it, and the
    ''' dates come out right under a month-first culture.
    ''' </summary>
    <Theory, InlineData(1), InlineData(2), InlineData(3), InlineData(4)>
    Public Sub TimeperiodMergesWebBarsByValueWithoutSharingABar(i As Integer)
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
        Try
            Dim dates = {"2024-12-27", "2024-12-27", "2024-12-27", "2024-12-27", "2024-12-30", "2024-12-30", "2024-12-30", "2024-12-30"}
            Dim prices = {"9.5", "10.5", "9.8", "9.6", "9.7", "9.9", "10.2", "9.4"}
            Dim m = Fill(i, "dateList", dates, "d3dateList", dates, "timeList", {"091500", "092000", "092500", "093000", "091500", "092000", "092500", "093000"},
                         "openList", prices, "highList", prices, "lowList", {"9.1", "10.1", "9.2", "9.3", "9.3", "9.5", "9.9", "9.0"},
                         "closeList", prices, "volList", {1, 1, 1, 1, 1, 1, 1, 1}, "endList", prices)
            m.GetMethod("timeperiod").Invoke(Nothing, {3, 1})
            Dim list = Function(name As String) ListOf(m, name).Cast(Of Object)
            Assert.Equal({3, 2, 3}, list("volList").Select(Function(x) CInt(x)))
            Assert.Equal({10.5, 9.7, 10.2}, list("highList").Select(Function(x) CDbl(x)))
            Assert.Equal({9.1, 9.3, 9.0}, list("lowList").Select(Function(x) CDbl(x)))
            Assert.Equal({New Date(2024, 12, 27), New Date(2024, 12, 30), New Date(2024, 12, 30)}, list("d3dateList").Select(Function(x) CDate(x)))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    <Theory, InlineData(1), InlineData(2), InlineData(3), InlineData(4)>
    Public Sub PlotsetupScalesTheLastDaysWebPricesByValue(i As Integer)
        Dim m = Fill(i, "dateList", {"2024-12-30", "2024-12-31", "2024-12-31", "2024-12-31"}, "timeList", {"153000", "091500", "092000", "092500"},
                     "closeList", {"98.5", "99.5", "100.5", "99.8"}, "endList", {"98.5", "99.5", "100.5", "99.8"})
        m.GetMethod("plotsetup").Invoke(Nothing, Nothing)
        Dim main = Global.LorveRio.My.MyProject.Forms.Form1
        Dim scale = {main.XyChartNETCtl1, main.XyChartNETCtl2, main.XyChartNETCtl3, main.XyChartNETCtl4}(i - 1).YAxis(0).Scale
        Assert.Equal({99.5, 100.5}, {CDbl(scale.ScaleManualMin), CDbl(scale.ScaleManualMax)})
    End Sub
End Class
