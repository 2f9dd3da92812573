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
End Class
