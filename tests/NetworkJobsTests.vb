Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports System.Xml.Linq

<Collection("DataServer")>
Public Class NetworkJobsTests
    Private ReadOnly server As DataServerFixture

    Public Sub New(server As DataServerFixture)
        Me.server = server
    End Sub

    ''' <summary>Waits for Form13's loader and for the simulation that it may start before the chart is drawn.</summary>
    Private Shared Sub WaitFor(chart As LorveRio.Form13)
        Dim until = Now.AddSeconds(60)
        While (chart.BackgroundWorker3.IsBusy Or chart.BackgroundWorker9.IsBusy) And Now < until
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
            Assert.Equal(feed, shown.Take(feed.Length))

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

    ''' <summary>A fresh default Form13 with the stock at index of its list charted.</summary>
    Private Shared Function ChartOf(index As Integer) As LorveRio.Form13
        Global.LorveRio.My.MyProject.Forms.Form13 = Nothing
        Dim chart = Global.LorveRio.My.MyProject.Forms.Form13
        chart.Show()
        WaitFor(chart)
        chart.ListBox1.SelectedIndex = index
        WaitFor(chart)
        Return chart
    End Function

    ''' <summary>Form13's weekly chart of TCS with MACD ticked has enough bars for MACD on its page after the 80 lead-in bars.</summary>
    <Fact>
    Public Sub Form13ChartsWeeklyBarsWithMacd()
        Dim chart = ChartOf(1)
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

    ''' <summary>
    ''' Form13's FUNDAMENTAL tab of Reliance loads its income statements (every fiscal year of the stand-in's file), the
    ''' summary and the financial data.
    ''' </summary>
    <Fact>
    Public Sub Form13ShowsTheFundamentalsOfAStock()
        Dim years = File.ReadAllLines(Path.Combine(server.DataFolder, "fundamentals.csv")).Where(Function(l) l.StartsWith("RELIANCE.NS,")).Select(Function(l) l.Split(","c)(1))
        Dim previous = File.ReadAllLines(Path.Combine(server.DataFolder, "daily", "RELIANCE.NS.csv")).Reverse.ElementAt(1).Split(","c)(4)
        Dim chart = ChartOf(0)
        Try
            chart.tabControl(1)
            Dim until = Now.AddSeconds(60)
            While chart.BackgroundWorker10.IsBusy And Now < until
                Application.DoEvents()
            End While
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
