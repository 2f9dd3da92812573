' Runs a stock scan on a background worker and shows its results on the form. scannersetup checks
' the user's input, clears the buy and sell lists and starts BackgroundWorker1, whose DoWork calls
' stocker with the form's scantype on the worker thread. stocker opens the data directory with
' _metaLib and keeps each usable symbol. For each one it runs MarketDataService.scandata and the
' checkme analysis, fills the parallel buy and sell lists, and sends symbols to the list boxes
' through scanresult. rankresult later rebuilds stocksymbol and stockname from checkme.StockList,
' sorted by franklin from high to low.
Imports XYChartNet
Imports XYChartNet.CoreClasses
Imports XYChartNet.XYChart
Imports XYChartNet.ExtraComponent
Imports XYChartNet.DataRepresent

Imports System.IO
Imports System.Text.RegularExpressions
Imports TradingTools
Imports System.ComponentModel

Partial Public Class Form4
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Directory paths passed to _metaLib.OpenDirectory and scandata; realdir is used for intraday
    ''' scans (scantype 0) and eoddir for end-of-day scans (scantype 1).
    ''' </summary>
    Public eoddir, realdir As Object


    ''' <summary>
    ''' Runs on the worker thread. y walks stocksymbol and stockname together so each kept symbol
    ''' keeps its own name, and x later walks report_symbol and report_name together.
    ''' </summary>
    Public Function stocker(ByVal scantype As Integer)
        Dim x As Integer = 0
        Dim y As Integer = 0
        Dim signal As Integer
        Dim result As Object
        Dim report_name As New ArrayList
        Dim report_symbol As New ArrayList


        Try
            ' Check checker case
            checkme.scantype = scantype
            ' Checked before any directory is opened, so a scan cancelled before it starts touches
            ' no files.
            If BackgroundWorker1.CancellationPending = True Then
                GoTo skip
            End If

            ' real-time data scan
            If scantype = 0 Then
                ' Only the intraday path has this empty-path guard; the end-of-day path opens
                ' eoddir without it.
                If realdir = "" Then
                    MsgBox("The real-time data directory is empty. Intraday scanning is not possible.", MsgBoxStyle.Exclamation)
                    GoTo skip
                End If
                _metaLib.OpenDirectory(realdir, IO.FileAccess.ReadWrite)
                For Each item In stocksymbol
                    Dim filecheck As Boolean = _metaLib.OpenSecuritySymbol(item)
                    If filecheck = True Then
                        report_symbol.Add(item)
                        report_name.Add(stockname.Item(y))
                    End If
                    ' y grows for every symbol, even one whose file did not open, because
                    ' stockname must be read at the same index as stocksymbol.
                    y = y + 1
                Next
                _metaLib.CloseDirectory()
                ' With no symbols the loop below never runs, so progress jumps straight to 100 and
                ' the percentage is never divided by a zero count.
                If report_symbol.Count = 0 Then
                    BackgroundWorker1.ReportProgress(100)
                End If

                Try
                    ' Clear removes rows but keeps columns, so on a repeat scan the first Add
                    ' throws for a column that already exists; the empty Catch lets the scan go on
                    ' with the columns it already has.
                    checkme.StockList.Clear()
                    checkme.StockList.Columns.Add("symbol")
                    checkme.StockList.Columns.Add("name")
                    checkme.StockList.Columns.Add("franklin")
                    ' A Decimal column makes the "franklin Desc" sort in rankresult numeric, so 10
                    ' ranks above 9 instead of below it as text.
                    checkme.StockList.Columns("franklin").DataType = GetType(Decimal)
                Catch ex As Exception

                End Try

                For Each item In report_symbol
                    If BackgroundWorker1.CancellationPending = True Then

                        GoTo skip
                    Else

                        result = MarketDataService.scandata(item, realdir, 0)
                        ' Only a result of 200 leads to analysis; any other result skips the
                        ' symbol but still counts toward progress.
                        If result = 200 Then

                            checkme.analyze_old()
                            'franklin value ranking

                            checkme.ranklist(item, report_name(x))

                            signal = checkme.result()
                            ' A signal of 1 records a buy and 2 a sell; any other value adds the
                            ' symbol to neither list.
                            If signal = 1 Then
                                buylist.Add(item)
                                buyname.Add(report_name(x))
                                buydate.Add(MarketDataService.datelst())
                                buyprice.Add(MarketDataService.closelst())
                                scanresult(1, item)
                            ElseIf signal = 2 Then
                                selllist.Add(item)
                                sellname.Add(report_name(x))
                                scanresult(2, item)
                            End If
                        End If
                        x = x + 1
                        ' "/" gives a Double that is converted when passed to ReportProgress; with
                        ' 3 symbols, x = 1 gives 33.33, reported as 33, and x = 3 gives 100.
                        Dim percentage = (x * 100) / report_symbol.Count
                        BackgroundWorker1.ReportProgress(percentage)
                    End If
                Next
            End If


            If scantype = 1 Then
                _metaLib.OpenDirectory(eoddir, IO.FileAccess.ReadWrite)

                For Each item In stocksymbol
                    Dim filecheck As Boolean = _metaLib.OpenSecuritySymbol(item)
                    If filecheck = True Then
                        _metaLib.SeekForFirstRecord()

                        ' After seeking to the first record, a symbol is kept only if it has more
                        ' than 85 price records.
                        If _metaLib.PriceRecordsLeft > 85 Then
                            report_symbol.Add(item)
                            report_name.Add(stockname.Item(y))
                        End If

                    End If
                    y = y + 1
                Next
                _metaLib.CloseDirectory()
                If report_symbol.Count = 0 Then
                    BackgroundWorker1.ReportProgress(100)
                End If

                Try
                    checkme.StockList.Clear()
                    checkme.StockList.Columns.Add("symbol")
                    checkme.StockList.Columns.Add("name")
                    checkme.StockList.Columns.Add("franklin")
                    checkme.StockList.Columns("franklin").DataType = GetType(Decimal)
                Catch ex As Exception

                End Try


                For Each item In report_symbol
                    If BackgroundWorker1.CancellationPending = True Then
                        GoTo skip
                    Else
                        result = MarketDataService.scandata(item, eoddir, 0)
                        If result = 200 Then
                            checkme.analyze_old()
                            'franklin value ranking

                            checkme.ranklist(item, report_name(x))

                            signal = checkme.result()
                            If signal = 1 Then
                                buylist.Add(item)
                                buyname.Add(report_name(x))
                                buydate.Add(MarketDataService.datelst())
                                buyprice.Add(MarketDataService.openlst())
                                scanresult(1, item)
                            ElseIf signal = 2 Then
                                selllist.Add(item)
                                sellname.Add(report_name(x))
                                scanresult(2, item)
                            End If
                        End If
                        x = x + 1
                        Dim percentage = (x * 100) / report_symbol.Count
                        BackgroundWorker1.ReportProgress(percentage)
                    End If
                Next
            End If

        Catch ex As Exception
            ' Any exception ends the whole scan, so symbols after the failing one are not scanned.
            MsgBox("Stock scanner stopped: " & ex.Message, MsgBoxStyle.Exclamation)
        End Try

skip:

    End Function

    ''' <summary>
    ''' Replaces stocksymbol and stockname with the rows of checkme.StockList, so a later stocker
    ''' run scans only those symbols, in rank order.
    ''' </summary>
    Public Function rankresult()

        Try
            ListBox1.Items.Clear()
            stocksymbol.Clear()
            stockname.Clear()
            franklinrank.Clear()
            ToolStripTextBox1.AutoCompleteCustomSource.Clear()
            ' The sort applies to DefaultView only; the loop reads the view, so franklinrank,
            ' ListBox1 and the two symbol lists all come out in the same descending order.
            checkme.StockList.DefaultView.Sort = "franklin Desc"

            For Each item As DataRowView In checkme.StockList.DefaultView
                franklinrank.Add(item("franklin"))
                ListBox1.Items.Add(item("name"))
                stocksymbol.Add(item("symbol"))
                stockname.Add(item("name"))
                ToolStripTextBox1.AutoCompleteCustomSource.Add(item("name"))

            Next

            If intra = 0 Then
                Form12.Show()
            End If

        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Sends a buy symbol (type 1) to ListBox2 and a sell symbol (type 2) to ListBox3; any other
    ''' type changes nothing.
    ''' </summary>
    Public Function scanresult(ByVal type As Integer, ByVal sym As String)

        Try
            ' The scan's worker thread hands the call to the form's thread.
            If InvokeRequired Then Return Invoke(New Func(Of Integer, String, Object)(AddressOf scanresult), type, sym)
            If type = 1 Then
                ListBox2.Items.Add(sym)
            ElseIf type = 2 Then
                ListBox3.Items.Add(sym)
            End If
        Catch ex As Exception
        End Try

    End Function

    Private Sub LinkLabel3_Click(sender As Object, e As EventArgs) Handles LinkLabel3.Click
        ToolStripButton15_Click(Me, e)
    End Sub

    ''' <summary>
    ''' scantype here is the form's value, read when the worker starts; scannersetup reads it too
    ''' but never sets it.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork


        Try
            stocker(scantype)
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' BackgroundWorker raises this on the thread that started it, so the progress bar and label
    ''' can be set here without Invoke.
    ''' </summary>
    Private Sub BackgroundWorker1_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged
        Try
            ToolStripProgressBar1.Value = e.ProgressPercentage
            ToolStripStatusLabel1.Text = e.ProgressPercentage & "% complete"

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns 1 when a scan starts and 0 when the input is rejected; when a scan is already
    ''' running or the type is not handled, it returns Nothing.
    ''' </summary>
    Public Function scannersetup(ByVal type As Integer, ByVal value As String)

        Try
            ' A visible progress bar serves as the busy flag, because every start path below makes
            ' it visible.
            If ToolStripProgressBar1.Visible = True Then
                MsgBox("Stock scanner is working. Please wait or stop it before starting a new scan.", MsgBoxStyle.Exclamation)
                Exit Function
            End If

            'scanner for stop-loss or utilities with single input value 
            If type = 1 And scantype = 0 Then
                Dim tmp() = value.Split(",")

                Dim invalidchar As New Regex("[^\.0-9]")
                Dim m As Match
                ' Matching starts at index 1, so the first character may be a minus sign: "-2.5"
                ' passes, while "-2a" fails on 'a'. An empty value makes startat larger than the
                ' string, which throws and lands in the outer Catch.
                m = invalidchar.Match(tmp(0), 1)
                If m.Success Then
                    MsgBox("Invalid input. Please enter a value between 0 and -10")
                    Return 0
                End If

                ' Accepts only values from -10 to 0 inclusive; for example "5" passes the
                ' character check but fails here.
                If CDbl(tmp(0)) <= 0 And CDbl(tmp(0)) >= -10 Then
                    checkme.cutoff = tmp(0)
                    pstop = 0
                    ' Both flags are set before RunWorkerAsync, since BackgroundWorker refuses
                    ' ReportProgress and cancellation when they are off.
                    BackgroundWorker1.WorkerReportsProgress = True
                    BackgroundWorker1.WorkerSupportsCancellation = True
                    ToolStripButton15.Enabled = False
                    ToolStripButton14.Enabled = True
                    ToolStripProgressBar1.Visible = True
                    ToolStripStatusLabel1.Text = "Connecting.."
                    ListBox2.Items.Clear()
                    ListBox3.Items.Clear()
                    ' The lists are cleared before the worker starts, so stocker adds to empty
                    ' lists and the buy lists stay aligned by index.
                    buylist.Clear()
                    selllist.Clear()
                    buyname.Clear()
                    sellname.Clear()
                    buydate.Clear()
                    buyprice.Clear()
                    buystat = 0
                    BackgroundWorker1.RunWorkerAsync()
                    With ToolStripStatusLabel1
                        If ToolStripProgressBar1.Visible = True Then
                            ' For example, a client width of 800 and a bar width of 100 give (800
                            ' - 100) / 2 + 50 = 400.
                            .Width = ((Me.ClientRectangle.Width - ToolStripProgressBar1.Width) / 2) + 50
                        Else
                            .Width = (Me.ClientRectangle.Width / 2) + 150
                        End If
                    End With
                    Return 1
                Else
                    MsgBox("Please enter a value between 0 and -10")
                    Return 0

                End If

            ElseIf type = 1 And scantype = 1 Then

                'seperate scanner
                Dim tmp() = value.Split(",")
                ' Needs two comma-separated values, each from -10 to 10; with only one value,
                ' tmp(1) throws and the outer Catch shows its message.
                If (CDbl(tmp(0)) <= 10 And CDbl(tmp(0)) >= -10) And (CDbl(tmp(1)) <= 10 And CDbl(tmp(1)) >= -10) Then
                    ' The larger value becomes highcut and the smaller lowcut, whichever order
                    ' they were typed in.
                    If Convert.ToDouble(tmp(0)) > Convert.ToDouble(tmp(1)) Then
                        checkme.highcut = tmp(0)
                        checkme.lowcut = tmp(1)
                    ElseIf Convert.ToDouble(tmp(1)) > Convert.ToDouble(tmp(0)) Then
                        checkme.highcut = tmp(1)
                        checkme.lowcut = tmp(0)
                    End If

                    ' Equal values are widened into a band: 0 becomes 0.05 and -0.05.
                    If Convert.ToDouble(tmp(1)) = Convert.ToDouble(tmp(0)) Then
                        If tmp(0) = 0 Then
                            checkme.highcut = 0.05
                            checkme.lowcut = -0.05

                        ElseIf tmp(0) > 0 Then
                            ' For a positive value, 4 gives highcut 4.2 and lowcut 3.8.
                            checkme.highcut = tmp(0) * 1.05
                            checkme.lowcut = tmp(0) * 0.95

                        ElseIf tmp(0) < 0 Then
                            ' For a negative value the factors swap so highcut stays above lowcut:
                            ' -4 gives highcut -3.8 and lowcut -4.2.
                            checkme.highcut = tmp(0) * 0.95
                            checkme.lowcut = tmp(0) * 1.05
                        End If
                    End If


                    pstop = 0
                    BackgroundWorker1.WorkerReportsProgress = True
                    BackgroundWorker1.WorkerSupportsCancellation = True
                    ToolStripButton15.Enabled = False
                    ToolStripButton14.Enabled = True
                    ToolStripProgressBar1.Visible = True
                    ToolStripStatusLabel1.Text = "Connecting.."
                    ListBox2.Items.Clear()
                    ListBox3.Items.Clear()
                    buylist.Clear()
                    selllist.Clear()
                    buyname.Clear()
                    sellname.Clear()
                    buydate.Clear()
                    buyprice.Clear()
                    buystat = 0
                    BackgroundWorker1.RunWorkerAsync()
                    With ToolStripStatusLabel1
                        If ToolStripProgressBar1.Visible = True Then
                            .Width = ((Me.ClientRectangle.Width - ToolStripProgressBar1.Width) / 2) + 50
                        Else
                            .Width = (Me.ClientRectangle.Width / 2) + 150
                        End If
                    End With

                    Return 1
                Else
                    MsgBox("Please enter a value between 10 and -10")
                    Return 0
                End If
            ElseIf type = 2 Then
                'realtime scanner
                pstop = 0
                ' The realtime start takes no input and runs no checks; it uses the same reset and
                ' start steps as the other branches.
                BackgroundWorker1.WorkerReportsProgress = True
                BackgroundWorker1.WorkerSupportsCancellation = True
                ToolStripButton15.Enabled = False
                ToolStripButton14.Enabled = True
                ToolStripProgressBar1.Visible = True
                ToolStripStatusLabel1.Text = "Connecting.."
                ListBox2.Items.Clear()
                ListBox3.Items.Clear()
                buylist.Clear()
                selllist.Clear()
                buyname.Clear()
                sellname.Clear()
                buydate.Clear()
                buyprice.Clear()
                buystat = 0
                BackgroundWorker1.RunWorkerAsync()
                With ToolStripStatusLabel1
                    If ToolStripProgressBar1.Visible = True Then
                        .Width = ((Me.ClientRectangle.Width - ToolStripProgressBar1.Width) / 2) + 50
                    Else
                        .Width = (Me.ClientRectangle.Width / 2) + 150
                    End If
                End With
                Return 1
            End If
        Catch ex As Exception
            ' Every exception in this method, including a bad number in the two-value branch,
            ' shows this same message.
            MsgBox("Invalid input. Please enter a value between 0 and -10")
        End Try

    End Function
End Class
