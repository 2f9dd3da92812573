' Runs a background stock scan and handles what it finds. scannersetup checks the cutoff input,
' resets the buy and sell lists and starts BackgroundWorker1. Its DoWork handler calls stocker,
' which fetches and analyzes one symbol of stocksymbol at a time, fills StockList and the parallel
' buy and sell lists, and reports progress. RunWorkerCompleted refills the list boxes and rewrites
' this database's entries in buylist.xml, then checks the result. It then calls rankresult, which
' rebuilds stocksymbol and stockname sorted by the franklin value. The menu handlers pick an
' indicator code from 1 to 8 and send it to the intraday or the daily plot.
Imports System.Text.RegularExpressions
Imports System.Math
Imports System.Xml
Imports System.Security
Imports System.ComponentModel

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Index passed to database(...) to get the XML element name that buylist.xml entries are
    ''' written and removed under.
    ''' </summary>
    Private numbase As Object

    ''' <summary>
    ''' Button 15 is disabled and button 14 enabled while a scan runs; RunWorkerCompleted swaps them
    ''' back.
    ''' </summary>
    Friend WithEvents ToolStripButton15 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton14 As System.Windows.Forms.ToolStripButton

    ''' <summary>
    ''' Scans for trading cross signals
    ''' </summary>
    ''' <returns>Nothing</returns>
    Function stocker()
        ' The outer Try absorbs any exception, so the worker ends quietly and RunWorkerCompleted
        ' still runs with whatever lists were filled so far.
        Try

            scantype = 1

            ' DataTable.Clear removes rows but keeps columns, so on a second scan the first
            ' Columns.Add throws a duplicate-name error. This Try absorbs it and the columns from
            ' the first scan remain.
            Try
                StockList.Clear()
                StockList.Columns.Add("symbol")
                StockList.Columns.Add("name")
                StockList.Columns.Add("franklin")
                ' A Decimal column makes the "franklin Desc" sort in rankresult numeric rather
                ' than text order.
                StockList.Columns("franklin").DataType = GetType(System.Decimal)
            Catch ex As Exception
            End Try
            ' Reset for each scan; the failure-ratio check below reads it.
            badresults = 0

            Dim stockindex As Integer = 0

            ' stockindex indexes stockname, so stockname must match stocksymbol position for position.
            ' stockindex rises for every symbol, skipped or failed, so the two lists stay aligned.
            For Each stock In stocksymbol
                ' Cancellation is checked once per symbol, so a stop takes effect only after the
                ' current symbol and its one-second pause.
                If BackgroundWorker1.CancellationPending = True Then
                    Exit For
                End If

                ' Any symbol containing "^" is skipped without a fetch, but it still advances
                ' stockindex and the progress.
                Dim r4 As New System.Text.RegularExpressions.Regex("\^")
                Dim m4 As System.Text.RegularExpressions.Match = r4.Match(stock)

                If m4.Success Then
                    'skip
                Else
                    ' Trips only after more than 10 symbols, when over 80% of them failed. For
                    ' example, 9 bad out of 11 is 81.8% and stops the scan. stockindex also counts
                    ' skipped "^" symbols, so they lower the ratio.
                    If badresults / stockindex * 100 > 80 And stockindex > 10 Then
                        ' Clearing rankstocks stops RunWorkerCompleted from rebuilding the ranking
                        ' from a partial scan.
                        rankstocks = False
                        BackgroundWorker1.CancelAsync()
                        MsgBox("Unable to contact data server. Exiting scanner.", MsgBoxStyle.Exclamation)
                        Exit For
                    End If
                    ' Fetches six months of daily data for the symbol; only a return of 200 leads
                    ' to analysis.
                    Dim respcode As Object = MarketDataService.YahooPartner(stock, "6mo", "1d", "quote")
                    If respcode = 200 Then
                        analyze_old()
                        ' A second, faster fetch and analyze run only when the last franklin value
                        ' from the first pass is below -2.5. For example, -3.1 triggers it and
                        ' -2.0 does not.
                        If checkme.franklin(checkme.franklin.Count - 1) < -2.5 And yahooresponse = True Then
                            respcode = scanfast(stock)
                            If respcode = 200 Then
                                analyze()
                            End If
                        End If
                        ' Every symbol that returned 200 is ranked, whatever result() decides.
                        ranklist(stock, stockname(stockindex))
                        ' A result of 1 files the symbol as a buy and 2 as a sell; any other value
                        ' adds it to neither list.
                        Dim res As Integer = result()

                        If res = 1 Then
                            ' The four buy lists grow together, so one index refers to the same
                            ' stock in each. The XML writer in RunWorkerCompleted relies on this.
                            buylist.Add(stock)
                            buyname.Add(stockname(stockindex))
                            buydate.Add(MarketDataService.datelst)
                            buyprice.Add(MarketDataService.closelst)
                            ' The scan runs on the worker's thread, so the list boxes are filled
                            ' on the form's thread.
                            Invoke(New MethodInvoker(Sub() ListBox2.Items.Add(stockname(stockindex))))
                        ElseIf res = 2 Then
                            selllist.Add(stock)
                            sellname.Add(stockname(stockindex))
                            ' Invoke waits until the form's thread has run the lambda, so
                            ' stockindex still holds this symbol's index when it is read.
                            Invoke(New MethodInvoker(Sub() ListBox3.Items.Add(stockname(stockindex))))
                        End If
                    ElseIf respcode = 403 Or respcode = 999 Or respcode = 501 Then
                        ' Cancellation is only requested here; the loop stops at its next check,
                        ' after the message box and the pause. Other non-200 codes just move on to
                        ' the next symbol.
                        BackgroundWorker1.CancelAsync()
                        MsgBox("Receiving a response code of " & respcode & " for " & stock)
                    End If
                End If
                stockindex = stockindex + 1

                ' Percent of symbols done. For example, with 3 symbols the first gives 33.33,
                ' which becomes 33 when passed to ReportProgress.
                Dim progress As Object = stockindex * 100 / stocksymbol.Count
                BackgroundWorker1.ReportProgress(progress)

                ' Each symbol, skipped ones included, costs one second, so 200 symbols take at
                ' least 200 seconds.
                Threading.Thread.Sleep(1000)
            Next

        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Set up values
    ''' </summary>
    Function scannersetup(ByVal type As Integer, ByVal value As String)
        Dim formtwo As New Form3
        ' Bad input, such as text or a missing second value, lands in the Catch below.
        Try
            ' A visible progress bar serves as the scan-running flag. It is shown below and hidden
            ' in RunWorkerCompleted.
            If ToolStripProgressBar1.Visible = True Then
                MsgBox("Stock scanner is working. Please wait or stop it before starting a new scan.", MsgBoxStyle.Exclamation)

            Else

                If type = 1 Then
                    Dim parts() As String = value.Split(",")

                    ' The string parts are converted for comparison, and each must lie in -10 to
                    ' 10 inclusive.
                    If parts(0) <= 10 And parts(0) >= -10 And parts(1) <= 10 And parts(1) >= -10 Then
                        ' Whichever value is larger becomes highcut. For example, "-3,2" gives
                        ' highcut 2 and lowcut -3.
                        If Convert.ToDouble(parts(0)) > Convert.ToDouble(parts(1)) Then
                            highcut = parts(0)
                            lowcut = parts(1)
                        ElseIf Convert.ToDouble(parts(1)) > Convert.ToDouble(parts(0)) Then
                            highcut = parts(1)
                            lowcut = parts(0)
                        End If
                        ' Equal values are widened to a 5% band. For negatives the factors swap so
                        ' highcut stays above lowcut: "-4,-4" gives -3.8 and -4.2, and "0,0" gives
                        ' 0.05 and -0.05.
                        If Convert.ToDouble(parts(1)) = Convert.ToDouble(parts(0)) Then
                            If parts(0) = 0 Then
                                highcut = 0.05
                                lowcut = -0.05
                            ElseIf parts(0) > 0 Then
                                highcut = parts(0) * 1.05
                                lowcut = parts(0) * 0.95
                            ElseIf parts(0) < 0 Then
                                highcut = parts(0) * 0.95
                                lowcut = parts(0) * 1.05
                            End If
                        End If

                        ' RunWorkerCompleted shows "Scanning complete" only while pstop is still
                        ' 0.
                        pstop = 0
                        ' Both flags must be set before RunWorkerAsync, or the worker's
                        ' ReportProgress and CancelAsync calls throw.
                        BackgroundWorker1.WorkerReportsProgress = True
                        BackgroundWorker1.WorkerSupportsCancellation = True
                        BackgroundWorker1.RunWorkerAsync()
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
                        With ToolStripStatusLabel1
                            If ToolStripProgressBar1.Visible = True Then
                                ' With the bar visible the label takes half the remaining width
                                ' plus 50. For example, a client width of 800 and a bar of 100
                                ' give 400.
                                .Width = (Me.ClientRectangle.Width - ToolStripProgressBar1.Width) / 2 + 50
                            Else
                                .Width = Me.ClientRectangle.Width / 2 + 150
                            End If
                        End With
                        ' 1 means a scan was started and 0 that the range was rejected; after an
                        ' exception nothing is assigned.
                        scannersetup = 1
                    Else
                        MsgBox("Please enter a value between 10 and -10")
                        scannersetup = 0
                    End If
                ElseIf type = 2 Then
                    ' Type 2 starts the same scan but ignores value and leaves highcut, lowcut and
                    ' buystat as they were.
                    pstop = 0
                    BackgroundWorker1.WorkerReportsProgress = True
                    BackgroundWorker1.WorkerSupportsCancellation = True
                    BackgroundWorker1.RunWorkerAsync()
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
                    With ToolStripStatusLabel1
                        If ToolStripProgressBar1.Visible = True Then
                            .Width = (Me.ClientRectangle.Width - ToolStripProgressBar1.Width) / 2 + 50
                        Else
                            .Width = Me.ClientRectangle.Width / 2 + 150
                        End If
                    End With
                    scannersetup = 1

                End If
            End If
        Catch ex As Exception
            ' Also reached when value has no comma, because parts(1) is then out of range.
            MsgBox("Invalid input. Please enter a value between 10 and -10")
        End Try
    End Function
    Private Sub LinkLabel3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkLabel3.Click
        ' Shows the default instance of Form3.
        Form3.Show()

    End Sub
    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork

        Try
            ' stocker runs on the worker's thread, and exceptions are absorbed here too, so
            ' RunWorkerCompleted never sees an error.
            stocker()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub BackgroundWorker1_ProgressChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged
        Try
            ' ProgressChanged runs on the form's thread, so the controls are set directly. A value
            ' outside 0 to 100 would throw and is ignored.
            ToolStripProgressBar1.Value = e.ProgressPercentage
            ToolStripStatusLabel1.Text = e.ProgressPercentage & "% complete"
        Catch ex As Exception

        End Try
    End Sub
    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted

        Try
            ' The boxes are rebuilt from buyname and sellname, replacing the items added during
            ' the scan.
            ListBox2.Items.Clear()
            ListBox3.Items.Clear()

            For Each item In buyname
                ListBox2.Items.Add(item)
            Next

            For Each item In sellname

                ListBox3.Items.Add(item)
            Next
            ToolStripButton15.Enabled = True
            ToolStripButton14.Enabled = False
            ToolStripProgressBar1.Visible = False
            ToolStripProgressBar1.Value = 0
            If pstop = 0 Then
                ToolStripStatusLabel1.Text = "Scanning complete"
            End If


            ' The bar was hidden just above, so the label takes half the client width plus 150.
            With ToolStripStatusLabel1
                If ToolStripProgressBar1.Visible = True Then
                    .Width = (Me.ClientRectangle.Width - ToolStripProgressBar1.Width) / 2 + 50
                Else
                    .Width = Me.ClientRectangle.Width / 2 + 150
                End If
            End With

            'modify recommendations and make changes
            If buylist.Count > 0 Then
                ' answer is fixed to Yes, so the file is rewritten whenever there is at least one
                ' buy.
                Dim answer = MsgBoxResult.Yes
                If answer = MsgBoxResult.No Then
                    buystat = 1
                ElseIf answer = MsgBoxResult.Yes Then
                    ' The relative path resolves against the process's current directory.
                    _xmlDocument.Load("buylist.xml")
                    Dim delitem As Xml.XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
                    Dim delcount As Integer = delitem.Count
                    Do While delcount > 0
                        ' Removes from the last match back to the first.
                        Dim delnode As Xml.XmlNode = delitem.Item(delcount - 1)

                        ' GetElementsByTagName returns a live list that shrinks with each removal,
                        ' so working from the end keeps delcount - 1 a valid index.
                        delnode.ParentNode.RemoveChild(delnode)

                        delcount = delcount - 1
                    Loop

                    For cs2 = 0 To buylist.Count - 1
                        ' The lists are changed in place, because each entry is parsed as XML text
                        ' below. For example, "AT&T" is written as AT&amp;T.
                        buylist(cs2) = buylist(cs2).Replace("&", "&amp;")
                        buyname(cs2) = buyname(cs2).Replace("&", "&amp;")

                        Dim nc As Object = "<" & database(numbase) & ">" & vbNewLine & vbTab & "<symbol>" & buylist(cs2) & "</symbol>" & vbNewLine & vbTab & "<name>" & buyname(cs2) & "</name>" & vbNewLine & vbTab & "<date>" & buydate(cs2) & "</date>" & vbNewLine & vbTab & "<price>" & buyprice(cs2) & "</price>" & vbNewLine & vbTab & "  </" & database(numbase) & ">"
                        ' The file is saved once every buy is appended, so a failure leaves the
                        ' old buy list in the file.
                        Dim fragger As System.Xml.XmlDocumentFragment
                        fragger = _xmlDocument.CreateDocumentFragment
                        ' A fragment that doesn't parse throws before Save, and the outer Catch
                        ' sets buystat to 1.
                        fragger.InnerXml = nc
                        Dim root As Xml.XmlNode
                        root = _xmlDocument.DocumentElement
                        ' New entries go after the document element's existing children.
                        root.AppendChild(fragger)
                    Next
                    _xmlDocument.Save("buylist.xml")

                    buystat = 0

                    Dim compare As New ArrayList
                    _xmlDocument.Load("buylist.xml")
                    Dim compareitem As Xml.XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
                    For Each Stuff As XmlNode In compareitem
                        compare.Add(Stuff.Item("symbol").InnerText)
                    Next

                    ' Only the number of entries is compared. For example, 3 buys written and 3
                    ' read back passes, while any other count sets buystat to 1.
                    If compare.Count = buylist.Count Then

                    Else
                        buystat = 1
                        MsgBox("Error. Unable to save data to buylist. It will again attempt to save it when you close the application.", MsgBoxStyle.Critical)
                    End If
                End If
            End If


            ' rankstocks is False after the scan gave up at the failure ratio.
            If rankstocks = True Then
                rankresult()

            End If

        Catch ex As Exception
            buystat = 1
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the symbol lists, list box and autocomplete from StockList, ordered by franklin
    ''' from highest to lowest, then shows Form12.
    ''' </summary>
    Function rankresult()
        Try
            ListBox1.Items.Clear()
            ' stocksymbol and stockname are rebuilt in ranked order, keeping them index-aligned
            ' for the next scan's stockname(stockindex) lookup. franklinrank stays parallel to both.
            stocksymbol.Clear()
            stockname.Clear()
            franklinrank.Clear()

            ToolStripTextBox1.AutoCompleteCustomSource.Clear()

            Dim DataCollection As New AutoCompleteStringCollection()
            ' The sort applies to the view only, so StockList rows keep their stored order. For
            ' example, franklin values 1.0, 4.2 and -3.5 are read as 4.2, 1.0, -3.5.
            StockList.DefaultView.Sort = "franklin Desc"
            For Each row As DataRowView In StockList.DefaultView
                franklinrank.Add(row("franklin"))

                ListBox1.Items.Add(row("name"))
                stocksymbol.Add(row("symbol"))
                stockname.Add(row("name"))

                DataCollection.Add(row("name"))
            Next
            ' The whole autocomplete source is replaced with the names in rank order.
            ToolStripTextBox1.AutoCompleteCustomSource = DataCollection
            Form12.Show()

        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' When intra is 1 the chart is drawn with plotintraday and nodintra, otherwise with plotchart;
    ''' code 1 selects this indicator.
    ''' </summary>
    Private Sub WMAToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WMAToolStripMenuItem.Click

        Try
            If intra = 1 Then
                plotintraday(1, nodintra, 1, 0)
            Else
                plotchart(1)
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Same dispatch as the WMA item, with code 2.
    ''' </summary>
    Private Sub FranklinOscillatorToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FranklinOscillatorToolStripMenuItem.Click
        Try
            If intra = 1 Then
                plotintraday(2, nodintra, 1, 0)
            Else
                plotchart(2)
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Same dispatch, with code 3.
    ''' </summary>
    Private Sub StochasticToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StochasticToolStripMenuItem.Click
        Try
            If intra = 1 Then
                plotintraday(3, nodintra, 1, 0)
            Else
                plotchart(3)
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same dispatch, with code 4.
    ''' </summary>
    Private Sub RelativeStrengthIndexToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RelativeStrengthIndexToolStripMenuItem.Click

        Try
            If intra = 1 Then
                plotintraday(4, nodintra, 1, 0)
            Else
                plotchart(4)
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Same dispatch, with code 5.
    ''' </summary>
    Private Sub AroonOscillatorToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AroonOscillatorToolStripMenuItem.Click

        Try
            If intra = 1 Then
                plotintraday(5, nodintra, 1, 0)
            Else
                plotchart(5)
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same dispatch, with code 6.
    ''' </summary>
    Private Sub MovingAverageConvergenceDivergenceToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MovingAverageConvergenceDivergenceToolStripMenuItem.Click
        Try
            If intra = 1 Then
                plotintraday(6, nodintra, 1, 0)
            Else
                plotchart(6)
            End If

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Same dispatch, with code 7.
    ''' </summary>
    Private Sub MoneyFlowIndexToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoneyFlowIndexToolStripMenuItem.Click

        Try
            If intra = 1 Then
                plotintraday(7, nodintra, 1, 0)
            Else
                plotchart(7)
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same dispatch, with code 8; as in the others, plotting errors are absorbed.
    ''' </summary>
    Private Sub PriceRateOfChangeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PriceRateOfChangeToolStripMenuItem.Click

        Try
            If intra = 1 Then
                plotintraday(8, nodintra, 1, 0)
            Else
                plotchart(8)
            End If

        Catch ex As Exception

        End Try
    End Sub


End Class
