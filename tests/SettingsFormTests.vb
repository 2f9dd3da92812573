Imports System.Xml
Imports LorveRio

''' <summary>
''' Form8 (chart settings, adding a database) and Form15 (CSV import for Form13), each in a
''' scratch working folder holding copies of the program's data files.
''' </summary>
Public Class SettingsFormTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for every test, so the Guid gives each test its own scratch
    ''' folder and no test sees another's writes.
    ''' </summary>
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "settingsformtests" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Recorded before the constructor changes the working folder, so Dispose can put it back.
    ''' </summary>
    Private ReadOnly oldDir As String = Directory.GetCurrentDirectory()

    ''' <summary>
    ''' File.Copy throws if any listed file is missing beside the test binaries, so a test fails
    ''' here before any form opens.
    ''' </summary>
    Public Sub New()
        Dim bin = AppDomain.CurrentDomain.BaseDirectory
        Directory.CreateDirectory(Path.Combine(dir, "MetaStock", "eod"))
        Directory.CreateDirectory(Path.Combine(dir, "Database"))
        For Each f In {"settings.xml", "database.xml", "index.xml", "portfolio.xml", "watchlist.xml", "tradebook.xml", "buylist.xml", Path.Combine("Database", "NSE.txt")}
            File.Copy(Path.Combine(bin, f), Path.Combine(dir, f))
        Next
        For Each f In Directory.GetFiles(Path.Combine(bin, "MetaStock", "eod"))
            File.Copy(f, Path.Combine(dir, "MetaStock", "eod", Path.GetFileName(f)))
        Next
        ' Switched last, because the copies above read from the binaries folder; from here the
        ' forms' relative paths such as "settings.xml" resolve to the copies and the originals
        ' stay untouched.
        Directory.SetCurrentDirectory(dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Restored before the recursive delete, so later tests resolve relative paths against the
        ' original folder; the delete also removes whatever the test wrote.
        Directory.SetCurrentDirectory(oldDir)
        Directory.Delete(dir, True)
    End Sub

    <Fact>
    Public Sub Form8SavesTheEodChartSettingsWhereTheChartsReadThem()
        Dim form As New Form8
        form.Show()
        ' The save goes under settings/LOCAL, the node the query below reads.
        form.dbase = "LOCAL"
        form.NumericUpDown1.Value = 9
        form.NumericUpDown5.Value = 60
        form.CheckBox2.Checked = False
        form.Button1.PerformClick()
        form.Close()

        ' The query of the chart code (Form4.19, Form13.7): exactly one settings/<database>/EODcharts.
        Dim xd As New XmlDocument
        xd.Load("settings.xml")
        Dim nodes = xd.SelectNodes("settings/LOCAL/EODcharts")
        Assert.Equal(1, nodes.Count)
        Assert.Equal("9", nodes(0)("ema1").InnerText)
        ' ema2 was not touched, so it keeps 26.
        Assert.Equal("26", nodes(0)("ema2").InnerText)
        Assert.Equal(60, CInt(nodes(0)("height").InnerText))
        Assert.Equal("False", nodes(0)("simulate").InnerText)
        ' YAHOO's node still holds 12, so the save changed only LOCAL's node.
        Assert.Equal("12", xd.SelectSingleNode("settings/YAHOO/EODcharts/ema1").InnerText)
    End Sub

    <Fact>
    Public Sub Form8AddsALocalDatabaseToDatabaseXml()
        Dim form As New Form8
        form.Show()
        ' Called with the form as sender, the handler opens the add-database page; the second
        ' call, with Button5 as sender, saves the entry.
        form.Button5_Click(form, EventArgs.Empty)
        Assert.Same(form.TabPage5, form.TabControl1.SelectedTab)
        form.TextBox1.Text = "NSEDATA"
        ' An absolute path inside the working folder, which is stored as "MetaStock/eod":
        ' relative, with forward slashes.
        form.TextBox2.Text = Path.Combine(dir, "MetaStock", "eod")
        form.Button5_Click(form.Button5, EventArgs.Empty)
        form.Close()

        ' Read as the main windows list the databases and Form5 finds their folders.
        Dim xd As New XmlDocument
        xd.Load("database.xml")
        Dim db = xd.GetElementsByTagName("database").Item(0)
        ' The new entry is appended after the two databases already in the copied file.
        Assert.Equal({"YAHOO", "LOCAL", "NSEDATA"}, db.ChildNodes.Cast(Of XmlNode).Select(Function(n) n.Name).ToArray())
        Assert.Equal("MetaStock/eod", db("NSEDATA")("eod").InnerText)
        ' No intraday folder was given, so the element is written empty.
        Assert.Equal("", db("NSEDATA")("intraday").InnerText)
    End Sub

    <Fact>
    Public Sub Form15ImportsACsvThatIchartCharts()
        ' Semicolon-separated minute bars, two per day, with the day first in each date, so
        ' "4/1/2021" is 4 January 2021.
        File.WriteAllLines("prices.csv", {"Date;Time;Open;High;Low;Close;Volume",
                                          "4/1/2021;9:15;100;102;99;101;1000",
                                          "4/1/2021;9:16;101;103;100;102;1100",
                                          "5/1/2021;9:15;102;104;101;103;1200",
                                          "5/1/2021;9:16;103;105;102;104;1300"})
        Dim form As New Form15
        form.dbase = "LOCAL"
        form.ndbase = 1
        form.Show()
        form.TabControl1.SelectTab(1)
        form.TextBox3.Text = Path.Combine(dir, "prices.csv")
        form.ComboBox1.SelectedIndex = 1
        form.ComboBox3.SelectedIndex = 1
        form.NumericUpDown1.Value = 3
        form.TextBox4.Text = "Prices"
        ' Form15 is opened from Form13, which has read its databases and lists by then.
        LorveRio.My.MyProject.Forms.Form13.createlist()
        Assert.Equal(0, LocalDatabaseTests.AnswerOk(Sub() form.Button3.PerformClick()))
        Dim main As Form13 = LorveRio.My.MyProject.Forms.Form13
        ' RefreshCSV loads the chart in the background; let it finish before loading again.
        Dim until = Now.AddSeconds(30)
        ' At most 30 seconds; DoEvents lets the worker's completion events run on this thread, and
        ' the sleep keeps the loop from spinning.
        While main.BackgroundWorker3.IsBusy And Now < until
            System.Windows.Forms.Application.DoEvents()
            Threading.Thread.Sleep(50)
        End While

        ' After the import, Form13 is flagged for CSV data on the LOCAL eod folder, under the name
        ' typed into TextBox4.
        Assert.Equal(1, CInt(main.importcsv))
        Assert.Equal("MetaStock/eod", CStr(main.eoddir))
        Assert.Equal("Prices", main.currentname)
        ' A second, direct load of the import, which returns 200 on success.
        Assert.Equal(200, CInt(ichart.ImportCSV(0)))
        ' Three of the four bars are kept: the first is dated 2021-01-04, and the third closes at
        ' 104, the close on the file's last line.
        Assert.Equal(3, ichart.countlist(0))
        Assert.Equal("2021-01-04", ichart.datelst(0))
        Assert.Equal(104.0, CDbl(ichart.closelst(2)))
    End Sub

End Class
