Imports System.Xml.Linq
Imports LorveRio

''' <summary>
''' Form9 ("Add to tradebook") and Form17 (Form13's backtest), through the forms' default instances
''' as their callers use them.
''' </summary>
Public Class TradebookTests

    Public Sub New()
        ' The program reads its data files from the working folder; the build copies them beside it.
        Directory.SetCurrentDirectory(AppDomain.CurrentDomain.BaseDirectory)
    End Sub

    <Fact>
    Public Sub Form9AddsATradeToTheTradebookAndForm4ListsIt()
        Dim saved = File.ReadAllText("tradebook.xml")
        Dim caller = Global.LorveRio.My.MyProject.Forms.Form4
        Try
            ' Form4 on the LOCAL database (database.xml), as Form5 opens it.
            caller.numbase = 1
            caller.eoddir = "MetaStock/eod"
            caller.realdir = "MetaStock/intraday"
            caller.charttype = 1
            caller.Show()
            Dim before = caller.ListBox7.Items.Count

            Dim dialog = Global.LorveRio.My.MyProject.Forms.Form9
            dialog.dbase = "LOCAL"
            dialog.currentname = "Tata & Sons"
            dialog.currentsymbol = "TCS"
            dialog.Show()
            dialog.DateTimePicker1.Value = New Date(2016, 3, 7)
            dialog.DateTimePicker2.Value = New Date(2016, 4, 11)
            dialog.TextBox1.Text = "50"
            dialog.TextBox2.Text = "55.5"
            dialog.TextBox3.Text = "100"
            dialog.Button1.PerformClick()

            Dim trade = XDocument.Load("tradebook.xml").Root.Elements("LOCAL").Last
            Assert.Equal({"TCS", "Tata & Sons", "3/7/2016", "50", "100", "4/11/2016", "55.5", "100"},
                         {"symbol", "name", "buydate", "buyprice", "buyquantity", "selldate", "sellprice", "sellquantity"}.Select(Function(n) trade.Element(n).Value).ToArray)
            Assert.Equal(before + 1, caller.ListBox7.Items.Count)
            ' Form4 lists the tradebook by symbol.
            Assert.Equal("TCS", caller.ListBox7.Items(before))
        Finally
            File.WriteAllText("tradebook.xml", saved)
            caller.Close()
        End Try
    End Sub

    <Fact>
    Public Sub Form17StartsForm13sBacktestBarsBackFromTheEnd()
        Dim folder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MetaStock", "eod")
        Assert.Equal(200, CInt(ichart.getarray("TCS", folder)))
        Dim chart = Global.LorveRio.My.MyProject.Forms.Form13
        Try
            ' Form13's tutorial starts the backtest without showing Form17.
            chart.backtips = 1
            Global.LorveRio.My.MyProject.Forms.Form17.Button1_Click(chart, EventArgs.Empty)
            Dim bars = Math.Min(100, ichart.countlist(0) - 160)
            Assert.True(bars > 0)
            Assert.Equal(bars, chart.stepback)
            Assert.Equal(bars, chart.offsetrecords)
            Assert.True(chart.Timer10.Enabled)
        Finally
            chart.Timer10.Enabled = False
            chart.backtips = 0
        End Try
    End Sub

End Class
