Imports System.Windows.Forms

''' <summary>
''' Joining the DataServer collection makes xUnit start the shared DataServerFixture before this
''' class runs and keeps these tests from running alongside the collection's other classes.
''' </summary>
<Collection("DataServer")>
Public Class ExcelTests

    ''' <summary>
    ''' The fixture is taken only so that it is created first; it is not kept.
    ''' </summary>
    Public Sub New(server As DataServerFixture)
        ' The program reads its data files from the working folder; the build copies them beside it.
        Directory.SetCurrentDirectory(AppDomain.CurrentDomain.BaseDirectory)
    End Sub

    ''' <summary>
    ''' 'Open in Excel' on Form1's portfolio table and on Form13's tradebook table shows the table, headers in row 1,
    ''' in the Excel stand-in's window.
    ''' </summary>
    <Fact>
    Public Sub OpenInExcelShowsForm1sAndForm13sTableInTheExcelWindow()
        ' Both files are read before being overwritten so the Finally puts them back even when an
        ' assertion fails.
        Dim portfolio = File.ReadAllText("portfolio.xml"), tradebook = File.ReadAllText("tradebook.xml")
        Try
            ' A single holding, so the portfolio grid's first cell is TCS.NS.
            File.WriteAllText("portfolio.xml", "<portfolio><YAHOO><symbol>TCS.NS</symbol><name>Tata Consultancy Services</name><date>3/7/2016</date><price>2500</price><quantity>10</quantity></YAHOO></portfolio>")
            ' A single closed trade, so the tradebook grid's first cell is INFY.NS.
            File.WriteAllText("tradebook.xml", "<tradebook><YAHOO><symbol>INFY.NS</symbol><name>Infosys</name><buydate>3/7/2016</buydate><buyprice>50</buyprice><buyquantity>100</buyquantity><selldate>4/11/2016</selldate><sellprice>55</sellprice><sellquantity>100</sellquantity></YAHOO></tradebook>")
            ' The splash screen loads the default index before Form1 opens.
            Assert.Equal(200, CInt(LorveRio.ichart.YahooAPI("^NSEI", 75, 1)))
            Using f As New LorveRio.Form1
                f.Show()
                f.ViewPortfolioToolStripMenuItem.PerformClick()
                Assert.Equal("TCS.NS", f.DataGridView1(0, 0).Value)
                AssertShown(f.DataGridView1, AddressOf f.OpenInExcelToolStripMenuItem.PerformClick)
            End Using
            Using f As New LorveRio.Form13
                f.Show()
                f.tradebook_table()
                Assert.Equal("INFY.NS", f.DataGridView1(0, 0).Value)
                AssertShown(f.DataGridView1, Sub() f.OpenInExcel())
            End Using
        Finally
            File.WriteAllText("portfolio.xml", portfolio)
            File.WriteAllText("tradebook.xml", tradebook)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the open action, then compares the newest window titled Excel against the table: its
    ''' sheet's row 0 must hold the column headers and row r + 1 must hold table row r, cell by
    ''' cell, before the window is closed.
    ''' </summary>
    Private Shared Sub AssertShown(table As DataGridView, openInExcel As Action)
        openInExcel()
        ' Last picks the most recently opened window with that title, and throws if there is none.
        Dim window = Application.OpenForms.Cast(Of Form).Last(Function(w) w.Text = "Excel")
        ' Single throws unless the window holds exactly one grid.
        Dim sheet = window.Controls.OfType(Of DataGridView).Single
        ' Null cells are compared as empty strings, so an empty cell matches in either grid.
        Dim text = Function(v As Object) If(v Is Nothing, "", v.ToString)
        Assert.Equal(table.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.HeaderText), sheet.Rows(0).Cells.Cast(Of DataGridViewCell).Select(Function(c) text(c.Value)))
        For r = 0 To table.Rows.Count - 1
            ' The sheet is one row ahead of the table because its header occupies row 0.
            Assert.Equal(table.Rows(r).Cells.Cast(Of DataGridViewCell).Select(Function(c) text(c.Value)), sheet.Rows(r + 1).Cells.Cast(Of DataGridViewCell).Select(Function(c) text(c.Value)))
        Next
        window.Close()
    End Sub
End Class
