Imports LorveRio
Imports LorveRio.My
Imports System.Windows.Forms

<Collection("DataServer")>
Public Class ScreenerTests

    ''' <summary>The sample end-of-day MetaStock folder that the build copies beside the tests.</summary>
    Private Shared ReadOnly Eod As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MetaStock", "eod")

    <Fact>
    Public Sub Form12ShowsTheStocksRankedByTheirLastFranklinValue()
        ' The same steps as Form4's end-of-day scan followed by its rankresult.
        checkme.rankby = 0
        Dim list As System.Data.DataTable = checkme.StockList
        list.Clear()
        If list.Columns.Count = 0 Then
            list.Columns.Add("symbol")
            list.Columns.Add("name")
            list.Columns.Add("franklin", GetType(Decimal))
        End If
        For Each sym In {"TCS", "INFY", "RELIANCE", "HDFCBANK"}
            Assert.Equal(200, MarketDataService.scandata(sym, Eod, 0))
            checkme.analyze_old()
            checkme.ranklist(sym, sym & " Ltd")
        Next
        list.DefaultView.Sort = "franklin Desc"

        Dim form As New Form12
        form.Show()
        Dim shown = form.DataGridView1.Rows.Cast(Of System.Windows.Forms.DataGridViewRow)().Select(Function(r) r.Cells("symbol").Value).ToArray()
        form.Close()
        Assert.Equal(New Object() {"RELIANCE", "HDFCBANK", "TCS", "INFY"}, shown)
    End Sub

    <Fact>
    Public Sub ResultTakesARisingFranklinValueInsideTheRangeOrRisingStrongly()
        ' TCS ends with Franklin values -1.849, -1.593, -1.333: two rises of 13.8% and 16.3%.
        Assert.Equal(200, MarketDataService.scandata("TCS", Eod, 0))
        checkme.analyze_old()
        checkme.scantype = 1
        checkme.trend = 0
        checkme.highcut = -1.3
        checkme.lowcut = -1.4
        Assert.Equal(1, CInt(checkme.result()))
        checkme.highcut = -1.4
        checkme.lowcut = -2
        Assert.Equal(0, CInt(checkme.result()))

        checkme.trend = 1
        checkme.ndays = 2
        checkme.strength = 10
        Assert.Equal(1, CInt(checkme.result()))
        checkme.strength = 15
        Assert.Equal(0, CInt(checkme.result()))
    End Sub

    ''' <summary>Pumps messages until the screen's BackgroundWorker is done (at most a minute).</summary>
    Private Shared Sub WaitFor(worker As System.ComponentModel.BackgroundWorker)
        Dim until = Now.AddSeconds(60)
        While worker.IsBusy And Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        End While
        Application.DoEvents()
    End Sub

    <Fact>
    Public Sub Form3ScreensForm1sStocksFromTheStandInAndRanksThemInForm12()
        ' The splash screen loads the default index before Form1 opens.
        Assert.Equal(200, CInt(ichart.YahooAPI("^NSEI", 75, 1)))
        ' A fresh Form1, as at start-up; the scan rewrites buylist.xml.
        MyProject.Forms.Form1 = Nothing
        Dim main = MyProject.Forms.Form1, saved = File.ReadAllText("buylist.xml")
        Try
            main.Show()
            Dim screen As New Form3
            screen.Show()
            screen.TextBox1.Text = "-10,10"
            screen.Button1.PerformClick()
            WaitFor(main.BackgroundWorker1)
            Assert.Equal({"Tata Consultancy Services", "Infosys", "HDFC Bank"}, main.ListBox2.Items.Cast(Of String))
            Assert.Empty(main.ListBox3.Items)
            Assert.Equal("Tata Consultancy Services", main.ListBox1.Items(0))
            Assert.Equal(5, MyProject.Forms.Form12.DataGridView1.RowCount)
        Finally
            main.Close()
            File.WriteAllText("buylist.xml", saved)
        End Try
    End Sub

    <Fact>
    Public Sub Form6ScansForm4sIntradayFolderAndKeepsItsStockList()
        Assert.Equal(200, CInt(ichart.YahooAPI("^NSEI", 75, 1)))
        ' Form4 on the LOCAL database, as Form5 opens it; the scan rewrites buylist.xml.
        Dim saved = File.ReadAllText("buylist.xml")
        Try
            Dim main = LocalDatabaseTests.OpenLocalForm4()
            main.ToolStripButton15.PerformClick()
            Dim screen = MyProject.Forms.Form6
            screen.RadioButton1.Checked = True
            screen.RadioButton4.Checked = True
            screen.Button1.PerformClick()
            WaitFor(main.BackgroundWorker1)
            Assert.Equal({"Reliance Industries", "Infosys"}, main.ListBox2.Items.Cast(Of String))
            Assert.Equal({"Tata Consultancy Services"}, main.ListBox3.Items.Cast(Of String))
            ' Ranked by the last Franklin value of the intraday bars.
            Assert.Equal({"HDFC Bank", "Infosys", "Tata Consultancy Services", "Reliance Industries"}, main.ListBox1.Items.Cast(Of String))
        Finally
            MyProject.Forms.Form12.Close()
            MyProject.Forms.Form4.Close()
            MyProject.Forms.Form1.Close()
            File.WriteAllText("buylist.xml", saved)
        End Try
    End Sub

    <Fact>
    Public Sub Form18ScreensForm13sLocalDatabase()
        ' As Form15 opens LOCAL; Form13 is not shown, since closing it ends the program. A fresh
        ' Form13 and new arrow tables, which the scan gives its columns; it rewrites buylist.xml.
        MyProject.Forms.Form13 = Nothing
        checkme.uparrow = New System.Data.DataTable("buylist")
        checkme.downarrow = New System.Data.DataTable("selllist")
        Dim main = MyProject.Forms.Form13, saved = File.ReadAllText("buylist.xml")
        Try
            main.numbase = 1
            main.eoddir = Eod
            main.LB4cancel = True
            main.createlist()
            MyProject.Forms.Form18.Show()
            MyProject.Forms.Form18.Button1.PerformClick()
            WaitFor(main.BackgroundWorker1)
            Assert.Equal({"Infosys", "Tata Consultancy Services", "Reliance Industries"}, main.ListBox2.Items.Cast(Of String))
            Assert.Equal({"HDFC Bank"}, main.ListBox3.Items.Cast(Of String))
            Assert.Equal({"Reliance Industries", "HDFC Bank", "Tata Consultancy Services", "Infosys"}, main.ListBox1.Items.Cast(Of String))
        Finally
            MyProject.Forms.Form13 = Nothing
            File.WriteAllText("buylist.xml", saved)
        End Try
    End Sub

    <Fact>
    Public Sub Form18TrialScanOfForm13sShortStockList()
        ' Not licensed, Form13 scans at most the first 100 stocks of the YAHOO list, here all five.
        MyProject.Forms.Form13 = Nothing
        checkme.uparrow = New System.Data.DataTable("buylist")
        checkme.downarrow = New System.Data.DataTable("selllist")
        Dim main = MyProject.Forms.Form13, saved = File.ReadAllText("buylist.xml")
        Try
            main.createlist()
            MyProject.Forms.Form18.Show()
            MyProject.Forms.Form18.Button1.PerformClick()
            WaitFor(main.BackgroundWorker1)
            Assert.Equal({"HDFC Bank", "Infosys"}, main.ListBox2.Items.Cast(Of String))
            Assert.Equal({"ITC", "Reliance Industries", "Tata Consultancy Services"}, main.ListBox3.Items.Cast(Of String))
        Finally
            MyProject.Forms.Form13 = Nothing
            File.WriteAllText("buylist.xml", saved)
        End Try
    End Sub

End Class
