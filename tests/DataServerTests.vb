<Collection("DataServer")>
Public Class DataServerTests
    Private ReadOnly server As DataServerFixture

    Public Sub New(server As DataServerFixture)
        Me.server = server
    End Sub

    ''' <summary>
    ''' The chart loaders ask Yahoo's host; the setting sends the request to the stand-in, which answers from its data.
    ''' </summary>
    <Fact>
    Public Sub ChartLoadersGetDailyAndIntradayBarsFromTheDataServer()
        ' The chart loader asks for three years of daily bars.
        Dim rows = File.ReadAllLines(Path.Combine(server.DataFolder, "daily", "AAPL.csv")).Skip(1)
        Dim from = CDate(rows.Last.Split(","c)(0)).AddYears(-3).ToString("yyyy-MM-dd")
        Dim daily = rows.Where(Function(l) l.Split(","c)(0) > from).ToArray
        Assert.Equal(200, CInt(LorveRio.ichart.YahooAPI("AAPL", 75, 1)))
        Assert.Equal(daily.Length, LorveRio.ichart.countlist(0))
        Assert.Equal(CDbl(daily.Last.Split(","c)(4)), CDbl(LorveRio.ichart.closelst(daily.Length - 1)))

        Dim minutes = File.ReadAllLines(Path.Combine(server.DataFolder, "minute", "AAPL.csv")).Length - 1
        Assert.Equal(200, CInt(LorveRio.ichart.intraday("AAPL", 5)))
        Assert.Equal(minutes \ 5, LorveRio.ichart.countlist(0))
    End Sub
End Class
