Imports LorveRio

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

End Class
