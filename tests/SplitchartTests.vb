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
            Dim list As ArrayList = m.GetField(lists(k), BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
            list.Clear()
            list.AddRange(lists(k + 1))
        Next
        Return m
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
End Class
