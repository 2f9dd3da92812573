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
End Class
