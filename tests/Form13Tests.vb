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

End Class
