Imports System.Drawing

Public Class Form13Tests

    Public Sub New()
        ' The program reads its data files from the working folder; the build copies them beside it.
        Directory.SetCurrentDirectory(AppDomain.CurrentDomain.BaseDirectory)
    End Sub

    <Fact>
    Public Sub Form13ListsTheDatabasesExchangesAndStocksOfTheDataFiles()
        ' Created directly, without the start-up licence check; createlist is what Form13_Load calls.
        Using form As New LorveRio.Form13
            form.createlist()
            Assert.Equal({"YAHOO", "LOCAL"}, form.ListBox4.Items.Cast(Of String)())
            Assert.Contains("NSE-ALL", form.ComboBox1.Items.Cast(Of String)())
            Assert.Equal({"Reliance Industries", "Tata Consultancy Services", "Infosys", "HDFC Bank", "ITC"}, form.ListBox1.Items.Cast(Of String)())
            Assert.Equal(form.indicators.Length, form.CheckedListBox1.Items.Count)
        End Using
    End Sub

    <Fact>
    Public Sub Form13DrawsItsDatabaseNamesAndHighlightsOnlyTheCurrentOne()
        Using form As New LorveRio.Form13
            form.createlist()
            ' The list lays its rows out once it has a window handle.
            Dim box = form.ListBox4, shot As New Bitmap(box.Width, box.Height), handle = box.Handle
            box.DrawToBitmap(shot, New Rectangle(Point.Empty, box.Size))
            ' LOCAL, not the current database, is drawn in dark text on the white background.
            Dim row = box.GetItemRectangle(1)
            Assert.Contains(Enumerable.Range(row.Left, row.Width).SelectMany(Function(x) Enumerable.Range(row.Top, row.Height).Select(Function(y) shot.GetPixel(x, y).GetBrightness)), Function(b) b < 0.5)
        End Using
    End Sub

    <Fact>
    Public Sub TickingCustomIndicatorOpensForm15OnItsCustomIndicatorTab()
        Global.LorveRio.My.MyProject.Forms.Form13 = Nothing
        Dim chart = Global.LorveRio.My.MyProject.Forms.Form13, settings = Global.LorveRio.My.MyProject.Forms.Form15
        Try
            chart.createlist()
            chart.CheckedListBox1.SetItemChecked(Array.IndexOf(chart.indicators, "Custom Indicator"), True)
            ' With no chart loaded, the redraw that follows may end in a message box.
            LocalDatabaseTests.AnswerOk(Sub() chart.CheckedListBox1.SelectedIndex = Array.IndexOf(chart.indicators, "Custom Indicator"))
            Assert.True(settings.Visible)
            Assert.Equal(2, settings.TabControl1.SelectedIndex)
        Finally
            settings.Close()
            Global.LorveRio.My.MyProject.Forms.Form13 = Nothing
        End Try
    End Sub

    <Fact>
    Public Sub Form2OpensOnForm13sStockListWithoutAnError()
        Global.LorveRio.My.MyProject.Forms.Form13 = Nothing
        Try
            ' Once Form13 has loaded its list, its exchange is set.
            Global.LorveRio.My.MyProject.Forms.Form13.createlist()
            Using search As New LorveRio.Form2
                Assert.Equal(0, LocalDatabaseTests.AnswerOk(Sub() search.Show()))
                search.TextBox1.Text = "Infosys"
                Assert.Equal("INFY.NS", search.DataGridView1.Rows(0).Cells(0).Value)
            End Using
            ' Form13's exchange is searched from the first list on, and a blank line keeps its row on the delete tab.
            File.WriteAllLines("blankline.txt", {"AAPL,Apple Inc.", "", "IBM,International Business Machines"})
            Global.LorveRio.My.MyProject.Forms.Form13.exchange = "blankline.txt"
            Using search As New LorveRio.Form2
                search.Show()
                search.TextBox1.Text = "Apple"
                Assert.Equal("AAPL", search.DataGridView1.Rows(0).Cells(0).Value)
                Assert.Equal(0, LocalDatabaseTests.AnswerOk(Sub() search.TabControl1.SelectedTab = search.TabPage2))
                Assert.Equal(3, search.DataGridView2.RowCount)
            End Using
        Finally
            Global.LorveRio.My.MyProject.Forms.Form13 = Nothing
            File.Delete("blankline.txt")
        End Try
    End Sub

End Class
