Imports System.Windows.Forms
Imports LorveRio.My

''' <summary>
''' The local MetaStock database: the sample folders (stubs/TradingTools/data) are copied beside the
''' program as MetaStock\eod and MetaStock\intraday, and database.xml names them for LOCAL.
''' </summary>
<Collection("DataServer")>
Public Class LocalDatabaseTests
    Private Shared ReadOnly Eod As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MetaStock", "eod")
    Private Shared ReadOnly Intraday As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MetaStock", "intraday")

    ''' <summary>
    ''' Clicks OK in the message and input boxes that open while action runs, first typing the next of answers
    ''' (the last again once they run out) into an input box, and returns how many it answered.
    ''' </summary>
    Friend Shared Function AnswerOk(action As Action, ParamArray answers() As String) As Integer
        Dim answered As Integer = 0, typed As Integer = 0
        Using t As New Timer With {.Interval = 200}
            AddHandler t.Tick, Sub()
                                   For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
                                       For Each b In f.Controls.OfType(Of Button).Where(Function(x) x.Text = "OK")
                                           Dim boxes = f.Controls.OfType(Of TextBox).ToList
                                           If answers.Length > 0 And boxes.Count > 0 Then
                                               boxes.ForEach(Sub(x) x.Text = answers(Math.Min(typed, answers.Length - 1)))
                                               typed += 1
                                           End If
                                           b.PerformClick()
                                           answered += 1
                                       Next
                                   Next
                               End Sub
            t.Start()
            action()
        End Using
        Return answered
    End Function

    ''' <summary>Needs Form4 (Form10 refreshes an open Form4 after deleting).</summary>
    <Fact>
    Public Sub Form10ListsAndDeletesASecurityOfACopyOfTheSampleFolder()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "lorverio-eod-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(dir)
        For Each f In Directory.GetFiles(Eod)
            File.Copy(f, Path.Combine(dir, Path.GetFileName(f)))
        Next
        Try
            Dim form As New LorveRio.Form10 With {.eoddirectory = dir, .intradaydirectory = Intraday}
            form.TabControl1.SelectTab(1)
            form.Show()
            Dim rows = form.DataGridView2.Rows.Cast(Of DataGridViewRow).ToList
            Assert.Equal({"RELIANCE", "TCS", "INFY", "HDFCBANK"}, rows.Select(Function(r) CStr(r.Cells(1).Value)))
            rows(1).Cells(0).Value = True
            AnswerOk(Sub() form.Button4.PerformClick())

            Dim folder As New TradingTools.MetaLib
            folder.OpenDirectory(dir, FileAccess.Read)
            Assert.Equal({"RELIANCE", "INFY", "HDFCBANK"}, folder.Securities.Select(Function(s) s.Symbol))
            folder.CloseDirectory()
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    ''' <summary>Needs ichart (the Yahooeod table shows the bars loaded there).</summary>
    <Fact>
    Public Sub Form11ShowsAStocksBarsFromTheSampleFolderAndFromIchart()
        Dim daily As New LorveRio.Form11 With {.symbol = "TCS", .mydir = Eod}
        daily.Show()
        Assert.Equal(262, daily.DataGridView1.RowCount)
        Assert.Equal("2024-01-01", daily.DataGridView1.Rows(0).Cells(0).Value)
        Dim intra As New LorveRio.Form11 With {.symbol = "TCS", .mydir = Intraday}
        intra.Show()
        Assert.Equal(150, intra.DataGridView1.RowCount)
        ' The last daily bar is the sum of that day's intraday bars, so both end on the same close.
        Assert.Equal(daily.DataGridView1.Rows(261).Cells(4).Value, intra.DataGridView1.Rows(149).Cells(4).Value)

        Assert.Equal(200, CInt(LorveRio.ichart.getarray("TCS", Eod)))
        Dim loaded As New LorveRio.Form11 With {.symbol = "Tata Consultancy Services", .mydir = "Yahooeod"}
        loaded.Show()
        Assert.Equal(LorveRio.ichart.countlist(0), loaded.DataGridView1.RowCount)
        Assert.Equal(daily.DataGridView1.Rows(261).Cells(4).Value, loaded.DataGridView1.Rows(loaded.DataGridView1.RowCount - 1).Cells(4).Value)
        daily.Close()
        intra.Close()
        loaded.Close()
    End Sub

    ''' <summary>Form13's portfolio table on LOCAL: a row per holding priced from the sample folder, then the totals.</summary>
    <Fact>
    Public Sub Form13sPortfolioTableTotalsTheHoldings()
        Dim saved = File.ReadAllText("portfolio.xml")
        Try
            File.WriteAllText("portfolio.xml", "<portfolio><LOCAL><symbol>TCS</symbol><name>Tata Consultancy Services</name>" &
                              "<date>1/2/2024</date><price>100</price><quantity>10</quantity></LOCAL></portfolio>")
            Using form As New LorveRio.Form13 With {.numbase = 1, .eoddir = Eod}
                form.createlist()
                ' Without the totals the click ends in a message box.
                Assert.Equal(0, AnswerOk(Sub() form.ToolStripButton27.PerformClick()))
                Dim rows = form.DataGridView1.Rows
                Assert.Equal({"Total P/L", "Total Investment", "Current Value", "ROI"}, {1, 2, 3, 4}.Select(Function(i) rows(i).Cells(9).Value))
                Assert.Equal({rows(0).Cells(10).Value, "1000", CStr(1000 + rows(0).Cells(10).Value)}, {1, 2, 3}.Select(Function(i) rows(i).Cells(10).Value))
                Assert.Equal("portfolio.xml", form.filename)
                ' Holdings that nearly fill the screen still leave room for the four total rows.
                Dim n = Screen.PrimaryScreen.Bounds.Height \ 22
                File.WriteAllText("portfolio.xml", "<portfolio>" & String.Concat(Enumerable.Repeat(XDocument.Load("portfolio.xml").Root.Elements.First.ToString, n)) & "</portfolio>")
                form.createlist()
                Assert.Equal(0, AnswerOk(Sub() form.ToolStripButton27.PerformClick()))
                Assert.Equal({"Total P/L", "Total Investment", "Current Value", "ROI"}, {n, n + 1, n + 2, n + 3}.Select(Function(i) rows(i).Cells(9).Value))
                Assert.Equal(CStr(1000 * n), rows(n + 1).Cells(10).Value)
            End Using
        Finally
            File.WriteAllText("portfolio.xml", saved)
        End Try
    End Sub

    ''' <summary>A fresh Form1, as at start-up (closing a Form4 creates a hidden one), where picking LOCAL shows Form5, whose OK opens Form4.</summary>
    Friend Shared Function OpenLocalForm4() As LorveRio.Form4
        MyProject.Forms.Form1 = Nothing
        MyProject.Forms.Form1.Show()
        MyProject.Forms.Form1.ListBox4.SelectedItem = "LOCAL"
        MyProject.Forms.Form5.Button1.PerformClick()
        Return MyProject.Forms.Form4
    End Function

    ''' <summary>Picking LOCAL in Form1 shows Form5, whose OK opens Form4.</summary>
    <Fact>
    Public Sub Form5OpensForm4OnTheLocalDatabase()
        ' The splash screen loads the default index before Form1 opens.
        Assert.Equal(200, CInt(LorveRio.ichart.YahooAPI("^NSEI", 75, 1)))
        Try
            Dim main = OpenLocalForm4()
            Assert.True(main.Visible)
            Assert.Equal("LOCAL", main.ListBox4.SelectedItem)
            Assert.Equal({"RELIANCE", "TCS", "INFY", "HDFCBANK"}, main.stocksymbol.Cast(Of String))
            ' Form4 charts the first security of the end-of-day folder.
            Assert.Equal("RELIANCE", main.currentsymbol)
            Assert.Equal("Reliance Industries", main.XyChartNETCtl.Title.Label)
        Finally
            MyProject.Forms.Form4.Close()
            MyProject.Forms.Form1.Close()
        End Try
    End Sub

    ''' <summary>Form4's intraday chart of the local database leads to the four split panes.</summary>
    <Fact>
    Public Sub Form4SplitsTheIntradayChartIntoFourLocalSecurities()
        Assert.Equal(200, CInt(LorveRio.ichart.YahooAPI("^NSEI", 75, 1)))
        Dim click = GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Try
            Dim main = OpenLocalForm4()
            click.Invoke(main.LinkLabel1, {EventArgs.Empty})
            Assert.True(main.LinkLabel4.Visible)
            ' The live chart plots the last day's 75 bars, from 09:15.
            Assert.Equal(0, AnswerOk(Sub() main.plotlive()))
            Assert.Equal({75, New Date(2024, 12, 31, 9, 15, 0).ToOADate}, {main.XyChartNETCtl.Profile(0).NumSamples, main.XyChartNETCtl.ChartData(0, 0)})
            click.Invoke(main.LinkLabel4, {EventArgs.Empty})
            main.SplitSearch("TCS", 2)
            main.SplitSearch("INFY", 3)
            main.SplitSearch("HDFCBANK", 4)
            Dim panes = {main.XyChartNETCtl1, main.XyChartNETCtl2, main.XyChartNETCtl3, main.XyChartNETCtl4}
            Assert.Equal({"Reliance Industries", "Tata Consultancy Services", "Infosys", "HDFC Bank"}, panes.Select(Function(p) p.Title.Label))
            ' Each pane charts the last day's 75 five-minute closes, the last at 15:25.
            Assert.All(panes, Sub(p) Assert.Equal(New Date(2024, 12, 31, 15, 25, 0).ToOADate, p.ChartData(74, 0)))
        Finally
            MyProject.Forms.Form4.Close()
            MyProject.Forms.Form1.Close()
        End Try
    End Sub
End Class
