Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports System.Xml.Linq

<Collection("DataServer")>
Public Class NetworkJobsTests
    Private ReadOnly server As DataServerFixture

    Public Sub New(server As DataServerFixture)
        Me.server = server
    End Sub

    ''' <summary>Waits for Form13's loaders (chart, multiple charts, comparison, fundamentals) and for the simulation that may start before the chart is drawn.</summary>
    Private Shared Sub WaitFor(chart As LorveRio.Form13)
        Dim until = Now.AddSeconds(60)
        While {chart.BackgroundWorker3, chart.BackgroundWorker4, chart.BackgroundWorker7, chart.BackgroundWorker9, chart.BackgroundWorker10}.Any(Function(w) w.IsBusy) And Now < until
            Application.DoEvents()
        End While
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Form2's Yahoo search lists every symbol the stand-in holds for the text, and Form13's news button lists the
    ''' feed's headlines. Form13 charts the picked symbol's daily bars, and after its Intraday button the one-minute bars.
    ''' </summary>
    <Fact>
    Public Sub Form2FindsSymbolsForm13ListsTheNewsAndChartsDailyAndIntradayBars()
        Using f As New LorveRio.Form2
            f.Show()
            ' The search box has the focus when the user picks Yahoo.
            f.TextBox1.Focus()
            f.RadioButton2.Checked = True
            f.TextBox1.Text = "NS"
            Dim found = f.DataGridView1.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(0).Value)).ToArray
            Assert.Equal({"RELIANCE.NS", "TCS.NS", "INFY.NS", "HDFCBANK.NS", "ITC.NS", "^NSEI"}, found)
        End Using

        Dim feed = XDocument.Load(server.Address & "/rss/2.0/headline?s=%5ENSEI").Descendants("item").Select(Function(i) i.Element("title").Value).ToArray
        Assert.NotEmpty(feed)
        ' A fresh default instance, as the splash screen opens it; the chart pages read it.
        Global.LorveRio.My.MyProject.Forms.Form13 = Nothing
        Dim chart = Global.LorveRio.My.MyProject.Forms.Form13
        Try
            chart.Show()
            chart.ToolStripButton18.PerformClick()
            Dim shown = chart.DataGridView2.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(1).Value)).ToArray
            Assert.Equal(feed, shown)

            WaitFor(chart)
            chart.ListBox1.SelectedIndex = 1
            WaitFor(chart)
            Assert.Equal("TCS.NS", chart.currentsymbol)
            ' Three years of daily bars.
            Dim rows = File.ReadAllLines(Path.Combine(server.DataFolder, "daily", "TCS.NS.csv")).Skip(1)
            Dim from = CDate(rows.Last.Split(","c)(0)).AddYears(-3).ToString("yyyy-MM-dd")
            Assert.Equal(rows.Count(Function(l) l.Split(","c)(0) > from), LorveRio.ichart.countlist(0))
            ' The chart page shows the bars after the first 80.
            Assert.Equal(LorveRio.ichart.countlist(0) - 80, chart.totalrecords)
            chart.RadioButton6.PerformClick()
            WaitFor(chart)
            Assert.Equal("Intraday", chart.pdata)
            Assert.Equal(File.ReadAllLines(Path.Combine(server.DataFolder, "minute", "TCS.NS.csv")).Length - 1, LorveRio.ichart.countlist(0))
            Assert.Equal(LorveRio.ichart.countlist(0) - 80, chart.totalrecords)
        Finally
            Global.LorveRio.My.MyProject.Forms.Form13 = Nothing
        End Try
    End Sub

    ''' <summary>Types a name into Form13's TextBox1 and presses Enter there.</summary>
    Private Shared Sub TypeName(chart As LorveRio.Form13, name As String)
        chart.TextBox1.Focus()
        chart.TextBox1.Text = name
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(chart.TextBox1, {New KeyEventArgs(Keys.Enter)})
        WaitFor(chart)
    End Sub

    ''' <summary>Opens a fresh Form13 (YAHOO, the NSE list) and charts the stock at index.</summary>
    Private Shared Function OpenChart(index As Integer) As LorveRio.Form13
        Global.LorveRio.My.MyProject.Forms.Form13 = Nothing
        Dim chart = Global.LorveRio.My.MyProject.Forms.Form13
        chart.Show()
        WaitFor(chart)
        If chart.ListBox1.SelectedIndex <> index Then chart.ListBox1.SelectedIndex = index
        WaitFor(chart)
        Return chart
    End Function

    ''' <summary>The multiple-charts view takes the chart's stock in slot 1 and each name typed in TextBox1 in the next slot.</summary>
    <Fact>
    Public Sub Form13MultipleChartsFillsTheNextSlotWithTheTypedName()
        Try
            Dim chart = OpenChart(1)
            chart.ToolStripButton39.PerformClick()
            WaitFor(chart)
            TypeName(chart, "Infosys")
            TypeName(chart, "ITC")
            Assert.Equal({"TCS.NS", "INFY.NS", "ITC.NS"}, {LorveRio.splitchart1.currentsymbol, LorveRio.splitchart2.currentsymbol, LorveRio.splitchart3.currentsymbol})
            ' The page's data for each slot: its stock's last close, after a run of bars.
            Dim slots = {(LorveRio.splitchart1.finalclose, LorveRio.splitchart1.totalrecords), (LorveRio.splitchart2.finalclose, LorveRio.splitchart2.totalrecords), (LorveRio.splitchart3.finalclose, LorveRio.splitchart3.totalrecords)}
            For k = 0 To 2
                Dim rows = File.ReadAllLines(Path.Combine(server.DataFolder, "daily", {"TCS", "INFY", "ITC"}(k) & ".NS.csv")).Skip(1).ToArray
                Assert.Equal(rows.Last.Split(","c)(4), slots(k).Item1)
                Assert.InRange(slots(k).Item2, 100, rows.Length - 80)
            Next
        Finally
            Global.LorveRio.My.MyProject.Forms.Form13 = Nothing
        End Try
    End Sub

    ''' <summary>Form13's weekly chart of TCS with MACD ticked has enough bars for MACD on its page after the 80 lead-in bars.</summary>
    <Fact>
    Public Sub Form13ChartsWeeklyBarsWithMacd()
        Dim chart = OpenChart(1)
        Try
            chart.CheckedListBox1.SetItemChecked(6, True)
            chart.CheckedListBox1.SelectedIndex = 6
            WaitFor(chart)
            chart.RadioButton3.PerformClick()
            WaitFor(chart)
            Assert.Equal(LorveRio.ichart.countlist(0) - 80, chart.totalrecords)
            Assert.InRange(chart.totalrecords, 70, 200)
        Finally
            Global.LorveRio.My.MyProject.Forms.Form13 = Nothing
        End Try
    End Sub

    ''' <summary>EMA ticked with Bollinger Bands, which comes after it in the list, charts the Bollinger Bands.</summary>
    <Fact>
    Public Sub Form13ChartsBollingerBandsBesideTheEma()
        Dim chart = OpenChart(1)
        Try
            chart.CheckedListBox1.SetItemChecked(0, False)
            chart.CheckedListBox1.SetItemChecked(13, True)
            LocalDatabaseTests.AnswerOk(Sub() chart.CheckedListBox1.SelectedIndex = 13, "12,26")
            WaitFor(chart)
            chart.CheckedListBox1.SetItemChecked(15, True)
            chart.CheckedListBox1.SelectedIndex = 15
            WaitFor(chart)
            Assert.Equal(16, chart.indicator1)
        Finally
            Global.LorveRio.My.MyProject.Forms.Form13 = Nothing
        End Try
    End Sub

    ''' <summary>In compare mode each name typed in TextBox1 adds its stock, normalised from its own closes, to the chart's stock.</summary>
    <Fact>
    Public Sub Form13ComparesTheChartWithTheTypedNames()
        Try
            Dim chart = OpenChart(0)
            chart.tabControl(4)
            WaitFor(chart)
            TypeName(chart, "Infosys")
            TypeName(chart, "Tata Consultancy Services")
            Assert.Equal({"RELIANCE.NS", "INFY.NS", "TCS.NS"}, LorveRio.normalchart.normallist.Cast(Of String))
            Dim data = {LorveRio.normalchart.data1, LorveRio.normalchart.data2, LorveRio.normalchart.data3}
            For k = 0 To 2
                Dim prices = Text.RegularExpressions.Regex.Matches(data(k), "price:'([^']*)'").Cast(Of Text.RegularExpressions.Match).Select(Function(m) CDbl(m.Groups(1).Value)).ToArray
                Dim closes = File.ReadAllLines(Path.Combine(server.DataFolder, "daily", LorveRio.normalchart.normallist(k) & ".csv")).Skip(1).Select(Function(l) CDbl(l.Split(","c)(4))).ToArray
                closes = closes.Skip(closes.Length - prices.Length).ToArray
                Assert.True(prices.Length > 20)
                For i = 0 To prices.Length - 1
                    Assert.Equal((closes(i) - closes(0)) / closes(0), prices(i), 9)
                Next
            Next
        Finally
            Global.LorveRio.My.MyProject.Forms.Form13 = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Form13's FUNDAMENTAL tab of Reliance loads its income statements (every fiscal year of the stand-in's file), the
    ''' summary and the financial data.
    ''' </summary>
    <Fact>
    Public Sub Form13ShowsTheFundamentalsOfAStock()
        Dim years = File.ReadAllLines(Path.Combine(server.DataFolder, "fundamentals.csv")).Where(Function(l) l.StartsWith("RELIANCE.NS,")).Select(Function(l) l.Split(","c)(1))
        Dim previous = File.ReadAllLines(Path.Combine(server.DataFolder, "daily", "RELIANCE.NS.csv")).Reverse.ElementAt(1).Split(","c)(4)
        Dim chart = OpenChart(0)
        Try
            chart.tabControl(1)
            WaitFor(chart)
            Assert.Equal(years.Select(Function(y) "<td>end Date</td><td>" & y & "</td>"),
                         Regex.Matches(LorveRio.funda.incomestatement, "<td>end Date</td><td>[^<]*</td>").Cast(Of Match).Select(Function(m) m.Value))
            Dim page = LorveRio.funda.whitePage(chart.currentsymbol)
            Assert.Contains(LorveRio.funda.incomestatement, page)
            Assert.Contains("<td>previous Close</td><td>" & CDbl(previous).ToString("#,##0.00", Globalization.CultureInfo.InvariantCulture) & "</td>", page)
            Assert.Contains("<td>return On Equity</td>", page)
        Finally
            Global.LorveRio.My.MyProject.Forms.Form13 = Nothing
        End Try
    End Sub
End Class
