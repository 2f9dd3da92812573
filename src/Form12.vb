''' <summary>
''' Ranked stocks of the last scan: checkme.StockList in the order of its DefaultView, which the
''' caller's rankresult sorts by "franklin Desc". The rows are copied each time the form is shown,
''' because the next scan refills StockList from its worker thread.
''' </summary>
Public Class Form12

    Public Shadows Sub Show()
        DataGridView1.DataSource = checkme.StockList.DefaultView.ToTable()
        MyBase.Show()
        BringToFront()
    End Sub
End Class
