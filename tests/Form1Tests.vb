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
                f.TableToolStripMenuItem2.PerformClick()
                Dim rows = f.DataGridView1.Rows
                Assert.Equal({"Total P/L", "150", "ROI", "10%"}, {rows(2).Cells(9).Value, rows(2).Cells(10).Value, rows(3).Cells(9).Value, rows(3).Cells(10).Value})
            End Using
        Finally
            File.WriteAllText("portfolio.xml", portfolio)
            File.WriteAllText("tradebook.xml", book)
        End Try
    End Sub
End Class
