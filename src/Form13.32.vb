' Handles the stocklist toolbar buttons and help menu items on Form13. Most handlers pass work to
' other forms (Form2, Form8, Form11, Form16), call another handler on this form, or open a web
' page in the default browser. Each handler wraps its body in Try, so any exception ends it
' silently. ToolStripButton44 resets the shared view flags and file settings before loading trade
' data, and ToolStripButton38 deletes a symbol through _metaLib by opening the directory, checking
' for the symbol, deleting it and closing the directory. Shared form fields such as database,
' numbase, pdata, charttop and tabletop decide which branch each handler takes.
Imports Newtonsoft.Json.Linq
Imports System.IO
Imports System.Security.Permissions
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports TradingTools

Partial Public Class Form13
    Inherits System.Windows.Forms.Form

#Region "Stocklist"

    ''' <summary>
    ''' Switches to the status-chart view of the buy list. If BackgroundWorker3 is busy, the click
    ''' only stops WebBrowser1.
    ''' </summary>
    Private Sub ToolStripButton44_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton44.Click

        Try

            WebBrowser1.Stop()
            If BackgroundWorker3.IsBusy <> True Then
                ' These flags matter elsewhere: while charttop is 1, ToolStripButton40 refuses to
                ' open the data table.
                charttop = 1
                tabletop = 0
                selchart = 3
                tabControl(3, 1, 0)
                clearselect()
                filename = "buylist.xml"
                ' Paging starts from the first set, with newset one setsize ahead, before
                ' GetTradeData(0) runs.
                nextset = 0
                newset = setsize
                allLines = "false"
                GetTradeData(0)
                ' The chart is sized to the browser minus 35 and 75 pixels, so an 800x600 browser
                ' gives a 765x525 chart.
                WebBrowser3.DocumentText = ChartPageBuilder.statuschart(WebBrowser3.Width - 35, WebBrowser3.Height - 75, 0, 0)
                ToolStripStatusLabel2.Text = "Last update " + Now.ToLocalTime
                DataGridView1.SendToBack()
                WebBrowser3.BringToFront()
                Panel13.BringToFront()
                ' The list is refreshed here only when autoscan is False.
                If autoscan = False Then
                    refreshlist()
                End If
            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub ToolStripButton37_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton37.Click

        ' Does the same as ToolStripButton22 by calling its handler directly.
        ToolStripButton22_Click(Me, e)

    End Sub

    Private Sub ToolStripButton38_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton38.Click

        Try

            ' For the YAHOO database, a delete request opens Form2 on its second tab instead of
            ' touching the stocklist.
            If database(numbase) = "YAHOO" Then
                Form2.Show()
                Form2.TabControl1.SelectTab(1)
            Else
                ' Stops early when nothing is selected, because the delete needs
                ' ListBox1.SelectedItem.
                If ListBox1.SelectedIndex = -1 Then
                    MsgBox("Please click and select the symbol that you wish to delete from the stocklist below.", vbOKOnly + vbInformation, "Delete from stocklist")
                    Exit Sub
                End If

                'user decides to delete from stocklist
                Timer5.Enabled = False
                Dim mb As MsgBoxResult = MsgBox("You are about to delete " & ListBox1.SelectedItem & " from stock list." & vbCrLf & "If your data download application is running, please close it to prevent data corruption. Click OK to continue.", MsgBoxStyle.OkCancel, "Delete from stocklist")
                If mb = MsgBoxResult.Cancel Then
                    Exit Sub
                End If
                'delete symbol from stocklist
                Dim mydir As String
                Dim mysymbol As String
                Dim myerror As Integer

                ' Intraday data lives in realdir and any other pdata value uses eoddir.
                If pdata = ("Intraday") Then
                    mydir = realdir
                Else
                    mydir = eoddir
                End If

                mysymbol = ListBox1.SelectedItem
                ' Only a failing DeleteSecurity sets myerror. A symbol that is not in the
                ' directory leaves it 0, so the success message still appears.
                myerror = 0
                _metaLib.OpenDirectory(mydir, FileAccess.ReadWrite)
                If _metaLib.SymbolExists(mysymbol) Then
                    Try
                        _metaLib.DeleteSecurity(mysymbol)
                    Catch ex As Exception
                        myerror = 1
                    End Try
                End If
                ' The inner Catch lets CloseDirectory run even when the delete throws.
                _metaLib.CloseDirectory()

                If myerror = 1 Then
                    MsgBox("Unable to delete " + mysymbol + " from stocklist.", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Delete from stocklist")
                Else
                    ' LB4cancel is set before createlist rebuilds the list.
                    LB4cancel = True
                    createlist()
                    MsgBox(mysymbol + " deleted from stocklist.", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Delete from stocklist")
                    ' If createlist leaves ListBox1 empty, selecting index 0 throws and the outer
                    ' Catch ends the handler after the message.
                    ListBox1.SelectedIndex = 0
                End If

            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub ToolStripButton39_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton39.Click

        Try
            ' Button12's handler runs only when ichart.countlist(0) reports at least one entry.
            If ichart.countlist(0) > 0 Then
                Button12_Click(Me, e)
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub ToolStripButton40_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton40.Click

        Try
            ' VB's Or evaluates every condition, and any single one shows the message: no symbol,
            ' a chart or table on top, news showing, or no records.
            If currentsymbol = "" Or charttop = 1 Or tabletop = 1 Or news = 1 Or totalrecords = 0 Then
                MsgBox("Please open a chart to view data.", MsgBoxStyle.OkOnly + vbInformation, "Data table")
            Else
                ' The symbol starts as currentname. The non-Yahoo branches replace it with
                ' currentsymbol and pass a real data directory, while Yahoo or imported CSV data
                ' gets a folder label instead.
                Form11.symbol = currentname
                If database(numbase) = "YAHOO" Or importcsv = 1 Then
                    If pdata = ("Intraday") Then
                        Form11.mydir = "Yahoointra"
                    Else
                        Form11.mydir = "Yahooeod"
                    End If
                Else
                    If pdata = ("Intraday") Then
                        Form11.symbol = currentsymbol
                        Form11.mydir = realdir
                    Else
                        Form11.symbol = currentsymbol
                        Form11.mydir = eoddir
                    End If
                End If
                Form11.Show()
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub ToolStripButton46_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton46.Click

        Try
            Form8.Show()
            ' The form must be shown before its Button5 handler is called on it.
            Form8.Button5_Click(Me, e)
        Catch ex As Exception

        End Try

    End Sub

    Private Sub ToolStripButton47_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton47.Click

        Try
            Form8.Show()
            ' Tab index 2 is selected first. Removing the four tabs afterwards leaves only the
            ' selected page and any others not removed here.
            Form8.TabControl1.SelectTab(2)
            Form8.TabControl1.TabPages.Remove(Form8.TabPage1)
            Form8.TabControl1.TabPages.Remove(Form8.TabPage2)
            Form8.TabControl1.TabPages.Remove(Form8.TabPage4)
            Form8.TabControl1.TabPages.Remove(Form8.TabPage5)
        Catch ex As Exception

        End Try

    End Sub

    Private Sub ToolStripMenuItem39_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem39.Click

        Try
            ' Process.Start opens the address with the system's default handler, and any failure
            ' to launch is ignored.
            System.Diagnostics.Process.Start("https://www.metastock.com/lorverio2m")
        Catch ex As Exception
        End Try

    End Sub

    Private Sub FundamentalAnalysisToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FundamentalAnalysisToolStripMenuItem.Click

        Try
            'Fundamental analysis
            System.Diagnostics.Process.Start("https://www.investopedia.com/terms/f/fundamentalanalysis.asp")
        Catch ex As Exception
        End Try

    End Sub

    Private Sub ToolStripMenuItem40_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem40.Click

        Try
            'Tutorial
            System.Diagnostics.Process.Start("https://youtu.be/VXuXPQx0zpc")
        Catch ex As Exception
        End Try

    End Sub

    Private Sub ListOfDataVendorsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListOfDataVendorsToolStripMenuItem.Click

        Try
            'Data vendors
            System.Diagnostics.Process.Start("https://www.chartsoftware.example/Datavendors.html")
        Catch ex As Exception
        End Try

    End Sub


    Private Sub ToolStripButton48_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton48.Click

        Try
            Form16.Show()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Owner-draws a ListBox4 entry, switching to the highlight text brush for the current
    ''' database's row.
    ''' </summary>
    Private Sub ListBox4_DrawItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles ListBox4.DrawItem

        Try

            ' DrawBackground paints the selection colour for a selected row and the normal
            ' background otherwise.
            e.DrawBackground()
            Dim textBrush As Brush = SystemBrushes.ControlText
            Dim drawFont As Font = e.Font
            ' The ControlText brush set above is replaced at once, so ordinary rows are drawn in
            ' black with a regular-style copy of the row font.
            textBrush = Brushes.Black
            drawFont = New Font(drawFont.FontFamily, drawFont.Size, FontStyle.Regular)

            ' Only the row whose index equals numbase gets the highlight text brush, whether or
            ' not it is selected.
            If e.Index = numbase Then
                textBrush = SystemBrushes.HighlightText
                drawFont = New Font(drawFont.FontFamily, drawFont.Size, FontStyle.Regular)
            End If

            ' An index ListBox4 lacks (such as -1) throws, the Catch swallows it, and only the
            ' background is drawn.
            e.Graphics.DrawString(ListBox4.Items(e.Index).ToString, drawFont, textBrush, e.Bounds.X, e.Bounds.Y)
        Catch ex As Exception

        End Try

    End Sub

#End Region

End Class
