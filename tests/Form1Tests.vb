Imports System.Windows.Forms

<Collection("DataServer")>
Public Class Form1Tests
    Private ReadOnly server As DataServerFixture

    Public Sub New(server As DataServerFixture)
        Me.server = server
    End Sub

    ''' <summary>
    ''' Form1 lists the exchanges of database.xml and the default exchange's stocks, charts the picked stock and
    ''' changes the lower pane from the chart's context menu. The splash screen loads the default index first.
    ''' </summary>
    <Fact>
    Public Sub Form1ListsStocksChartsOneAndChangesTheIndicatorFromTheChartMenu()
        Assert.Equal(200, CInt(LorveRio.ichart.YahooAPI("^NSEI", 75, 1)))
        Using f As New LorveRio.Form1
            f.Show()
            Application.DoEvents()
            Assert.Equal(2, f.ComboBox1.Items.Count)
            Assert.Equal(File.ReadAllLines(Path.Combine("Database", "NSE.txt")).Length, f.ListBox1.Items.Count)
            f.ListBox1.SelectedIndex = 1
            Assert.Equal("TCS.NS", f.currentsymbol)
            f.StochasticToolStripMenuItem.PerformClick()
            Assert.Equal("Stochastic", f.XyChartNETCtl.YAxis(1).Scale.LabelVertical)
            ' An exchange whose stock list is missing says so.
            Dim us = Path.Combine("Database", "US.txt")
            File.Move(us, us & ".bak")
            Try
                Assert.Equal(1, LocalDatabaseTests.AnswerOk(Sub() f.ComboBox1.SelectedIndex = 1))
            Finally
                File.Move(us & ".bak", us)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' The Franklin pane is scaled to the oscillator, not to the "no value" points of the Trend Reversal
    ''' column that shares its scale, so the painted Franklin line (blue, below the price pane) is a curve.
    ''' </summary>
    <Fact>
    Public Sub Form1PaintsTheFranklinPaneAsACurve()
        Assert.Equal(200, CInt(LorveRio.ichart.YahooAPI("^NSEI", 75, 1)))
        Using f As New LorveRio.Form1, b As New Drawing.Bitmap(f.XyChartNETCtl.Width, f.XyChartNETCtl.Height)
            f.Show()
            f.ListBox1.SelectedIndex = 0
            f.XyChartNETCtl.DrawToBitmap(b, New Drawing.Rectangle(0, 0, b.Width, b.Height))
            Dim top = CInt(b.Height * f.XyChartNETCtl.YStack(0).HeightPercentage / 100) + 4
            Dim rows = Enumerable.Range(top, b.Height - top).Count(Function(y) Enumerable.Range(0, b.Width).Any(Function(x) b.GetPixel(x, y).ToArgb = Drawing.Color.Blue.ToArgb))
            Assert.True(rows > b.Height \ 10, rows & " rows")
        End Using
    End Sub

    ''' <summary>
    ''' Form1's one-minute chart plots the newest of the days that the stand-in serves: from its 09:15 (exchange time)
    ''' close at 09:15 to its last bar.
    ''' </summary>
    <Fact>
    Public Sub Form1PlotsTheLastDayOfOneMinuteBars()
        Dim rows = File.ReadAllLines(Path.Combine(server.DataFolder, "minute", "TCS.NS.csv")).Skip(1).Select(Function(l) l.Split(","c)).ToArray
        Dim day = rows.Where(Function(r) r(0) = rows.Last()(0)).ToArray
        Assert.Equal(200, CInt(LorveRio.ichart.YahooAPI("^NSEI", 75, 1)))
        Using f As New LorveRio.Form1
            f.Show()
            Application.DoEvents()
            f.ListBox1.SelectedIndex = 1
            f.YearsToolStripMenuItem.PerformClick()
            Dim data = f.XyChartNETCtl.ChartData
            Dim n = f.XyChartNETCtl.Profile(0).NumSamples
            Assert.Equal(day.Length, n)
            ' Exchange time is UTC + 5:30.
            Assert.Equal("09:15", Date.FromOADate(data(0, 0)).ToUniversalTime.AddMinutes(330).ToString("HH:mm"))
            Assert.Equal(CDbl(day(0)(5)), data(0, 1))
            Assert.Equal(day.Last()(1), Date.FromOADate(data(n - 1, 0)).ToUniversalTime.AddMinutes(330).ToString("HH:mm"))
            Assert.Equal(CDbl(day.Last()(5)), data(n - 1, 1))
        End Using
    End Sub

    ''' <summary>Selling part of a holding from Form1's portfolio menu books the part sold, which the tradebook table totals.</summary>
    <Fact>
    Public Sub Form1SellsPartOfAHoldingAndTheTradebookShowsTheReturnOnThePartSold()
        Assert.Equal(200, CInt(LorveRio.ichart.YahooAPI("^NSEI", 75, 1)))
        Dim portfolio = File.ReadAllText("portfolio.xml"), book = File.ReadAllText("tradebook.xml")
        Try
            File.WriteAllText("portfolio.xml", "<portfolio><YAHOO><symbol>TCS.NS</symbol><name>Tata Consultancy Services</name>" &
                              "<date>1/2/2024</date><price>50</price><quantity>100</quantity></YAHOO></portfolio>")
            Using f As New LorveRio.Form1
                f.Show()
                f.ListBox1.SelectedIndex = 1
                ' 30 of the 100 bought at 50 sold at 55: 150 gained on 1500.
                LocalDatabaseTests.AnswerOk(Sub() f.DeleteFromPortfolioToolStripMenuItem.PerformClick(), "3/1/2024,55,30")
                ' Selling more than the 70 left is refused and asked again; the second box is cancelled.
                Assert.Equal(3, LocalDatabaseTests.AnswerOk(Sub() f.DeleteFromPortfolioToolStripMenuItem.PerformClick(), "3/1/2024,55,150", ""))
                Assert.Equal("70", XDocument.Load("portfolio.xml").Root.Element("YAHOO").Element("quantity").Value)
                f.TableToolStripMenuItem2.PerformClick()
                Dim rows = f.DataGridView1.Rows
                Assert.Equal({"Total P/L", "150", "ROI", "10%"}, {rows(2).Cells(9).Value, rows(2).Cells(10).Value, rows(3).Cells(9).Value, rows(3).Cells(10).Value})
                ' Trades that nearly fill the screen still leave room for the two total rows.
                Dim trades = Screen.PrimaryScreen.Bounds.Height \ 22 - 1
                Dim trade = XDocument.Load("tradebook.xml").Root.Elements.Last
                File.WriteAllText("tradebook.xml", New XElement("tradebook", Enumerable.Repeat(trade, trades)).ToString)
                Assert.Equal(0, LocalDatabaseTests.AnswerOk(Sub() f.TableToolStripMenuItem2.PerformClick()))
                Assert.Equal({"Total P/L", CStr(150 * trades), "ROI", "10%"}, {rows(trades + 1).Cells(9).Value, rows(trades + 1).Cells(10).Value, rows(trades + 2).Cells(9).Value, rows(trades + 2).Cells(10).Value})
            End Using
        Finally
            File.WriteAllText("portfolio.xml", portfolio)
            File.WriteAllText("tradebook.xml", book)
        End Try
    End Sub
End Class
