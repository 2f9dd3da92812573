' Loads and normalizes a list of tickers on one background worker, then shows the comparison chart
' and starts refresh timers on the UI thread. A second worker finds swing turns in the flowline
' series and sets the shared fields for the trade plan from them. That second job needs its fields
' reset and findsupres run first, so peakarray and supresarray are rebuilt before they are read.
' Then stoploss and findtarget run on the values it leaves behind.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports System.Security.Permissions
Imports System.Threading
Partial Public Class Form13
    Inherits System.Windows.Forms.Form

    Private Sub BackgroundWorker8_DoWork(sender As Object, e As DoWorkEventArgs) Handles BackgroundWorker8.DoWork
        Try
            Dim x As Integer
            ' Each ticker has its own Try, so an exception on one ticker is discarded and the
            ' remaining tickers still load.
            For Each item In normalchart.normallist
              Try
                ' The source is chosen per ticker. Yahoo loads need ichart.yahooresponse to be
                ' True; the other source reads from eoddir for daily data or realdir for intraday
                ' data.
                If database.Item(numbase) = "YAHOO" Then
                    If pdata = "Daily" Then
                        If ichart.yahooresponse = True Then
                            ' Yahoo daily data is asked for with a "1d" interval; the intraday
                            ' branch below builds the interval from timeinterval, so 5 becomes
                            ' "5m".
                            x = normalchart.intraday(item, compareperiod, "1d", pdata)
                            If x = 200 Then
                                normalchart.timeperiod(timeinterval, 0)
                                normalchart.Normalize()
                            End If
                        End If
                    ElseIf pdata = "Intraday" Then
                        If ichart.yahooresponse = True Then
                            ' Unlike the other three load branches, this path normalizes without
                            ' calling timeperiod first.
                            x = normalchart.intraday(item, compareperiod, timeinterval & "m", pdata)
                            If x = 200 Then
                                normalchart.Normalize()
                            End If
                        End If
                    End If
                Else
                    If pdata = "Daily" Then
                        x = normalchart.metadaily(item, eoddir, pdata, compareperiod)
                        If x = 200 Then
                            normalchart.timeperiod(timeinterval, 0)
                            normalchart.Normalize()
                        End If
                    ElseIf pdata = "Intraday" Then
                        x = normalchart.metaday(item, realdir, pdata, compareperiod)
                        If x = 200 Then
                            normalchart.timeperiod(timeinterval, 1)
                            normalchart.Normalize()
                        End If
                    End If
                End If
                ' A return of 200 means the load succeeded, and only then is the normalized string
                ' built.
                If x = 200 Then
                    normalchart.GetNormalString(2)
                End If
              Catch ex As Exception
              End Try
            Next

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs after DoWork ends. The chart, strip and panels are shown whether or not any ticker
    ''' loaded.
    ''' </summary>
    Private Sub BackgroundWorker8_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles BackgroundWorker8.RunWorkerCompleted
        Try
            shownormalchart(3)
            If pdata = "Intraday" Then
                ' Only intraday charts refresh on a timer; each Timer8 tick calls the
                ' ToolStripButton62 click handler again.
                Timer8.Enabled = True
            End If

            showstrip(3)
            Panel18.Visible = True
            Panel19.Visible = True
            Panel18.BringToFront()
            Panel19.BringToFront()

            Button15.Visible = False
            ToolStripStatusLabel2.Text = "Last update " & Now.ToLocalTime
            ' Timer9 is started only if it is not already running, so repeated refreshes don't
            ' restart it.
            If Timer9.Enabled = False Then
                Timer9.Enabled = True
            End If

        Catch ex As Exception

        End Try
    End Sub


    Private Sub Timer8_Tick(sender As Object, e As EventArgs) Handles Timer8.Tick
        Try
            ToolStripButton62_Click(Me, e)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub BackgroundWorker9_DoWork(sender As Object, e As DoWorkEventArgs) Handles BackgroundWorker9.DoWork
        Try
            ' A cancel request made before the worker starts stops it here, before any shared
            ' field is reset.
            If BackgroundWorker9.CancellationPending = True Then
                Exit Sub
            End If
            Dim flowline As ArrayList = New ArrayList
            Dim highlist As ArrayList = New ArrayList
            Dim lowlist As ArrayList = New ArrayList
            ' The windows below read from index 80 with a length of y, and y is the count for
            ' stepback minus 80.
            Dim y = ichart.countlist(stepback) - 80
            smalllist.Clear()
            targets.Clear()
            target = 0
            lclose = 0
            pclose = 0
            lcall = 0
            iteration = 0
            nextsignal = 0
            stop_loss = 0
            target_frank = 0
            ' simrun is set to 0 just above, so the check below always runs findsupres and
            ' rebuilds peakarray and supresarray.
            simrun = 0
            overclocking = 0
            Dim prevpeak As String()
            Dim lastpeak As String()
            flowline.AddRange(TradingSimulator.franklinlists(80, y))
            lowlist.AddRange(ichart.lowlists(80, y))
            highlist.AddRange(ichart.highlists(80, y))
            If simrun = 0 Then
                findsupres()
            End If
            Dim dateindex As Object = flowline.Item(flowline.Count - 1)
            ' peakarray entries read "index,flowvalue,type,take", where type 3 is a trough and
            ' type 5 is a peak. The last two entries are required here, so fewer than two sends
            ' control to the outer catch.
            lastpeak = peakarray.Item(peakarray.Count - 1).ToString.Split(",")
            prevpeak = peakarray.Item(peakarray.Count - 2).ToString.Split(",")
            Dim dateindex2 As Object = prevpeak(1)

            ' lcall takes the type of the latest turn, and every later branch keys on 3 or 5.
            lcall = lastpeak(2)
            For i = 2 To peakarray.Count - 3
                ' When the latest turn is a trough with a negative flow value, the loop walks back
                ' from the third-last entry. It stops at the first earlier entry whose flow value
                ' is positive. For a peak with a positive value, it stops at the first negative
                ' one.
                If lcall = 3 And lastpeak(1) < 0 Then
                    Dim px = peakarray.Item(peakarray.Count - i).ToString.Split(",")
                    Dim peakval = px(1)
                    If peakval > 0 Then
                        dateindex2 = peakval
                        Exit For
                    Else
                        Continue For
                    End If
                ElseIf lcall = 5 And lastpeak(1) > 0 Then
                    Dim px = peakarray.Item(peakarray.Count - i).ToString.Split(",")
                    Dim peakval = px(1)
                    If peakval < 0 Then
                        dateindex2 = peakval
                        Exit For
                    End If
                End If
            Next
            Try
                Dim findpeaklist As New ArrayList
                ' supresarray entries read "index,flowvalue,type", with 1 for a low and 2 for a
                ' high. They are read from the last entry back to index 1, so entry 0 is never
                ' read. After a trough, the highs' prices are gathered as candidate resistance;
                ' after a peak, the lows' prices are gathered as candidate support.
                For i = 1 To supresarray.Count - 1
                    If lcall = 3 Then
                        Dim splits As String() = supresarray.Item(supresarray.Count - i).ToString.Split(",")
                        Dim s3 As String = splits(2)
                        If CDbl(s3) = 2 Then
                            findpeaklist.Add(CDec(highlist.Item(splits(0))))
                        End If
                    ElseIf lcall = 5 Then
                        Dim splits As String() = supresarray.Item(supresarray.Count - i).ToString.Split(",")
                        Dim s3 As String = splits(2)
                        If CDbl(s3) = 1 Then
                            findpeaklist.Add(CDec(lowlist.Item(splits(0))))
                        End If
                    End If
                Next
                Dim counter = 0
                Dim sortarray As ArrayList = New ArrayList
                sortarray.AddRange(findpeaklist)
                sortarray.Sort()
                Dim latestclose = ichart.closelst(ichart.countlist(stepback) - 1)
                If lcall = 3 Then
                    ' An empty list throws here. The inner catch requests cancellation and
                    ' leaves the worker before stoploss runs.
                    pclose = sortarray.Item(sortarray.Count - 1)
                End If
                If lcall = 5 Then
                    pclose = sortarray.Item(0)
                End If
                ' For lcall 3, pclose only moves down to candidates that stay above latestclose,
                ' so it ends at the nearest resistance above the close. Example: candidates 12, 15
                ' and 11 with a close of 11.5 start at 15, and only 12 qualifies, giving 12. If no
                ' candidate is above the close, it stays at the highest. lcall 5 mirrors this for
                ' support below the close.
                While counter < findpeaklist.Count
                    If lcall = 3 Then
                        If CDec(findpeaklist.Item(counter)) < CDec(pclose) And CDec(findpeaklist.Item(counter)) > CDec(latestclose) Then
                            pclose = findpeaklist.Item(counter)
                        End If
                    ElseIf lcall = 5 Then
                        If CDec(findpeaklist.Item(counter)) > CDec(pclose) And CDec(findpeaklist.Item(counter)) < CDec(latestclose) Then
                            pclose = findpeaklist.Item(counter)
                        End If
                    End If
                    counter = counter + 1
                End While


                If lcall = 3 Then
                    ' lclose is the low price at the trough's index, or the high price at the
                    ' peak's index.
                    lclose = lowlist.Item(lastpeak(0))
                ElseIf lcall = 5 Then
                    lclose = highlist.Item(lastpeak(0))
                End If

            Catch ex As Exception
                BackgroundWorker9.CancelAsync()
                Exit Sub
            End Try

            stoploss()
            smalllist.Clear()
            iteration = 0

            ' The target window ends 81 bars past the last turn and is capped. With a turn at 100,
            ' y is 181, so x becomes 31 and y becomes 154. With a turn at 50, x is 0 and y stays
            ' 131.
            y = lastpeak(0) + 81
            Dim x As Integer
            If y > 150 Then
                x = y - 150
                y = 154
            Else
                x = 0
            End If
            smalllist.AddRange(ichart.closelists(x, y))
            findtarget(target_frank, lcall, lastpeak(1))
        Catch ex As Exception
            ' Any other failure resets stepback to 0 and cancels the worker.
            stepback = 0
            BackgroundWorker9.CancelAsync()

        End Try
    End Sub
    ''' <summary>
    ''' Runs two passes of band-break swing detection over the same flowline window. The first pass,
    ''' at 5%, fills peakarray; the second, at 1%, fills supresarray. flowline is indexed up to y -
    ''' 1, so the lists must hold at least y values.
    ''' </summary>
    Function findsupres()
        Dim highprice, highid, lowprice, lowid

        Try

            Dim take = 0
            peakarray.Clear()
            supresarray.Clear()
            Dim y = ichart.countlist(stepback) - 80
            Dim flowline As ArrayList = New ArrayList
            Dim peaklist As ArrayList = New ArrayList
            Dim sortedflow As ArrayList = New ArrayList
            Dim thres As Object
            Dim min As Object
            Dim max As Object
            Dim lowerband As Object
            Dim upperband As Object
            Dim shape As Integer = -1
            flowline.AddRange(TradingSimulator.franklinlists(80, y))
            sortedflow.AddRange(TradingSimulator.franklinlists(80, y))
            peaklist.AddRange(ichart.closelists(80, y))
            sortedflow.Sort()
            min = sortedflow(0)
            max = sortedflow(y - 1)
            ' The first band is 5% of the whole range around the first value. Example: a min of
            ' -10 and a max of 30 give a threshold of 2, so a first value of 0 gives the band -2
            ' to 2.
            thres = (max - min) * 0.05
            lowerband = flowline.Item(0) - thres
            upperband = flowline.Item(0) + thres
            While take < y
                Dim flowvalue = flowline.Item(take)
                ' The threshold follows the sign of the current value: 5% of max when positive, 5%
                ' of -min otherwise. It only moves the band when a break occurs.
                If flowvalue > 0 Then
                    thres = max * 0.05
                Else
                    thres = (0 - min) * 0.05
                End If
                ' A break above the band ends a downswing, so the lowest point seen is recorded as
                ' a trough. shape starts at -1, so the first break records nothing. In the
                ' example, 3 breaks above 2, and the band becomes 1.5 to 4.5.
                If flowvalue > upperband Then
                    If shape = 1 Then
                        Dim peakentry As String = lowid & "," & lowprice & "," & "3" & "," & take
                        peakarray.Add(peakentry)
                    End If
                    lowerband = flowvalue - thres
                    upperband = flowvalue + thres
                    shape = 0
                    highprice = flowvalue
                    highid = take
                End If
                If highprice <= flowvalue Then
                    highprice = flowvalue
                    highid = take
                End If

                ' A break below the band after an upswing records the highest point seen as a
                ' peak. In the example, a later value of 1 falls below 1.5 and records the high.
                If flowvalue < lowerband Then
                    If shape = 0 Then
                        Dim peakentry As String = highid & "," & highprice & "," & "5" & "," & take
                        peakarray.Add(peakentry)
                    End If
                    upperband = flowvalue + thres
                    lowerband = flowvalue - thres
                    shape = 1
                    lowprice = flowvalue
                    lowid = take
                End If
                If lowprice >= flowvalue Then
                    lowprice = flowvalue
                    lowid = take
                End If
                take = take + 1
            End While

            ' shape and the running high and low are not reset, so this pass starts from the state
            ' the first pass ended in.
            take = 0
            Dim pclose1 As Object = ichart.closelst(ichart.countlist(stepback) - 1)
            thres = (max - min) * 0.01
            lowerband = flowline.Item(0) - thres
            upperband = flowline.Item(0) + thres

            While take < y
                Dim flowvalue = flowline.Item(take)
                If flowvalue > 0 Then
                    thres = max * 0.01
                Else
                    thres = (0 - min) * 0.01
                End If
                If flowvalue > upperband Then
                    If shape = 1 Then
                        Dim peakentry As String = lowid & "," & lowprice & "," & "1"
                        supresarray.Add(peakentry)
                    End If
                    lowerband = flowvalue - thres
                    upperband = flowvalue + thres
                    shape = 0
                    highprice = flowvalue
                    highid = take
                End If
                If highprice <= flowvalue Then
                    highprice = flowvalue
                    highid = take
                End If

                If flowvalue < lowerband Then
                    If shape = 0 Then
                        Dim peakentry As String = highid & "," & highprice & "," & "2"
                        supresarray.Add(peakentry)
                    End If
                    upperband = flowvalue + thres
                    lowerband = flowvalue - thres
                    shape = 1
                    lowprice = flowvalue
                    lowid = take
                End If
                If lowprice >= flowvalue Then
                    lowprice = flowvalue
                    lowid = take
                End If
                take = take + 1
            End While
        Catch ex As Exception
            stepback = 0
            ' This can run on the worker thread, so the panels are hidden through Invoke on the
            ' form's thread.
            Me.Invoke(New System.Windows.Forms.MethodInvoker(Sub()
                                                                 Panel9.Visible = False
                                                                 Panel10.Visible = False
                                                                 PictureBox1.Visible = False
                                                             End Sub))

        End Try


    End Function
End Class
