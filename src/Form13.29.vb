' Runs a stock scan on a background worker and shows its buy and sell hits in two list boxes.
' scannersetup resets the result lists and the toolbar and starts BackgroundWorker1, whose DoWork
' handler calls stocker. stocker walks a symbol list, loads price data for each symbol from Yahoo
' or from local directories, passes it to checkme for analysis, and records the arrows checkme
' finds. Results and percentages go back through ReportProgress to ProgressChanged, which fills
' ListBox2 with buys and ListBox3 with sells. The progress bar's visibility serves as the running
' flag that blocks a second start.
Imports System.Threading
Imports System.Data.SqlClient
Imports System.IO
Imports System.Runtime.InteropServices
Partial Public Class Form13
    Inherits System.Windows.Forms.Form

    Public Function scannersetup(ByVal type As Integer, ByVal value As String)
        Dim Form3 As New Form3
        Try
            ' A visible progress bar is treated as a scan in progress, so returning here leaves
            ' the running worker and its shared lists untouched.
            If ToolStripProgressBar1.Visible Then
                MsgBox("Stock scanner is working. Please wait or stop it before starting a new scan.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
                Exit Function
            End If
            ' When scantype and the pdata mode disagree and numbase is not 0, RadioButton6_Click
            ' is run with no sender or event args before the scan starts. Both mismatched pairings
            ' lead to the same call.
            If scantype = 1 And numbase > 0 And pdata = "Intraday" Then
                RadioButton6_Click(Nothing, Nothing)
            ElseIf scantype = 0 And numbase > 0 And pdata = "Daily" Then
                RadioButton6_Click(Nothing, Nothing)
            End If

            ' Only type 2 starts a scan and returns 1. Any other type does nothing, and the
            ' function then returns Nothing, as it also does when an exception is swallowed below.
            If type = 2 Then
                If numbase = 0 Then
                    ' For numbase 0, dataends is called with the first stock symbol before the
                    ' worker starts.
                    Call MarketDataService.dataends(stocksymbol(0))
                End If

                pstop = 0
                With BackgroundWorker1
                    .WorkerReportsProgress = True
                    .WorkerSupportsCancellation = True
                    ToolStripButton15.Enabled = False
                    ToolStripButton14.Enabled = True
                    ToolStripProgressBar1.Visible = True
                    ToolStripStatusLabel1.Text = "Connecting.."
                    ' The result lists are cleared here, on the UI thread, before RunWorkerAsync,
                    ' because stocker only appends to them.
                    ListBox2.Items.Clear()
                    ListBox3.Items.Clear()
                    buylist.Clear()
                    selllist.Clear()
                    buyname.Clear()
                    sellname.Clear()
                    buydate.Clear()
                    buyprice.Clear()
                    Button14.Image = My.Resources.stopscanner
                    ' RunWorkerAsync returns at once, so stocker runs on a pool thread while the
                    ' rest of this block finishes.
                    .RunWorkerAsync()
                    With ToolStripStatusLabel1
                        If ToolStripProgressBar1.Visible = True Then
                            ' Example: a client width of 800 and a progress bar width of 100 give
                            ' (700 / 2) + 50 = 400 pixels for the status label.
                            .Width = ((Me.ClientRectangle.Width - ToolStripProgressBar1.Width) / 2) + 50
                        Else
                            .Width = (Me.ClientRectangle.Width / 2) + 150
                        End If
                    End With
                End With
                Return 1
            Else

            End If
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Runs on the worker thread from DoWork and copies scantype and tradetype into checkme, so
    ''' these must be set before RunWorkerAsync. c counts every symbol visited, including skipped
    ''' ones, and also indexes rawnames, so the names list must line up entry for entry with the
    ''' symbols.
    ''' </summary>
    Public Function stocker()
        Dim c As Integer = 0
        Dim s As Integer = 0
        Dim checker As Integer = 0
        Dim total2 As Integer
        Dim yahoodata As Object
        Dim analysis
        Dim buyarrow As Integer
        Dim symlist As New ArrayList
        Dim namelist As New ArrayList
        Dim rawlist As New ArrayList
        Dim rawnames As New ArrayList
        Try
            checkme.scantype = scantype : checkme.tradetype = tradetype
            ' scanlist 0 scans the stock list and 1 scans the watch list. Any other value, such as
            ' the -2 set below, leaves rawlist empty, so nothing is scanned.
            If scanlist = 0 Then
                If verify.active = 0 And numbase = 0 Then
                    ' At most the first 100 symbols are scanned.
                    rawlist.AddRange(stocksymbol.GetRange(0, Math.Min(100, stocksymbol.Count)))
                    rawnames.AddRange(stockname.GetRange(0, Math.Min(100, stockname.Count)))
                Else
                    rawlist.AddRange(stocksymbol)
                    rawnames.AddRange(stockname)
                End If
            ElseIf scanlist = 1 Then
                rawlist.AddRange(watchsymbol)
                rawnames.AddRange(watchname)
            End If
            Try
                checkme.StockList.Clear()
                ' Columns are added only while a table has none, so repeated runs clear the rows
                ' but keep the schema. Errors in this setup are ignored and the scan carries on.
                If checkme.StockList.Columns.Count = 0 Then
                    checkme.StockList.Columns.Add("symbol")
                    checkme.StockList.Columns.Add("name")
                    checkme.StockList.Columns.Add("franklin")
                    checkme.StockList.Columns("franklin").DataType = GetType(Decimal)
                End If
                checkme.uparrow.Clear()
                If checkme.uparrow.Columns.Count = 0 Then
                    checkme.uparrow.Columns.Add("symbol")
                    checkme.uparrow.Columns.Add("name")
                    checkme.uparrow.Columns.Add("buy")
                    checkme.uparrow.Columns.Add("franklin")
                    checkme.uparrow.Columns("buy").DataType = GetType(Decimal)
                End If
                checkme.downarrow.Clear()
                If checkme.downarrow.Columns.Count = 0 Then
                    checkme.downarrow.Columns.Add("symbol")
                    checkme.downarrow.Columns.Add("name")
                    checkme.downarrow.Columns.Add("sell")
                    checkme.downarrow.Columns.Add("franklin")
                    checkme.downarrow.Columns("sell").DataType = GetType(Decimal)
                End If
            Catch ex1 As Exception
            End Try

            If database(numbase) = "YAHOO" Then
                MarketDataService.badresults = 0
                For Each i In rawlist
                    If BackgroundWorker1.CancellationPending = True Then
                        Exit For
                    End If
                    ' Symbols containing a caret are skipped, but they are still counted in c and
                    ' in the progress.
                    Dim rex As New System.Text.RegularExpressions.Regex("\^")
                    Dim ree = rex.Match(i, 0)
                    If ree.Success Then

                        GoTo cont
                    End If
                    ' The scan gives up once more than 80 percent of attempts have failed and more
                    ' than ten symbols have been visited. For example, c = 20 with 17 bad results
                    ' gives 85, which clears rankstocks and requests cancellation.
                    If (MarketDataService.badresults / c * 100) > 80 And c > 10 Then
                        rankstocks = False
                        BackgroundWorker1.CancelAsync()

                        MsgBox("Unable to contact data server. Exiting scanner.", MsgBoxStyle.Exclamation)
                        Exit For
                    End If
                    ' scantype 1 fetches long ranges at "1d" or "5d" steps. scantype 0 fetches a
                    ' few days at 1, 2 or 5 minute steps and falls back to YahooScan with that
                    ' minute count when the first call does not return 200.
                    If scanperiod = 0 And scantype = 1 Then
                        yahoodata = MarketDataService.YahooPartner(i, "3y", "1d", "close")
                    ElseIf scanperiod = 1 And scantype = 1 Then
                        yahoodata = MarketDataService.YahooPartner(i, "12y", "5d", "close")
                    ElseIf scanperiod = 0 And scantype = 0 Then
                        yahoodata = MarketDataService.YahooPartner(i, "3d", "1m", "close")

                        If yahoodata <> 200 Then
                            yahoodata = MarketDataService.YahooScan(i, 1)
                        End If
                    ElseIf scanperiod = 1 And scantype = 0 Then
                        yahoodata = MarketDataService.YahooPartner(i, "6d", "2m", "close")
                        If yahoodata <> 200 Then
                            yahoodata = MarketDataService.YahooScan(i, 2)
                        End If
                    ElseIf scanperiod = 2 And scantype = 0 Then
                        yahoodata = MarketDataService.YahooPartner(i, "7d", "5m", "close")
                        If yahoodata <> 200 Then
                            yahoodata = MarketDataService.YahooScan(i, 5)
                        End If
                    End If
                    ' Any result other than 200 skips the analysis for this symbol.
                    If yahoodata <> 200 Then GoTo bumpout
                    ' analyze, ranklist and findarrows run in this order on the data the fetch
                    ' just loaded. findarrows returns 1 for a buy and 2 for a sell.
                    checkme.analyze()
                    checkme.ranklist(i, rawnames(c))
                    buyarrow = checkme.findarrows(i, rawnames(c))
                    If buyarrow = 1 Then
                        buylist.Add(i)
                        buyname.Add(rawnames(c))
                        ' datelst and closelst are read right after the fetch, so buydate and
                        ' buyprice stay aligned by index with buylist and buyname.
                        buydate.Add(MarketDataService.datelst())
                        buyprice.Add(MarketDataService.closelst())
                        ' The user state is "1,name" or "2,name", which ProgressChanged splits on
                        ' the comma. The percentage passed here is still the one left from the
                        ' previous symbol.
                        BackgroundWorker1.ReportProgress(checker, ("1," & rawnames(c)))
                    ElseIf buyarrow = 2 Then
                        selllist.Add(i)
                        sellname.Add(rawnames(c))
                        BackgroundWorker1.ReportProgress(checker, ("2," & rawnames(c)))
                    End If


bumpout:
cont:
                    c += 1
                    ' The percentage is converted to Integer on assignment; for example, symbol 1
                    ' of 3 gives 33.33, which is stored as 33.
                    checker = ((c * 100) / rawlist.Count)
                    BackgroundWorker1.ReportProgress(checker)
                    ' Waits half a second between symbols, including skipped ones.
                    Thread.Sleep(500)
                Next
            Else
                If BackgroundWorker1.CancellationPending = True Then
                    GoTo stopper
                End If
                ' Sources other than Yahoo are read from directories: scantype 0 uses realdir
                ' through metascan, and scantype 1 uses eoddir through fullscan.
                If scantype = 0 Then
                    If realdir = "" Then
                        MsgBox("The real-time data directory is empty. Intraday scanning is not possible.", MsgBoxStyle.Exclamation)
                        GoTo stopper
                    End If
                    For Each i In rawlist
                        If BackgroundWorker1.CancellationPending = True Then
                            GoTo stopper
                        End If
                        yahoodata = MarketDataService.metascan(i, realdir)
                        If yahoodata <> 200 Then GoTo bumpout2
                        ' Periods 1 and 2 call scantime with 2 and 5 after the load, while period
                        ' 0 uses the data as loaded.
                        If scanperiod = 1 Then
                            Call MarketDataService.scantime(2, 1)
                        End If

                        If scanperiod = 2 Then
                            Call MarketDataService.scantime(5, 1)
                        End If
                        checkme.analyze()
                        checkme.ranklist(i, rawnames(c))
                        buyarrow = checkme.findarrows(i, rawnames(c))
                        If buyarrow = 1 Then
                            buylist.Add(i)
                            buyname.Add(rawnames(c))
                            buydate.Add(MarketDataService.datelst())
                            buyprice.Add(MarketDataService.closelst())
                            ' This branch reports the symbol rather than the name to the list
                            ' boxes.
                            BackgroundWorker1.ReportProgress(checker, ("1," & i))
                        ElseIf buyarrow = 2 Then
                            selllist.Add(i)
                            sellname.Add(rawnames(c))
                            BackgroundWorker1.ReportProgress(checker, ("2," & i))
                        End If
bumpout2:
                        c += 1
                        ' No ReportProgress follows here, so in this branch the bar moves only
                        ' when a buy or sell is reported.
                        checker = ((c * 100) / rawlist.Count)
                    Next
                End If
                If scantype = 1 Then
                    For Each i In rawlist
                        If BackgroundWorker1.CancellationPending = True Then
                            GoTo stopper
                        End If
                        If eoddir = "" Then
                            MsgBox("The end-of-day data directory is empty. Intraday scanning is not possible.", MsgBoxStyle.Exclamation)
                            GoTo stopper
                        End If
                        yahoodata = MarketDataService.fullscan(i, eoddir)
                        If yahoodata <> 200 Then GoTo bumpout3

                        If scanperiod = 1 Then
                            Call MarketDataService.scantime(2, 0)
                        End If

                        If scanperiod = 2 Then
                            Call MarketDataService.scantime(5, 0)
                        End If
                        checkme.analyze()
                        checkme.ranklist(i, rawnames(c))
                        buyarrow = checkme.findarrows(i, rawnames(c))
                        If buyarrow = 1 Then
                            buylist.Add(i)
                            buyname.Add(rawnames(c))
                            buydate.Add(MarketDataService.datelst())
                            buyprice.Add(MarketDataService.closelst())
                            BackgroundWorker1.ReportProgress(checker, ("1," & i))
                        ElseIf buyarrow = 2 Then
                            selllist.Add(i)
                            sellname.Add(rawnames(c))
                            BackgroundWorker1.ReportProgress(checker, ("2," & i))
                        ElseIf buyarrow = -1 Then
                            ' A -1 from findarrows sets scanlist to -2, which makes the next
                            ' stocker run build an empty symbol list. The current loop still
                            ' continues.
                            scanlist = -2
                        End If
bumpout3:
                        c += 1
                        checker = ((c * 100) / rawlist.Count)
                    Next
                End If
            End If
' All cancellation and empty-directory paths jump here and leave the method without further
' reporting.
stopper:

        Catch ex As Exception
            ' Any exception, including an index error when rawnames is shorter than rawlist, ends
            ' the whole scan with a message.
            MsgBox("Stock scanner stopped: " & ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Function
    ''' <summary>
    ''' Adds a symbol to the buy list box for type 1 or to the sell list box for type 2, and ignores
    ''' other types. It touches the controls directly, so it has to be called on the UI thread.
    ''' </summary>
    Public Function scanresult(ByVal type As Integer, ByVal sym As String)
        Try


            If type = 1 Then
                ListBox2.Items.Add(sym)
            ElseIf type = 2 Then
                ListBox3.Items.Add(sym)
            End If
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Runs stocker on the worker thread, and any exception it lets through is discarded.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Try
            stocker()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' ProgressChanged is raised on the thread that started the worker, which allows the list boxes
    ''' and progress bar to be updated here.
    ''' </summary>
    Private Sub BackgroundWorker1_ProgressChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged
        Try
            ' A Nothing user state, which comes from the plain ReportProgress(checker) calls,
            ' becomes an empty string. itemlist(0) is then empty, so only the percentage is shown.
            Dim itemlist() As String = (DirectCast(e.UserState, String) & "").Split(",")
            If itemlist(0) <> "" Then
                If CInt(itemlist(0)) = 1 Then
                    ' Only the text between the first and second comma is added, so a name that
                    ' itself contains a comma appears cut short.
                    ListBox2.Items.Add(itemlist(1))
                ElseIf CInt(itemlist(0)) = 2 Then
                    ListBox3.Items.Add(itemlist(1))
                Else
                End If
            End If
            ToolStripProgressBar1.Value = e.ProgressPercentage
            ToolStripStatusLabel1.Text = e.ProgressPercentage & "% complete"
        Catch
        End Try
    End Sub


End Class
