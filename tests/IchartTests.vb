Imports LorveRio

''' <summary>
''' ichart's local-folder loader and its regrouping, over the MetaStock sample folder of the
''' TradingTools stand-in.
''' </summary>
Public Class IchartTests

    ''' <summary>
    ''' Climbs from the working directory through its parents until one holds the sample end-of-day
    ''' folder, and returns that folder.
    ''' </summary>
    Private Shared Function EodFolder() As String
        Dim dir = New DirectoryInfo(Directory.GetCurrentDirectory())
        Do Until Directory.Exists(Path.Combine(dir.FullName, "stubs", "TradingTools", "data", "eod"))
            dir = dir.Parent
        Loop
        Return Path.Combine(dir.FullName, "stubs", "TradingTools", "data", "eod")
    End Function

    <Fact>
    Public Sub GetarrayLoadsAFolderAndTimeperiodMakesWeeklyBars()
        ' The records are read straight through MetaLib to give the expected values that ichart
        ' must reproduce.
        Dim ml As New TradingTools.MetaLib
        ml.OpenDirectory(EodFolder(), FileAccess.Read)
        Assert.True(ml.OpenSecuritySymbol("TCS"))
        Dim records As New List(Of TradingTools.PriceRecord)
        While ml.PriceRecordsLeft > 0
            records.Add(ml.ReadPriceRecord())
        End While
        ml.CloseDirectory()

        Assert.Equal(200, CInt(ichart.getarray("TCS", EodFolder())))
        Assert.Equal(records.Count, ichart.countlist(0))
        Dim last = records(records.Count - 1)
        Assert.Equal(CDbl(last.Close), CDbl(ichart.closelst(records.Count - 1)))
        ' MLDate is in yyyyMMdd form, while ichart stores its dates as yyyy-MM-dd.
        Assert.Equal(Date.ParseExact(last.Date.MLDate, "yyyyMMdd", Nothing).ToString("yyyy-MM-dd"), ichart.datelst(records.Count - 1))

        ' Groups every five daily bars into one bar.
        ichart.timeperiod(5, 0)
        ' The + 4 counts a short last group, so 262 records give (262 + 4) \ 5 = 53 bars, the last
        ' of them built from two days.
        Assert.Equal((records.Count + 4) \ 5, ichart.countlist(0))
        ' The first weekly bar takes the first day's open, the highest high and lowest low of days
        ' 0 to 4, the fifth day's close and the sum of the five volumes.
        Assert.Equal(CDbl(records(0).Open), CDbl(ichart.openlst(0)))
        Assert.Equal(CDbl(records.Take(5).Max(Function(r) r.High)), CDbl(ichart.highlst(0)))
        Assert.Equal(CDbl(records.Take(5).Min(Function(r) r.Low)), CDbl(ichart.lowlst(0)))
        Assert.Equal(CDbl(records(4).Close), CDbl(ichart.closelst(0)))
        ' The final argument compares the volume to three decimal places.
        Assert.Equal(records.Take(5).Sum(Function(r) CDbl(r.Volume)), CDbl(ichart.volume(0)), 3)
    End Sub

End Class
