' Computes an oscillator from chart closes: a weighted moving average, an EMA of that average,
' their percentage gap (franklin) and an EMA of the gap. From it the module derives signal codes,
' peak and trough marks and profit summaries. create must run first, because franklin,
' franklinema, tradesignals, findpeaks and the simulations read its module-level lists by bar
' index. The simulations extend smalllist with random steps and rescore each step through
' simulateFranklin. They recurse between start and step functions until five paths reach a level,
' leaving averaged closes in holdclose, zeroclose and lossclose; the zlist snapshots carry paths
' from the zero-level search into the loss-level search.
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ToolBar
Imports XYChartNet

Module TradingSimulator
    ' One generator for every simulated step; generators made within the same clock tick share
    ' a seed and pick the same steps.
    Dim prcRnd As New Random
    ''' <summary>
    ''' Weighted average per bar, filled by create; the first m-1 entries hold 1.79E+308 padding so
    ''' that a list index is also a bar index.
    ''' </summary>
    Dim wmalist As New ArrayList
    ''' <summary>
    ''' EMA of wmalist, padded through index m+n-3, so its first real value sits at index m+n-2.
    ''' </summary>
    Dim wmaema As New ArrayList
    ''' <summary>
    ''' EMA of the gap values, padded through index m+n+p-3; franklinemalists turns that padding
    ''' into 0 because it is 100 or more.
    ''' </summary>
    Dim frankema As New ArrayList
    ''' <summary>
    ''' Copy of the gap values computed in create, padding included.
    ''' </summary>
    Dim frankarray As New ArrayList
    ''' <summary>
    ''' Price path of the current simulation: seeded with 79 real closes and lengthened by one close
    ''' on every simulateFranklin call.
    ''' </summary>
    Dim smalllist As New ArrayList
    ''' <summary>
    ''' Closes gathered from paths that reached the level being searched; cleared after every fifth
    ''' entry, once their average is stored.
    ''' </summary>
    Public avgclose As New ArrayList
    ''' <summary>
    ''' Bar index of the last reversal trendreversal reported; together with lastdelta it holds back
    ''' repeats, so results from trendreversal depend on the order of its calls.
    ''' </summary>
    Dim lastdate = 0
    ''' <summary>
    ''' Checked at the start of every simulation step; when True the step sets all three results to
    ''' 0.01 and ends its branch of the recursion.
    ''' </summary>
    Public cancelsimulation As Boolean = False
    ''' <summary>
    ''' Average close at which simulated paths pushed the gap above the hold level, 2.5 for the
    ''' daily search and 0.25 for the intraday one.
    ''' </summary>
    Public holdclose As Double
    Public zeroclose As Double
    Public lossclose As Double
    ''' <summary>
    ''' Gap value at the last reported reversal; trendreversal holds back any gap within 0.2 of it.
    ''' </summary>
    Dim lastdelta
    ''' <summary>
    ''' Steps taken on the current path; reset by each start call and compared with
    ''' max_eod_iterations or max_intra_iterations.
    ''' </summary>
    Public iteration As Integer = 0
    ''' <summary>
    ''' Copy of the list findpeaks last returned; findpeaks clears it when it begins.
    ''' </summary>
    Public sigarr As New ArrayList
    ''' <summary>
    ''' zlist1 to zlist5 hold intraday paths and zlist6 to zlist10 daily paths, saved at the first
    ''' to fifth zero-level hit; the loss search restarts from them in the same order.
    ''' </summary>
    Public zlist1 As New ArrayList
    Public zlist2 As New ArrayList
    Public zlist3 As New ArrayList
    Public zlist4 As New ArrayList
    Public zlist5 As New ArrayList
    Public zlist6 As New ArrayList
    Public zlist7 As New ArrayList
    Public zlist8 As New ArrayList
    Public zlist9 As New ArrayList
    Public zlist10 As New ArrayList
    ''' <summary>
    ''' Step caps per path for the daily and intraday searches; a path that exceeds its cap ends
    ''' without recording a close, and the nested calls above it then unwind.
    ''' </summary>
    Public max_eod_iterations As Integer
    Public max_intra_iterations As Integer

    ''' <summary>
    ''' Fills the lists for three windows: m for the weighted average, n for its EMA and p for the
    ''' EMA of the gap. Each list is padded so an index is a bar index, and each EMA is seeded with
    ''' the plain mean of its first full window, stored at that window's last index. With m 50 and n
    ''' 25, wmalist is real from 49, wmaema from 73 and the first gap in emalist sits at 74. Any
    ''' exception, such as too few closes for a GetRange, ends the method silently and leaves the
    ''' lists partly filled.
    ''' </summary>
    Function create(ByVal m As Integer, ByVal n As Integer, ByVal p As Integer)
        Dim pp = 0
        Dim cp = 0
        Dim j As Integer = 1
        Dim itr = 1
        Dim total = 0
        Dim product = 0.0
        Dim ema
        Dim emasum = 0.0
        Dim alpha
        Dim emalist As New ArrayList
        Dim ppp = 0
        Dim pppp = 0
        Dim frankemasum = 0.0
        Try
            wmalist.Clear()
            wmaema.Clear()
            emalist.Clear()
            frankema.Clear()
            frankarray.Clear()
            ' Smoothing factor for period n; n 25 gives about 0.077.
            alpha = 2 / (n + 1)
            ' total is the weight sum 1 + 2 + ... + m; m 50 gives 1275.
            While itr < m + 1
                total = total + itr
                itr = itr + 1
            End While
            While pp < m - 1
                wmalist.Add(1.79E+308)
                pp = pp + 1
            End While
            ' When the last close is below 100 every weighted sum is scaled by 10. The gap is a
            ' ratio of the average to its EMA, and both scale alike, so only wmadata and
            ' wmaemadata values change, not the gap.
            Dim newi = 1
            If ichart.closelst(ichart.countlist(0) - 1) < 100 Then
                newi = 10
            End If
            While pp < ichart.countlist(0)
                ' Each window returned by ichart.closelists(cp, m) is weighted 1, 2, 3 ... in the
                ' order it yields its closes, and the sum is divided by total; cp moves one bar
                ' per pass.
                For Each c In ichart.closelists(cp, m)
                    product = product + c * j * newi
                    j = j + 1
                Next
                wmalist.Add(product / total)
                product = 0
                j = 1
                pp = pp + 1
                cp = cp + 1
            End While
            ' Pads both wmaema and emalist so their first computed value lands at index m+n-2.
            While ppp < m - 1 + n - 1
                wmaema.Add(1.79E+308)
                emalist.Add(1.79E+308)
                ppp = ppp + 1
            End While
            ' Seed: the mean of n averages starting at index m-1, stored at index m+n-2.
            For Each e In wmalist.GetRange(m - 1, n)
                emasum = emasum + e
            Next
            ema = emasum / n
            wmaema.Add(ema)
            emalist.Add(1.79E+308)
            ppp = ppp + 1
            While ppp < wmalist.Count
                Dim prevwmasignal = wmalist(ppp)
                Dim prevemasignal = wmaema(ppp - 1)
                ' Each EMA value mixes the current average with the previous EMA; the first pass
                ' reads the seed stored just before.
                Dim presentemasignal = (prevwmasignal * alpha) + (prevemasignal * (1 - alpha))
                wmaema.Add(presentemasignal)
                ' Gap in percent of the average: an average of 102 against an EMA of 100 gives
                ' about 1.96.
                Dim franklinsignal = ((prevwmasignal - presentemasignal) / prevwmasignal) * 100
                emalist.Add(franklinsignal)
                ppp = ppp + 1
            End While
            ' frankarray receives the gap list as it stands, padding included.
            frankarray.AddRange(emalist)
            While pppp < m + (n - 1) + (p - 1)
                frankema.Add(1.79E+308)
                pppp = pppp + 1
            End While
            ' Seeds frankema with the mean of p gap values starting at m+n-1, the first real gap,
            ' and stores it at index m+n+p-2.
            For Each e In emalist.GetRange(m + n - 1, p)
                frankemasum = frankemasum + e
            Next
            ema = frankemasum / p
            frankema.Add(ema)
            pppp = pppp + 1
            ' From here the EMA runs over the gap values, so alpha switches to period p.
            alpha = 2 / (p + 1)
            While pppp < emalist.Count
                Dim presentfranklinsignal = emalist(pppp)
                Dim prevemasignal = frankema(pppp - 1)
                Dim presentemasignal = (presentfranklinsignal * alpha) + (prevemasignal * (1 - alpha))
                frankema.Add(presentemasignal)
                pppp = pppp + 1
            End While
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Returns the stored average for bar n, or Nothing when n is out of range, because the Catch
    ''' swallows the error and the function ends without a value.
    ''' </summary>
    Function wmadata(ByVal n As Integer)
        Try
            Return wmalist(n)
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Returns the EMA of the average for bar n, or Nothing when n is out of range.
    ''' </summary>
    Function wmaemadata(ByVal n As Integer)
        Try
            Return wmaema(n)
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Recomputes the gap from wmalist and wmaema rather than reading frankarray. Below index m-1
    ''' both lists hold the same padding, giving 0; from m-1 to m+n-3 a real average meets EMA
    ''' padding, giving a huge negative result. Out of range returns Nothing.
    ''' </summary>
    Function franklin(ByVal n As Integer)
        Try
            Return ((wmalist(n) - wmaema(n)) / (wmalist(n))) * 100
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Running trapezoid sum of m filtered gap values from bar n. Entry 0 is the first value
    ''' itself, entry 1 is the mean of the first two, and each later entry adds the mean of the
    ''' latest pair to the entry before. Values 1, 3, 5 give 1, 2, 6. With m below 3 the index error
    ''' is swallowed and the result is Nothing.
    ''' </summary>
    Function franklinintegral(ByVal n As Integer, ByVal m As Integer)
        Try
            Dim currentprev As New ArrayList
            Dim currenthist As New ArrayList
            Dim prevc
            Dim presentc
            currentprev.AddRange(franklinlists(n, m))
            prevc = (currentprev(1) + currentprev(0)) / 2
            presentc = ((currentprev(2) + currentprev(1)) / 2) + prevc

            currenthist.Add(currentprev(0))
            currenthist.Add(prevc)
            currenthist.Add(presentc)
            prevc = presentc
            For k = 3 To m - 1
                presentc = ((currentprev(k) + currentprev(k - 1)) / 2) + prevc
                currenthist.Add(presentc)
                prevc = presentc
            Next
            Return currenthist
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Codes sign changes of the integral: 1 when it goes from 0 or below to above 0, 2 when it
    ''' goes from 0 or above to below 0, otherwise 0. The test for the last entry reads past the
    ''' end, so the inner Catch adds a final 0 and ends the loop, giving one code per integral
    ''' value.
    ''' </summary>
    Function momentum(ByVal n As Integer, ByVal m As Integer)
        Try
            Dim result As New ArrayList
            Dim franklinintarr As New ArrayList
            franklinintarr.AddRange(franklinintegral(n, m))
            Dim i = 0
            Try
                While i < franklinintarr.Count
                    If franklinintarr(i) <= 0 And franklinintarr(i + 1) > 0 Then
                        result.Add(1)
                    ElseIf franklinintarr(i) >= 0 And franklinintarr(i + 1) < 0 Then
                        result.Add(2)
                    Else
                        result.Add(0)
                    End If
                    i = i + 1
                End While
            Catch ex As Exception
                result.Add(0)
            End Try
            Return result
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Collects m gap values from bar n; any value of 100 or more is replaced by 0.
    ''' </summary>
    Function franklinlists(ByVal n As Integer, ByVal m As Integer)
        Try
            Dim i = 0
            Dim flist As New ArrayList
            While i < m
                If franklin(n + i) < 100 Then
                    flist.Add(franklin(n + i))
                Else
                    flist.Add(0)
                End If
                i = i + 1
            End While
            Return flist
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Returns m zeros, a flat reference series of the same length as the other list builders.
    ''' </summary>
    Function zeroline(ByVal n As Integer, ByVal m As Integer)
        Try
            Dim i = 0
            Dim flist As New ArrayList
            While i < m
                flist.Add(0)
                i = i + 1
            End While
            Return flist
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Positions below 140 get 0. From 140 on, each position gets the population standard deviation
    ''' of the 50 gap EMA values ending just before it, with the position itself used as the bar
    ''' index, so position 140 uses bars 90 to 139.
    ''' </summary>
    Function stdevline(ByVal n As Integer, ByVal m As Integer)
        Try
            Dim i = 0
            Dim flist As New ArrayList
            While i < m
                If Not i < 140 Then
                    flist.Add(StdDeviation(franklinemalists(i - 50, 50)))
                Else
                    flist.Add(0)
                End If
                i = i + 1
            End While
            Return flist
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Population standard deviation, dividing by Count: 2 and 4 give mean 3, variance 1 and result
    ''' 1. An empty list throws into the Catch, so the function returns 0.
    ''' </summary>
    Public Function StdDeviation(ByVal data As ArrayList) As Double
        Try
            If data.Count = 0 Then Throw New ArgumentException("Data set cannot be empty.")
            Dim sum As Double = 0
            ' Calculate the mean
            For Each value As Double In data
                sum += value
            Next
            Dim mean As Double = sum / data.Count
            ' Calculate the sum of squared differences from the mean
            Dim sumOfSquaredDifferences As Double = 0
            For Each value As Double In data
                sumOfSquaredDifferences += Math.Pow((value - mean), 2)
            Next
            ' Calculate the variance
            Dim variance As Double = sumOfSquaredDifferences / data.Count
            ' Calculate the standard deviation
            Return Math.Sqrt(variance)
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Returns m signal codes from tradesignals, starting at bar n.
    ''' </summary>
    Function tradelists(ByVal n As Integer, ByVal m As Integer)
        Try
            Dim i = 0
            Dim flist As New ArrayList
            While i < m
                flist.Add(tradesignals(n + i))
                i = i + 1
            End While
            Return flist
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Gap EMA at bar n, padding included, or Nothing when n is out of range.
    ''' </summary>
    Function franklinema(ByVal n As Integer)
        Try
            Return frankema(n)
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Like franklinlists but over frankema; the padding 1.79E+308 is at least 100 and so becomes
    ''' 0.
    ''' </summary>
    Function franklinemalists(ByVal n As Integer, ByVal m As Integer)
        Try
            Dim i = 0
            Dim flist As New ArrayList
            While i < m
                If franklinema(n + i) < 100 Then
                    flist.Add(franklinema(n + i))
                Else
                    flist.Add(0)
                End If
                i = i + 1
            End While
            Return flist
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' One code per bar, tested in this order so the first match wins: 1 when the gap EMA turns
    ''' upward, 2 when it turns downward, 3 when the gap crosses from below 0 to 0 or above. 4 marks
    ''' an upward crossing of 2.5 with Daily data or 0.25 with Intraday data, and 5 a crossing from
    ''' above 0 to 0 or below. Anything else, and any failure including a missing bar, gives 0.
    ''' </summary>
    Function tradesignals(ByVal n As Integer)
        Try
            Dim diffprev
            Dim difflevelprev
            If franklin(n - 1) IsNot Nothing Then
                If franklin(n - 1) IsNot Nothing Then
                    Try
                        ' Percentage change of the gap EMA over the last bar and the bar before:
                        ' EMA values 1.0, 0.8, 0.9 give -20 then 12.5, which returns 1.
                        diffprev = ((franklinema(n) - franklinema(n - 1)) / franklinema(n - 1)) * 100
                        difflevelprev = ((franklinema(n - 1) - franklinema(n - 2)) / franklinema(n - 2)) * 100
                    Catch ex As Exception
                        Return 0
                    End Try
                Else
                    Return 0
                End If
            Else
                Return 0
            End If
            If diffprev > 0 And difflevelprev < 0 Then
                Return 1
            ElseIf diffprev < 0 And difflevelprev > 0 Then
                Return 2
            ElseIf franklin(n) >= 0 And franklin(n - 1) < 0 Then
                Return 3
            ElseIf (franklin(n) >= 2.5 And franklin(n - 1) < 2.5 And Form13.pdata = "Daily")
                Return 4
            ElseIf (franklin(n) >= 0.25 And franklin(n - 1) < 0.25 And Form13.pdata = "Intraday")
                Return 4
            ElseIf (franklin(n) <= 0 And franklin(n - 1) > 0)
                Return 5
            Else
                Return 0
            End If

        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Returns the gap at bar n when the gap turns, falling then rising or rising then falling in
    ''' percentage terms, and its last five values vary by more than 0.018; otherwise it returns
    ''' 1.79E+308 to mean no reversal. lastdate and lastdelta make it stateful: after a report at
    ''' bar 100, bars 101 to 104 return 1.79E+308, as does any bar whose gap is within 0.2 of the
    ''' reported one. Bars at or before lastdate are not held back by the spacing rule.
    ''' </summary>
    Function trendreversal(ByVal n As Integer)
        Dim diffprev
        Dim difflevelprev
        Try
            Dim stdev

            Try
                ' The five latest gaps in Decimal. A value too large for Decimal, such as the huge
                ' results next to the padding, makes the conversion throw, and the fallback 0.001
                ' is below the 0.018 threshold, so no reversal is reported.
                Dim frankarr(4) As Decimal
                frankarr(0) = franklin(n)
                frankarr(1) = franklin(n - 1)
                frankarr(2) = franklin(n - 2)
                frankarr(3) = franklin(n - 3)
                frankarr(4) = franklin(n - 4)
                stdev = CalcStdDev(frankarr)
            Catch ex As Exception
                stdev = 0.001
            End Try

            If franklin(n - 1) IsNot Nothing Then
                Try
                    diffprev = ((franklin(n) - franklin(n - 1)) / franklin(n - 1)) * 100
                    difflevelprev = ((franklin(n - 1) - franklin(n - 2)) / franklin(n - 2)) * 100
                Catch ex As Exception
                    diffprev = 1.79E+308
                End Try
            Else
                diffprev = 1.79E+308
            End If

            If n > lastdate Then
                If n - lastdate < 5 Then
                    Return 1.79E+308
                End If
            End If

            ' lastdelta starts as Nothing, which arithmetic treats as 0, so before the first
            ' report a gap within 0.2 of zero is held back.
            If Math.Abs(lastdelta - franklin(n)) < 0.2 Then
                Return 1.79E+308
            End If

            If diffprev > 0 And difflevelprev < 0 And stdev > 0.018 Then
                lastdelta = franklin(n)
                lastdate = n
                Return franklin(n)
            ElseIf diffprev < 0 And difflevelprev > 0 And stdev > 0.018 Then
                lastdelta = franklin(n)
                lastdate = n
                Return franklin(n)
            Else
                diffprev = 1.79E+308
                Return diffprev
            End If
        Catch ex As Exception
            diffprev = 1.79E+308
            Return diffprev
        End Try
    End Function
    ''' <summary>
    ''' Compares the gap with its EMA at index ichart.countlist(0) - 1: 1 when the gap is at or
    ''' above its EMA, 2 when it is below.
    ''' </summary>
    Function signal()
        Dim prevdiff = ichart.countlist(0) - 1
        Dim diff = franklin(prevdiff) - frankema(prevdiff)
        If diff >= 0 Then
            Return 1
        Else
            Return 2
        End If
    End Function
    ''' <summary>
    ''' Population standard deviation of exactly five Decimal values, since the mean adds indexes 0
    ''' to 4 and divides by Length. Values 1, 1, 1, 1, 6 give mean 2, squared deviations summing to
    ''' 20, variance 4 and result 2. Squares and the root are taken in Double and converted back to
    ''' Decimal.
    ''' </summary>
    Function CalcStdDev(ByVal ArrayOfValues() As [Decimal]) As Decimal
        Dim AvgOfValues As Decimal
        Dim dsum As Decimal
        Dim allval As Decimal
        Dim variance
        Dim stdev
        AvgOfValues = (ArrayOfValues(0) + ArrayOfValues(1) + ArrayOfValues(2) _
                    + ArrayOfValues(3) + ArrayOfValues(4)) / ArrayOfValues.Length
        For Each allval In ArrayOfValues
            dsum += New Decimal((Math.Pow(CDbl(allval - AvgOfValues), 2.0)))
        Next
        variance = dsum
        stdev += New Decimal((Math.Sqrt(CDbl(variance / ArrayOfValues.Length))))
        Return stdev
    End Function
    ''' <summary>
    ''' Seeds smalllist with the last 79 closes, oldest first, and starts one level search.
    ''' simulateFranklin needs at least 74 entries, counting the close it appends, to seed its
    ''' 25-value EMA; 79 plus the first simulated close gives 80. iteration is reset here, and
    ''' simulate calls back here after every recorded sample, so max_eod_iterations caps the steps
    ''' of one sample path, not the whole search.
    ''' </summary>
    Function startsimulation(ByVal level As Double, Optional pchng As Integer = 11, Optional repeat As Integer = 0)
        Try
            smalllist.Clear()
            Dim lastdiff = ichart.countlist(0) - 1
            Dim lastdiffval = franklin(lastdiff)
            Dim i = 1
            While i < 80
                smalllist.Add(ichart.closelst(lastdiff))
                lastdiff = lastdiff - 1
                i = i + 1
            End While
            smalllist.Reverse()
            ' A loss-level search with a negative latest gap restarts from the path saved at the
            ' repeat-th zero-level hit, zlist6 for 1 up to zlist10 for 5, instead of the real
            ' closes; any other repeat value leaves smalllist empty. When the latest real gap is 0
            ' or above, every loss path starts from the real closes.
            If level = -0.1 And lastdiffval < 0 Then
                smalllist.Clear()
                If repeat = 1 Then
                    smalllist.AddRange(zlist6)
                End If
                If repeat = 2 Then
                    smalllist.AddRange(zlist7)
                End If
                If repeat = 3 Then
                    smalllist.AddRange(zlist8)
                End If
                If repeat = 4 Then
                    smalllist.AddRange(zlist9)
                End If
                If repeat = 5 Then
                    smalllist.AddRange(zlist10)
                End If
            End If
            iteration = 0

            simulate(level, pchng)
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' One random step of the daily search. It multiplies the last close of smalllist by 1 plus a
    ''' drawn percentage, rescores the extended path with simulateFranklin and tests the newest gap
    ''' against level 2.5, 0 or -0.1. A hit records the close and starts a fresh path through
    ''' startsimulation; a miss recurses to extend the same path. After five hits the average is
    ''' stored and the next level's search begins, so one call can run the whole chain of hold, zero
    ''' and loss through nested calls.
    ''' </summary>
    Function simulate(ByVal level As Double, Optional pchng As Integer = 11)
        Try
            If cancelsimulation = True Then
                holdclose = 0.01
                zeroclose = 0.01
                lossclose = 0.01
                Exit Function
            End If
            Dim prc As Random = prcRnd
            Dim lastdata = smalllist.Count - 1
            Dim randpercent() = {"-0.25", "-0.15", "-0.05", "0.15", "0.25", "0.35", "0.45", "0.55", "0.65", "0.75", "0.85", "0.95"}
            Dim lastdiffval = franklin(ichart.countlist(0) - 1)
            ' prc.Next(0, pchng) excludes pchng, so 11 draws from the first 11 entries (-0.25% to
            ' 0.85%) and 3 only from the three negative ones. The string converts to Double:
            ' "0.45" gives 0.0045, and a last close of 200 becomes 200.9.
            Dim randprc As Double = randpercent(prc.Next(0, pchng)) / 100
            Dim newvalsimul = smalllist(lastdata) * (1 + randprc)
            Dim value = simulateFranklin(newvalsimul)
            Dim pair As KeyValuePair(Of Double, Double) = Nothing
            pair = CType(value, KeyValuePair(Of Double, Double))
            Dim stringr = newvalsimul.ToString
            ' Rounding for the stored average: a decimal point at index 3 or later (100 or more)
            ' rounds to whole units, otherwise to one decimal; a value printed with no decimal
            ' point gives -1 and so one decimal.
            Dim decpt = stringr.IndexOf(".")
            Dim round_digit = 1
            If decpt >= 3 Then
                round_digit = 0
            End If

            iteration = iteration + 1
            ' The cap is checked after the step was appended and scored, so even the last step
            ' lengthens smalllist; exceeding it ends this path with no hit recorded, and the
            ' nested calls then unwind without setting the pending average.
            If iteration > max_eod_iterations Then
                Exit Function
            End If

            If level = 2.5 Then
                If pair.Key > 2.5 Then
                    avgclose.Add(newvalsimul)
                    If avgclose.Count = 5 Then

                        holdclose = Math.Round((avgclose(0) + avgclose(1) + avgclose(2) + avgclose(3) + avgclose(4)) / 5, round_digit)
                        avgclose.Clear()
                        ' The next level depends on the real latest gap. Below 0 the zero level is
                        ' searched by simulation next. At 0 or above, the latest real close with a
                        ' negative gap becomes zeroclose and the loss search starts with only
                        ' falling steps (pchng 3).
                        If lastdiffval < 0 Then
                            startsimulation(0, 11)
                        ElseIf lastdiffval >= 0 Then
                            findzeroclose()
                            startsimulation(-0.1, 3)
                        End If
                        Exit Function
                    End If
                    ' A hit short of five starts a new path from the real closes, so the five
                    ' recorded closes come from separate paths.
                    startsimulation(2.5, 11)
                Else
                    ' A miss continues the same path; each step adds nested calls until a hit or
                    ' the iteration cap.
                    simulate(2.5, 11)
                End If
            End If
            If level = 0 Then
                If pair.Key > 0 Then
                    ' If zeroclose already holds a positive value, for example from findzeroclose
                    ' or an earlier run, this hit is not counted and the path switches straight to
                    ' the loss search.
                    If zeroclose > 0 Then
                        simulate(-0.1, 3)
                        Exit Function
                    End If
                    avgclose.Add(newvalsimul)
                    ' Snapshots the path at the first to fifth hit, including the new close, so
                    ' the loss search at repeat k resumes where the k-th zero path stopped.
                    If avgclose.Count = 1 Then
                        zlist6.AddRange(smalllist)
                    End If
                    If avgclose.Count = 2 Then
                        zlist7.AddRange(smalllist)
                    End If
                    If avgclose.Count = 3 Then
                        zlist8.AddRange(smalllist)
                    End If
                    If avgclose.Count = 4 Then
                        zlist9.AddRange(smalllist)
                    End If
                    If avgclose.Count = 5 Then
                        zlist10.AddRange(smalllist)
                    End If
                    If avgclose.Count = 5 Then
                        zeroclose = Math.Round((avgclose(0) + avgclose(1) + avgclose(2) + avgclose(3) + avgclose(4)) / 5, round_digit)
                        avgclose.Clear()
                        ' repeat 1 makes the first loss path start from zlist6.
                        startsimulation(-0.1, 3, 1)
                        Exit Function
                    End If
                    startsimulation(0, 11)
                Else
                    simulate(0, 11)
                End If
            End If
            If level = -0.1 Then
                If pair.Key < 0 Then
                    avgclose.Add(newvalsimul)
                    ' Five negative gaps end the chain: lossclose is the last value stored, and no
                    ' further search starts after it.
                    If avgclose.Count = 5 Then
                        lossclose = Math.Round((avgclose(0) + avgclose(1) + avgclose(2) + avgclose(3) + avgclose(4)) / 5, round_digit)
                        avgclose.Clear()
                        Exit Function
                    End If
                    ' repeat becomes the hit count plus 1, so after the first hit the next path
                    ' starts from zlist7, after the second from zlist8.
                    startsimulation(-0.1, 3, avgclose.Count + 1)
                Else
                    simulate(-0.1, 3)
                End If
            End If
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Intraday counterpart of startsimulation. The same 79 real closes seed smalllist and
    ''' iteration is reset, but the loss level is -0.01, its saved paths are zlist1 to zlist5, and
    ''' trend is passed on so simulateintraday can choose its step tables.
    ''' </summary>
    Function startintradaysimulation(ByVal level As Double, ByVal trend As Integer, Optional repeat As Integer = 0)
        Try
            smalllist.Clear()
            Dim lastdiff = ichart.countlist(0) - 1
            Dim lastdiffval = franklin(lastdiff)
            Dim i = 1
            While i < 80
                smalllist.Add(ichart.closelst(lastdiff))
                lastdiff = lastdiff - 1
                i = i + 1
            End While
            smalllist.Reverse()
            If level = -0.01 And lastdiffval < 0 Then
                smalllist.Clear()
                If repeat = 1 Then
                    smalllist.AddRange(zlist1)
                End If
                If repeat = 2 Then
                    smalllist.AddRange(zlist2)
                End If
                If repeat = 3 Then
                    smalllist.AddRange(zlist3)
                End If
                If repeat = 4 Then
                    smalllist.AddRange(zlist4)
                End If
                If repeat = 5 Then
                    smalllist.AddRange(zlist5)
                End If
            End If
            iteration = 0

            simulateintraday(level, trend)
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' One random step of the intraday search against levels 0.25, 0 and -0.01. The step table
    ''' depends on trend (1 for the hold and zero searches, 0 for the loss search) and on whether
    ''' the real gap rose at the last bar. After certain misses fast replaces the table: 1 for large
    ''' rises, 2 for large falls, and 3 or 4 for the middle of the rising or falling table when the
    ''' last simulated gap, passed as lastfrank, is above -0.1 or below 0.1.
    ''' </summary>
    Function simulateintraday(ByVal level As Double, ByVal trend As Integer, Optional fast As Integer = 0, Optional lastfrank As Decimal = 0)
        Dim precision As Double
        Try
            If cancelsimulation = True Then
                holdclose = 0.01
                zeroclose = 0.01
                lossclose = 0.01
                Exit Function
            End If
            Dim lastdiffval = franklin(ichart.countlist(0) - 1)
            Dim lastdiffval2 = franklin(ichart.countlist(0) - 2)
            Dim prc As Random = prcRnd
            Dim lastdata = smalllist.Count - 1
            ' Each table holds percentages as strings; dividing by 100 converts and scales them,
            ' so "0.2" means a 0.2% step.
            Dim randpercent() = {"-0.05", "-0.04", "-0.02", "0.06", "0.08", "0.12", "0.14", "0.16", "0.18", "0.2", "0.22"}
            Dim randpercent1() = {"-0.05", "-0.03", "-0.02", "0.05", "0.07", "0.09", "0.1", "0.11", "0.12", "0.14", "0.16"}
            Dim randpercent2() = {"-0.04", "-0.03", "0.08", "0.12", "0.18", "0.25", "0.26", "0.27", "0.28", "0.29", "0.3"}
            Dim randpercent3() = {"-0.22", "-0.2", "-0.18", "-0.16", "-0.14", "-0.12", "-0.08", "-0.06", "0.02", "0.04", "0.05"}
            Dim randpercent4() = {"-0.16", "-0.14", "-0.12", "-0.11", "-0.1", "-0.09", "-0.07", "-0.05", "0.02", "0.03", "0.05"}
            Dim randpercent5() = {"-0.2", "-0.19", "-0.18", "-0.17", "-0.15", "-0.14", "-0.12", "-0.11", "0.02", "0.03", "0.04"}
            ' prc.Next(0, 10) draws indexes 0 to 9, so the last entry of each table is never
            ' drawn. With trend 1 a latest gap at or below the previous one uses randpercent and a
            ' rising gap uses randpercent1; other trends use randpercent3 or randpercent4, whose
            ' entries are mostly negative.
            If trend = 1 Then
                If lastdiffval <= lastdiffval2 Then
                    precision = randpercent(prc.Next(0, 10)) / 100
                End If
                If lastdiffval > lastdiffval2 Then
                    precision = randpercent1(prc.Next(0, 10)) / 100
                End If
            Else
                If lastdiffval >= lastdiffval2 Then
                    precision = randpercent3(prc.Next(0, 10)) / 100
                End If
                If lastdiffval < lastdiffval2 Then
                    precision = randpercent4(prc.Next(0, 10)) / 100
                End If
            End If
            ' The fast settings run after the trend choice and override it when their condition
            ' holds.
            If fast = 1 Then
                precision = randpercent2(prc.Next(0, 10)) / 100
            End If
            If fast = 2 Then
                precision = randpercent5(prc.Next(0, 10)) / 100
            End If
            ' prc.Next(1, 9) draws indexes 1 to 8 only, leaving out both ends of the table.
            If fast = 3 And lastfrank > -0.1 Then
                precision = randpercent1(prc.Next(1, 9)) / 100
            End If
            If fast = 4 And lastfrank < 0.1 Then
                precision = randpercent4(prc.Next(1, 9)) / 100
            End If
            ' The new close is formatted to one decimal and converted back: 150 * 1.0014 = 150.21
            ' becomes 150.2, while 5 * 1.0006 = 5.003 becomes 5.0, so small steps on low prices
            ' leave the close unchanged.
            Dim newvalsimul As Double = Format(smalllist(lastdata) * (1 + precision), "0.0")
            Dim value = simulateFranklin(newvalsimul)
            Dim pair As KeyValuePair(Of Double, Double) = Nothing
            pair = CType(value, KeyValuePair(Of Double, Double))
            Dim strnewvalsimul = newvalsimul.ToString
            ' A decimal point at index 4 or later (1000 or more) rounds to whole units, at index 1
            ' or 2 (below 100) to two decimals, at index 3 to one; whole values print without a
            ' point, giving -1 and one decimal.
            Dim decimalpoint = strnewvalsimul.IndexOf(".")
            Dim round_digit = 1
            If decimalpoint >= 4 Then
                round_digit = 0
            End If

            If decimalpoint > 0 And decimalpoint <= 2 Then
                round_digit = 2
            End If

            iteration = iteration + 1
            If iteration > max_intra_iterations Then
                Exit Function
            End If
            If level = 0.25 Then
                If pair.Key > 0.25 Then
                    avgclose.Add(newvalsimul)
                    ' Each hit stores the rounded close in holdclose at once, so holdclose carries
                    ' a value even when the cap stops the search before the fifth hit.
                    holdclose = Math.Round(newvalsimul, round_digit)
                    If avgclose.Count = 5 Then
                        holdclose = Math.Round((avgclose(0) + avgclose(1) + avgclose(2) + avgclose(3) + avgclose(4)) / 5, round_digit)
                        avgclose.Clear()
                        If lastdiffval < 0 Then
                            startintradaysimulation(0, 1)
                        ElseIf lastdiffval >= 0 Then
                            findzeroclose()
                            startintradaysimulation(-0.01, 0)
                        End If
                        Exit Function
                    End If

                    startintradaysimulation(0.25, 1)
                ElseIf pair.Key < -0.25 Then
                    simulateintraday(0.25, 1, 1)
                Else
                    simulateintraday(0.25, 1)
                End If
            End If

            If level = 0 Then
                If pair.Key > 0 Then
                    If zeroclose > 0 Then
                        simulateintraday(-0.01, 0, 0)
                        Exit Function
                    End If
                    ' smalllist(lastdata - 1) is the close two places before the new one, since
                    ' lastdata was taken before simulateFranklin appended, so the recorded close
                    ' is not the step that hit the level.
                    avgclose.Add(smalllist(lastdata - 1))
                    If avgclose.Count = 1 Then
                        zlist1.AddRange(smalllist)
                    End If
                    If avgclose.Count = 2 Then
                        zlist2.AddRange(smalllist)
                    End If
                    If avgclose.Count = 3 Then
                        zlist3.AddRange(smalllist)
                    End If
                    If avgclose.Count = 4 Then
                        zlist4.AddRange(smalllist)
                    End If
                    If avgclose.Count = 5 Then
                        zlist5.AddRange(smalllist)
                    End If
                    If avgclose.Count = 5 Then
                        zeroclose = Math.Round((avgclose(0) + avgclose(1) + avgclose(2) + avgclose(3) + avgclose(4)) / 5, round_digit)
                        avgclose.Clear()
                        startintradaysimulation(-0.01, 0, 1)
                        Exit Function
                    End If

                    startintradaysimulation(0, 1)
                ElseIf pair.Key < -0.25 Then
                    simulateintraday(0, 1, 1)
                Else
                    ' Other misses pass the newest gap; fast 3 applies the middle of randpercent1
                    ' only while that gap is above -0.1, otherwise the trend table stays.
                    simulateintraday(0, 1, 3, (pair.Key))

                End If

            End If
            If level = -0.01 Then
                If pair.Key < 0 Then
                    ' Records the same earlier close as the zero level does, two places before the
                    ' new step.
                    avgclose.Add(smalllist(lastdata - 1))
                    If avgclose.Count = 5 Then
                        lossclose = Math.Round((avgclose(0) + avgclose(1) + avgclose(2) + avgclose(3) + avgclose(4)) / 5, round_digit)
                        avgclose.Clear()
                        Exit Function
                    End If
                    startintradaysimulation(-0.01, 0, avgclose.Count + 1)
                ElseIf pair.Key > 0.25 Then
                    simulateintraday(-0.01, 0, 2)
                Else
                    simulateintraday(-0.01, 0, 4, (pair.Key))
                End If
            End If
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Appends newclose to smalllist and recomputes the whole oscillator over the path with a
    ''' 50-bar weighted average and a 25-bar EMA. It returns the gap at the last two indexes as a
    ''' KeyValuePair, with the newest gap in Key and the one before in Value. Only
    ''' StackOverflowException is caught, so any other error, such as a path shorter than 74
    ''' entries, reaches the caller's Try, which ends the step silently.
    ''' </summary>
    Function simulateFranklin(ByVal newclose As Double)

        'Set the relevant variables
        Dim WMAPeriod As Integer = 50
        Dim EMAPeriod As Integer = 25

        Dim pi As Integer = 0
        Dim pj As Integer = 0
        Dim pk As Integer = 1
        Dim pl As Integer = 1
        Dim wmaweightsum As Integer = 0
        Dim Numerator As Double = 0

        Dim ppi As Integer = 0
        Dim emaseedsum As Double = 0

        Dim WMA_FirstEMA As Object
        Dim WMA_EMAAlpha As Object
        Dim WMA_CurrentWMA As Object
        Dim WMA_PresentEMA As Object

        Dim wmahist As New ArrayList
        Dim emahist As New ArrayList

        Try
            ' Every call lengthens the shared smalllist by one, so scoring a step also advances
            ' the path.
            smalllist.Add(newclose)

            emahist.Clear()
            wmahist.Clear()

            ' Period 25 gives alpha 2 / 26, about 0.077.
            WMA_EMAAlpha = 2 / (EMAPeriod + 1)

            'Sum the weights of the WMA period
            While pl < WMAPeriod + 1
                ' Weight sum 1 + 2 + ... + 50 = 1275.
                wmaweightsum = wmaweightsum + pl
                pl = pl + 1
            End While

            'Add the first WMAPeriod - 1 values (empty values)
            While pi < WMAPeriod - 1
                wmahist.Add(1.79E+308)
                pi = pi + 1
            End While

            'Compute the WMA List
            While pi < smalllist.Count
                ' Each window starts at pj and holds 50 closes weighted 1 to 50 in order, so the
                ' last close of a window weighs most. With 80 entries it fills indexes 49 to 79,
                ' 31 values.
                For Each close As Object In smalllist.GetRange(pj, WMAPeriod)
                    If IsNumeric(close) Then
                        ' The running numerator is rounded to one decimal after every addition;
                        ' entries that are not numeric are skipped but still use up their weight.
                        Numerator = Format(Numerator + (close * pk), "0.0")
                    End If
                    pk = pk + 1
                Next
                wmahist.Add(Numerator / wmaweightsum)
                Numerator = 0
                pk = 1
                pi = pi + 1
                pj = pj + 1
            End While

            'Add the first values of the EMA list (empty values)
            While ppi < WMAPeriod - 1 + (EMAPeriod - 1)
                emahist.Add(1.79E+308)
                ppi = ppi + 1
            End While

            'Add the first EMA value
            For Each wmaitem In wmahist.GetRange(WMAPeriod - 1, EMAPeriod)
                ' The EMA seed is the mean of wmahist indexes 49 to 73, stored at index 73.
                emaseedsum = emaseedsum + wmaitem
            Next
            WMA_FirstEMA = emaseedsum / EMAPeriod
            emahist.Add(WMA_FirstEMA)
            ppi = ppi + 1

            'Add the rest of the EMA list
            While ppi < wmahist.Count
                WMA_CurrentWMA = wmahist(ppi)
                WMA_PresentEMA = (WMA_CurrentWMA * WMA_EMAAlpha) + (emahist(ppi - 1) * (1 - WMA_EMAAlpha))
                emahist.Add(WMA_PresentEMA)
                ppi = ppi + 1
            End While

            'Compute the last two Franklin values
            Dim prevdiff = wmahist.Count - 1
            ' Both values come from the last two WMA indexes; with 80 entries emahist holds
            ' real EMA values from index 73 on.
            Dim lastfranklin = ((wmahist(prevdiff) - emahist(prevdiff)) / wmahist(prevdiff)) * 100
            Dim prevfranklin = ((wmahist(prevdiff - 1) - emahist(prevdiff - 1)) / wmahist(prevdiff - 1)) * 100

            ' Callers cast this Object back to KeyValuePair and read only Key.
            Return New KeyValuePair(Of Double, Double)(lastfranklin, prevfranklin)

        Catch ex As StackOverflowException
        End Try

    End Function
    ''' <summary>
    ''' Walks back from index ichart.countlist(0) - 1 and stores in zeroclose the close, rounded to
    ''' one decimal, of the latest bar with a negative gap. firstdiff falls while a rises, so the
    ''' walk stops where they meet: with 200 bars it checks indexes 199 down to 101. When no bar
    ''' matches, zeroclose keeps its earlier value.
    ''' </summary>
    Function findzeroclose()

        Try
            Dim firstdiff = ichart.countlist(0) - 1

            Dim angle
            Dim a = 1
            While a < firstdiff
                angle = franklin(firstdiff)
                If angle < 0 Then
                    zeroclose = Math.Round(Convert.ToDouble(ichart.closelst(firstdiff)), 1)
                    Exit While
                End If
                firstdiff = firstdiff - 1
                a = a + 1
            End While
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Same walk as findzeroclose, storing in holdclose the rounded close of the latest bar whose
    ''' gap is below limit; with no match holdclose keeps its earlier value.
    ''' </summary>
    Function findholdclose(ByVal limit As Double)

        Try
            Dim firstdiff = ichart.countlist(0) - 1
            Dim angle
            Dim a = 1
            While a < firstdiff
                angle = franklin(firstdiff)
                If angle < limit Then
                    holdclose = Math.Round(Convert.ToDouble(ichart.closelst(firstdiff)), 1)
                    Exit While
                End If
                firstdiff = firstdiff - 1
                a = a + 1
            End While
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Produces one mark per bar of the window n to n+m-1, indexed from 0: "3" for a trough, "5"
    ''' for a peak and 0 elsewhere, so the list mixes Integer 0 with String marks. Form13.tradetype
    ''' picks the series and the post-processing: 2 runs the zigzag over franklinintegral, 0
    ''' replaces the zigzag with FindPeaksAndTroughs or its dynamic form, and 3, 4 and 5 rewrite
    ''' marks from the integral. The result is also copied into sigarr.
    ''' </summary>
    Function findpeaks(ByVal n As Integer, ByVal m As Integer, ByVal peakdetect As Double)

        ' This function analyzes each plot point and finds the highest and lowest points on the data set
        ' It can be used to find the tops and bottoms of stock, so that buy, sell, sell short and buy to
        ' cover signals can be generated
        ' It requires the following variables, which are passed through it.
        ' n = First data point
        ' m = last data point
        ' total length considered is m - n
        ' The algorithm finds the max and min values of the lengthh of data from the first to last data points
        ' it then multiplies those values by the peakdetect variable, and sets the result as a deviation from
        ' the first data point. If future data points exceed this deviation high, then a peak is declared, if 
        ' future data points are below this deviation low, then a trough is declared
        ' peakdetect can be set to 1 for one day data, and 0.05 for intraday data

        Dim maxp, maxpl, minp, minpl
        Try
            Dim n1 As Integer
            Dim pc As New ArrayList
            Dim pema As New ArrayList
            Dim pc1 As New ArrayList
            Dim peaksx As New ArrayList
            Dim peaksy As New ArrayList
            Dim maxpt, maxptn
            Dim first, second, peakdetection

            Dim test = -1

            sigarr.Clear()
            ' Prepare the arrays to do the computation given the dataset
            If Form13.tradetype = 2 Then
                ' The caller's peakdetect is overridden here and for tradetype 0; other tradetypes
                ' use the value passed in.
                peakdetect = 0.01
                Dim avg_eod_scenario As New ArrayList
                avg_eod_scenario.AddRange(franklinintegral(n, m))

                While n1 < m
                    pc.Add(avg_eod_scenario(n1))
                    pema.Add(avg_eod_scenario(n1))
                    pc1.Add(avg_eod_scenario(n1))
                    n1 = n1 + 1
                End While
            ElseIf Form13.tradetype = 0 Then
                peakdetect = 1
                While n1 < m
                    pc.Add(franklin(n + n1))
                    pema.Add(franklinema(n + n1))
                    pc1.Add(franklin(n + n1))
                    n1 = n1 + 1
                End While
            Else
                While n1 < m
                    pc.Add(franklin(n + n1))
                    pema.Add(franklinema(n + n1))
                    pc1.Add(franklin(n + n1))
                    n1 = n1 + 1
                End While
            End If
            n1 = 0

            ' Find the maximum and minimum values of the dataset
            pc1.Sort()
            ' The sorted copy gives the window's minimum and maximum; the first band is their
            ' range times peakdetect on each side of the first value.
            first = pc1(0)
            second = pc1(m - 1)
            peakdetection = (second - first) * peakdetect
            maxpt = (pc(0) - peakdetection)
            maxptn = (pc(0) + peakdetection)
            ' This is the main loop, where for each data element, either a peak is found or a trough is founf
            ' The results are stored in sorted sequence in peaksx and peaksy arrays
            Dim r1, r2 As String
            r1 = ",3"
            r2 = ",5"

            While n1 < m

                Dim presentx As Object = pc(n1)

                ' The band is re-sized on every bar from the side the value is on: the maximum
                ' times peakdetect above 0, minus the minimum times peakdetect at or below 0.
                If presentx > 0 Then
                    peakdetection = second * peakdetect
                Else
                    peakdetection = (0 - first) * peakdetect
                End If
                ' With pc 0, 2, 1, -2, 1 and peakdetect 0.25 the first band spans -1 to 1 and
                ' later bands are 0.5 each side. The rise to 2 breaks upward, the drop to 1 breaks
                ' downward and marks index 1 with 5, and the final rise to 1 marks index 3 with 3,
                ' giving 0, "5", 0, "3", 0. test starts at -1, so the first break records nothing.
                If presentx > maxptn Then
                    If test = 1 Then
                        Dim s1 As String = minpl & r1
                        peaksx.Add(s1)
                    End If
                    maxpt = presentx - peakdetection
                    maxptn = presentx + peakdetection
                    test = 0

                    maxp = presentx
                    maxpl = n1
                End If
                ' maxp tracks the highest value since the last upward break; a downward break
                ' reports its index.
                If maxp <= presentx Then
                    maxp = presentx
                    maxpl = n1
                End If

                If presentx < maxpt Then
                    If test = 0 Then
                        Dim s As String = maxpl & r2
                        peaksx.Add(s)
                    End If
                    maxptn = presentx + peakdetection
                    maxpt = presentx - peakdetection
                    test = 1
                    minp = presentx
                    minpl = n1
                End If
                ' minp tracks the lowest value since the last downward break; an upward break
                ' reports its index.
                If minp >= presentx Then
                    minp = presentx
                    minpl = n1
                End If
                peaksy.Add(0)
                n1 = n1 + 1
            End While

            Dim s2 As String
            Dim sarr() As String

            For Each s2 In peaksx
                sarr = s2.Split(",")
                ' Each mark replaces the 0 at its index; a later mark at the same index wins.
                peaksy.RemoveAt(sarr(0))
                peaksy.Insert(sarr(0), sarr(1))
            Next

            ' With tradetype 0 the zigzag result is dropped and the series goes to
            ' FindPeaksAndTroughs for Daily data or FindPeaksAndTroughsDynamic otherwise, both
            ' with default settings.
            If Form13.tradetype = 0 Then
                peaksy.Clear()
                If Form13.pdata = "Daily" Then
                    peaksy.AddRange(FindPeaksAndTroughs(pc))
                Else
                    peaksy.AddRange(FindPeaksAndTroughsDynamic(pc))
                End If
            End If

            ' Signals from the zero crossings of the integral
            If Form13.tradetype = 3 Then
                Dim avg_eod_scenario1 As New ArrayList
                avg_eod_scenario1.AddRange(franklinintegral(n, m))
                Dim post = 1
                ' From index 1 every entry is rewritten: "3" where the integral goes from below 0
                ' to above 0, "5" for the reverse, "0" otherwise, so only index 0 keeps its zigzag
                ' mark.
                While post < avg_eod_scenario1.Count
                    Try
                        If avg_eod_scenario1(post - 1) < 0 And avg_eod_scenario1(post) > 0 Then
                            peaksy.RemoveAt(post)
                            peaksy.Insert(post, "3")
                        ElseIf avg_eod_scenario1(post - 1) > 0 And avg_eod_scenario1(post) < 0 Then
                            peaksy.RemoveAt(post)
                            peaksy.Insert(post, "5")
                        Else
                            peaksy.RemoveAt(post)
                            peaksy.Insert(post, "0")
                        End If
                    Catch ex As Exception
                    End Try
                    post = post + 1
                End While
            End If

            ' Signals from the turning points of the integral
            If Form13.tradetype = 4 Then
                Dim post = 1
                Dim avg_eod_scenario2 As New ArrayList
                avg_eod_scenario2.AddRange(franklinintegral(n, m))
                While post < avg_eod_scenario2.Count
                    Try
                        ' Local minima of the integral become "3" and maxima "5"; at the last
                        ' index the read past the end is caught, and that entry keeps its zigzag
                        ' mark.
                        If avg_eod_scenario2(post - 1) > avg_eod_scenario2(post) And avg_eod_scenario2(post) < avg_eod_scenario2(post + 1) Then
                            peaksy.RemoveAt(post)
                            peaksy.Insert(post, "3")
                        ElseIf avg_eod_scenario2(post - 1) < avg_eod_scenario2(post) And avg_eod_scenario2(post) > avg_eod_scenario2(post + 1) Then
                            peaksy.RemoveAt(post)
                            peaksy.Insert(post, "5")
                        Else
                            peaksy.RemoveAt(post)
                            peaksy.Insert(post, "0")
                        End If
                    Catch ex As Exception
                    End Try
                    post = post + 1
                End While
            End If

            ' Keep the deviation troughs below zero and mark the tops of the integral
            If Form13.tradetype = 5 Then
                Dim post = 1
                Dim avg_eod_scenario3 As New ArrayList
                avg_eod_scenario3.AddRange(franklinintegral(n, m))
                For Each ss As String In peaksx
                    Dim sarr1() As String
                    Try
                        sarr1 = ss.Split(",")
                        ' A "3" mark survives only where the series is 0 or below at that index;
                        ' every "5" mark is cleared before the integral's tops are marked.
                        If sarr1(1) = 3 Then
                            If pc(sarr1(0)) > 0 Then
                                peaksy.RemoveAt(sarr1(0))
                                peaksy.Insert(sarr1(0), "0")
                            End If
                        End If
                        If sarr1(1) = 5 Then
                            peaksy.RemoveAt(sarr1(0))
                            peaksy.Insert(sarr1(0), "0")
                        End If
                    Catch ex As Exception
                    End Try
                Next
                Try
                    ' At the last index the read past the end throws, and the Catch ends the loop;
                    ' marks set before it remain.
                    While post < avg_eod_scenario3.Count
                        If avg_eod_scenario3(post - 1) < avg_eod_scenario3(post) And avg_eod_scenario3(post) > avg_eod_scenario3(post + 1) Then
                            peaksy.RemoveAt(post)
                            peaksy.Insert(post, "5")
                        End If
                        post = post + 1
                    End While
                Catch ex As Exception
                End Try
            End If

            ' sigarr gets the same items as the returned list, in its own ArrayList.
            sigarr.AddRange(peaksy)
            Return peaksy
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Runs the same zigzag as findpeaks over the gap series with its own marking rules: with
    ''' peakdetect 0.01 the marks are "1" and "2", otherwise "3" and "5", and from the third bar a 4
    ''' marks the gap EMA crossing 2.5 upward on Daily data. With peakdetect 1 it also adds
    ''' direction-change marks and clears adjacent pairs of signals. The "3" and "5" marks are
    ''' filtered against franklinintegral. Unlike findpeaks it does not write sigarr.
    ''' </summary>
    Function findpeaks_old(ByVal n As Integer, ByVal m As Integer, ByVal peakdetect As Double)

        ' This function analyzes each plot point and finds the highest and lowest points on the data set
        ' It can be used to find the tops and bottoms of stock, so that buy, sell, sell short and buy to
        ' cover signals can be generated
        ' It requires the following variables, which are passed through it.
        ' n = First data point
        ' m = last data point
        ' total length considered is m - n
        ' The algorithm finds the max and min values of the lengthh of data from the first to last data points
        ' it then multiplies those values by the peakdetect variable, and sets the result as a deviation from
        ' the first data point. If future data points exceed this deviation high, then a peak is declared, if 
        ' future data points are below this deviation low, then a trough is declared
        ' peakdetect can be set to 1 for one day data, and 0.05 for intraday data

        Dim maxp, maxpl, minp, minpl
        Try
            Dim n1 As Integer
            Dim pc As New ArrayList
            Dim pema As New ArrayList
            Dim pc1 As New ArrayList
            Dim peaksx As New ArrayList
            Dim peaksy As New ArrayList
            Dim maxpt, maxptn
            Dim first, second, peakdetection

            Dim test = -1

            ' Prepare the arrays to do the computation given the dataset

            While n1 < m
                pc.Add(franklin(n + n1))
                pema.Add(franklinema(n + n1))
                pc1.Add(franklin(n + n1))
                n1 = n1 + 1
            End While
            n1 = 0

            ' Find the maximum and minimum values of the dataset
            pc1.Sort()
            first = pc1(0)
            second = pc1(m - 1)
            peakdetection = (second - first) * peakdetect
            maxpt = (pc(0) - peakdetection)
            maxptn = (pc(0) + peakdetection)
            ' This is the main loop, where for each data element, either a peak is found or a trough is founf
            ' The results are stored in sorted sequence in peaksx and peaksy arrays

            Dim r1, r2 As String
            If peakdetect = 0.01 Then
                r1 = ",1"
                r2 = ",2"
            Else
                r1 = ",3"
                r2 = ",5"
            End If
            While n1 < m
                Dim presentx As Object = pc(n1)
                If presentx > 0 Then
                    peakdetection = second * peakdetect
                Else
                    peakdetection = (0 - first) * peakdetect
                End If
                If presentx > maxptn Then
                    If test = 1 Then
                        Dim s1 As String = minpl & r1
                        peaksx.Add(s1)
                    End If
                    maxpt = presentx - peakdetection
                    maxptn = presentx + peakdetection
                    test = 0

                    maxp = presentx
                    maxpl = n1
                End If
                If maxp <= presentx Then
                    maxp = presentx
                    maxpl = n1
                End If

                If presentx < maxpt Then
                    If test = 0 Then
                        Dim s As String = maxpl & r2
                        peaksx.Add(s)
                    End If
                    maxptn = presentx + peakdetection
                    maxpt = presentx - peakdetection
                    test = 1
                    minp = presentx
                    minpl = n1
                End If
                If minp >= presentx Then
                    minp = presentx
                    minpl = n1
                End If
                If n1 > 1 Then

                    Dim diff = pema(n1)
                    Dim diffprev = pema(n1 - 1)
                    If diff > 2.5 And diffprev < 2.5 And Form13.pdata = "Daily" Then
                        peaksy.Add(4)
                    Else
                        peaksy.Add(0)
                    End If
                Else
                    peaksy.Add(0)
                End If

                n1 = n1 + 1
            End While

            Dim samp = New ArrayList
            Dim sno = 0

            ' Each samp entry is the relative change from the previous value, capped to -0.3 and
            ' 0.3, and the first entry is 0.3; a change from 2 to 3 gives 0.5, stored as 0.3.
            If peakdetect = 1 Then

                'find the increment in % terms
                While sno < pc.Count
                    If sno > 0 Then
                        'the increment based on the previous and present values
                        Dim incred = ((pc(sno) - pc(sno - 1)) / pc(sno - 1))

                        'if the increment is more than 30% we cap it
                        If ((pc(sno) - pc(sno - 1)) / pc(sno - 1)) > 0.3 Then
                            incred = 0.3
                        End If
                        'if the decrement is more than 30% we cap it
                        If ((pc(sno) - pc(sno - 1)) / pc(sno - 1)) < -0.3 Then
                            incred = -0.3
                        End If
                        samp.Add(incred)
                    Else
                        samp.Add(0.3)
                    End If
                    sno = sno + 1
                End While

                'For each element of the dataset, check for change in direction. if change then check
                'if peak or trough, else return no peaks or troughs

                sno = 1
                ' A negative ratio between consecutive changes means the direction flipped. Index
                ' sno-1 then gets "1" when the latest step rises and "2" when it falls. These
                ' marks are added to peaksx after the zigzag marks, so they win at shared indexes.
                While sno < pc.Count
                    'check for changes in sign
                    If samp(sno) / samp(sno - 1) < 0 Then
                        'check for peak
                        If pc(sno) > pc(sno - 1) Then
                            peaksx.Add(sno - 1 & ",1")
                            'check for trough
                        Else
                            peaksx.Add(sno - 1 & ",2")
                        End If
                    End If
                    sno = sno + 1
                End While
            End If

            Dim s2 As String
            Dim sarr() As String
            Dim avg_eod_scenario = New ArrayList
            For Each s2 In peaksx
                sarr = s2.Split(",")
                peaksy.RemoveAt(sarr(0))
                peaksy.Insert(sarr(0), sarr(1))
            Next
            avg_eod_scenario.AddRange(franklinintegral(n, m))


            'find out if there was a change in sign and direction
            'if there is a change in direction, then check if it is the right direction. If not the right
            'direction then remvoe the peak or trough from the array
            For Each ss As String In peaksx
                Dim sarr1() As String
                Try
                    sarr1 = ss.Split(",")

                    ' A "3" mark is cleared where the integral is below 0 and not rising at the
                    ' next index, or on Intraday data where the integral and the gap are both
                    ' above 0; "5" marks follow the mirror rules.
                    If sarr1(1) = 3 Then
                        If avg_eod_scenario(sarr1(0)) < 0 And avg_eod_scenario(sarr1(0) + 1) <= avg_eod_scenario(sarr1(0)) Then
                            peaksy.RemoveAt(sarr1(0))
                            peaksy.Insert(sarr1(0), "0")
                        ElseIf avg_eod_scenario(sarr1(0)) > 0 And Form13.pdata = "Intraday" Then
                            If pc(sarr1(0)) > 0 Then
                                peaksy.RemoveAt(sarr1(0))
                                peaksy.Insert(sarr1(0), "0")
                            End If
                        End If

                    ElseIf sarr1(1) = 5 Then
                        If avg_eod_scenario(sarr1(0)) > 0 And avg_eod_scenario(sarr1(0) + 1) >= avg_eod_scenario(sarr1(0)) Then
                            peaksy.RemoveAt(sarr1(0))
                            peaksy.Insert(sarr1(0), "0")
                        ElseIf avg_eod_scenario(sarr1(0)) < 0 And Form13.pdata = "Intraday" Then
                            If pc(sarr1(0)) < 0 Then
                                peaksy.RemoveAt(sarr1(0))
                                peaksy.Insert(sarr1(0), "0")
                            End If
                        End If
                    End If
                Catch ex As Exception
                End Try
            Next

            'clear two signals in a row
            If peakdetect = 1 Then
                Dim post = 1
                ' When two neighbouring entries are both nonzero, both become 0; the scan starts
                ' at 1 and stops before Count - 2.
                While post < peaksy.Count - 2
                    If peaksy(post) > 0 And peaksy(post + 1) > 0 Then
                        peaksy.RemoveAt(post)
                        peaksy.Insert(post, 0)
                        peaksy.RemoveAt(post + 1)
                        peaksy.Insert(post + 1, 0)
                    End If
                    post = post + 1
                End While
            End If

            Return peaksy
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Marks swing points with an EMA-based zigzag: 5 at a confirmed peak, 3 at a confirmed trough,
    ''' 0 elsewhere, in a list as long as prices. Nothing or fewer than 3 values return an empty
    ''' list rather than zeros. A mark lands at bar i, one bar after the EMA's turning point at i-1.
    ''' It counts only when it is at least minSwing from the last swing: with 0.15, a turn from a
    ''' swing at 0.5 to 0.4 is ignored.
    ''' </summary>
    Public Function FindPeaksAndTroughs(ByVal prices As ArrayList, Optional ByVal emaPeriod As Integer = 3, Optional ByVal minSwing As Double = 0.15, Optional ByVal confirmBars As Integer = 1, Optional ByVal breakoutBars As Integer = 10) As ArrayList
        Dim signals As New ArrayList()

        ' Initialize signals array
        If prices Is Nothing OrElse prices.Count < 3 Then
            Return signals ' Not enough data
        End If

        Dim dataCount As Integer = prices.Count
        Dim maxIndex As Integer = dataCount - 1
        For i As Integer = 0 To maxIndex
            signals.Add(0)
        Next

        ' Any failure inside, such as a price CDbl cannot convert, ends the work and returns the
        ' marks set so far.
        Try
            ' Single EMA calculation
            Dim emaValues(dataCount - 1) As Double
            ' The default period 3 gives alpha 0.5, so each EMA value is the mean of the new price
            ' and the previous EMA.
            Dim alpha As Double = 2 / (emaPeriod + 1)

            ' Initialize EMA with first value
            emaValues(0) = CDbl(prices(0))

            ' Calculate EMA - simple version
            For i As Integer = 1 To dataCount - 1
                emaValues(i) = alpha * CDbl(prices(i)) + (1 - alpha) * emaValues(i - 1)
            Next

            ' Last confirmed swing level and its bar
            Dim lastSwing As Double = emaValues(0)
            Dim lastSwingIndex As Integer = 0
            ' Current direction: 0 = no trend, 5 = downtrend, 3 = uptrend
            Dim currentTrend As Integer = 0

            ' Simple zigzag algorithm
            For i As Integer = 2 To dataCount - 1
                ' Calculate EMA slopes
                Dim slopePrev As Double = emaValues(i - 1) - emaValues(i - 2)
                Dim slopeCurrent As Double = emaValues(i) - emaValues(i - 1)

                ' Peak detection: transition from rising to falling EMA
                If slopePrev > 0 AndAlso slopeCurrent <= 0 Then
                    ' Potential peak detected
                    Dim potentialPeak As Double = emaValues(i - 1)

                    ' Check if swing from the last swing is significant
                    If Math.Abs(potentialPeak - lastSwing) >= minSwing Then
                        ' Confirm with future bars if possible
                        Dim isConfirmed As Boolean = True

                        ' Checks bars i to i+confirmBars-1. Bar i is already at or below the peak
                        ' by the slope test, so only later bars can cancel. Bars past the end are
                        ' skipped, so swings near the end are kept.
                        For j As Integer = 1 To confirmBars
                            If i + j - 1 < dataCount AndAlso emaValues(i + j - 1) > potentialPeak Then
                                isConfirmed = False
                                Exit For
                            End If
                        Next

                        If isConfirmed Then
                            ' Use the raw signal value 5 for downtrend
                            signals(i) = 5
                            lastSwing = potentialPeak
                            lastSwingIndex = i
                            currentTrend = 5
                        End If
                    End If

                    ' Trough detection: transition from falling to rising EMA
                ElseIf slopePrev < 0 AndAlso slopeCurrent >= 0 Then
                    ' Potential trough detected
                    Dim potentialTrough As Double = emaValues(i - 1)

                    ' Check if swing from the last swing is significant
                    If Math.Abs(potentialTrough - lastSwing) >= minSwing Then
                        ' Confirm with future bars if possible
                        Dim isConfirmed As Boolean = True

                        For j As Integer = 1 To confirmBars
                            If i + j - 1 < dataCount AndAlso emaValues(i + j - 1) < potentialTrough Then
                                isConfirmed = False
                                Exit For
                            End If
                        Next

                        If isConfirmed Then
                            ' Use the raw signal value 3 for uptrend
                            signals(i) = 3
                            lastSwing = potentialTrough
                            lastSwingIndex = i
                            currentTrend = 3
                        End If
                    End If
                End If

                ' Breakout detection
                ' If in uptrend and the EMA falls below the last swing
                If currentTrend = 3 Then
                    ' Once breakoutBars bars pass without a new swing, the EMA crossing back past
                    ' the last swing level flips the trend and marks the bar. A flip sets
                    ' lastSwingIndex to i, so the opposite check below cannot flip it back on the
                    ' same bar.
                    If i - lastSwingIndex >= breakoutBars Then
                        If emaValues(i) < lastSwing Then
                            signals(i) = 5
                            lastSwing = emaValues(i)
                            lastSwingIndex = i
                            currentTrend = 5
                        End If
                    End If
                End If
                ' If in downtrend and the EMA rises above the last swing
                If currentTrend = 5 Then
                    If i - lastSwingIndex >= breakoutBars Then
                        If emaValues(i) > lastSwing Then
                            signals(i) = 3
                            lastSwing = emaValues(i)
                            lastSwingIndex = i
                            currentTrend = 3
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
        End Try

        Return signals
    End Function

    ' Calculate profit between signals using the Franklin signal
    Public Function CalculateSignalProfitDetailed(ByVal signals As ArrayList, ByVal prices As ArrayList, Optional ByVal barsToCheck As Integer = 360) As String
        ' Needs lists of equal length with at least two bars, and replays only the last
        ' barsToCheck of them with one unit. Each 3 closes a short and opens a long at that bar's
        ' price; each 5 closes a long and opens a short. A repeated signal moves the entry price
        ' without counting a trade, and a position still open at the end counts as a trade at the
        ' last price. Example: 3 at 10, 5 at 12 and a last price of 11 give 2 realized plus 1
        ' unrealized, net 3, two trades, two wins.
        If signals Is Nothing OrElse prices Is Nothing OrElse signals.Count <> prices.Count OrElse signals.Count < 2 Then
            Return "Invalid input"
        End If

        Dim count As Integer = signals.Count
        ' With 500 bars and barsToCheck 360 the replay starts at index 140.
        Dim start As Integer = Math.Max(0, count - barsToCheck)

        Dim currentPosition As Integer = 0 ' 0 = none, 1 = long, -1 = short
        Dim entryPrice As Double = 0
        Dim totalProfit As Double = 0
        Dim tradeCount As Integer = 0
        Dim winCount As Integer = 0

        Try
            For i As Integer = start To count - 1
                Dim sig As Integer = CInt(signals(i))
                Dim price As Double = CDbl(prices(i))

                ' Franklin signal 3 = exit short and enter long
                If sig = 3 Then
                    If currentPosition = -1 Then
                        ' Exit short
                        Dim profit = entryPrice - price
                        totalProfit += profit
                        tradeCount += 1
                        If profit > 0 Then winCount += 1
                    End If
                    currentPosition = 1
                    entryPrice = price

                    ' Franklin signal 5 = exit long and enter short
                ElseIf sig = 5 Then
                    If currentPosition = 1 Then
                        ' Exit long
                        Dim profit = price - entryPrice
                        totalProfit += profit
                        tradeCount += 1
                        If profit > 0 Then winCount += 1
                    End If
                    currentPosition = -1
                    entryPrice = price
                End If
            Next

            ' Calculate unrealized PnL for final bar
            Dim finalPrice As Double = CDbl(prices(count - 1))
            If currentPosition <> 0 Then
                Dim unrealized = If(currentPosition = 1, finalPrice - entryPrice, entryPrice - finalPrice)
                totalProfit += unrealized
                tradeCount += 1
                If unrealized > 0 Then winCount += 1
            End If

            ' Calculate performance metrics
            Dim winRate As Double = 0
            If tradeCount > 0 Then
                winRate = (CDbl(winCount) / CDbl(tradeCount)) * 100
            End If

            ' The text names count, the length of the whole list, as the period; any exception
            ' leaves the function returning Nothing.
            Return "Call accuracy over a " & count.ToString("0") & " bar time period assuming a single unit purchased or sold at each signal." & vbCrLf & vbCrLf &
                   "Net Profit: " & totalProfit.ToString("0.00") & " | " &
                   "Trades: " & tradeCount & " | " &
                   "Wins: " & winCount & " | " &
                   "Win Rate: " & winRate.ToString("0.00") & "%"
        Catch ex As Exception
        End Try

    End Function

    'Calculates profit between each signal
    Function calculateprofit(ByVal signal As ArrayList)
        ' Pairs each signal, from the newest back to index 81, with ichart.closelst at the signal
        ' index plus 80. It stops once more than 360 / ichart.timeinterval pairs are collected.
        ' Both lists are reversed to oldest first, and the result of CalculateSignalProfitDetailed
        ' over all pairs is shown in a message box.
        Dim currenttopa = 0
        Try
            currenttopa = signal.Count - 1
            Dim sa As New ArrayList
            Dim ya As New ArrayList
            While currenttopa > 80
                sa.Add(signal(currenttopa))
                ya.Add(ichart.closelst(currenttopa + 80))
                currenttopa = currenttopa - 1
                ' With ichart.timeinterval 5 the limit is 72, so at most 73 pairs are collected.
                If ya.Count > 360 / ichart.timeinterval Then
                    Exit While
                End If
            End While
            sa.Reverse()
            ya.Reverse()
            MsgBox(CalculateSignalProfitDetailed(sa, ya, ya.Count))

        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' Uses the same zigzag and breakout rules as FindPeaksAndTroughs, but the EMA period and the
    ''' minimum swing adapt per bar. Where the EMA has moved little and sits within 0.15 of zero,
    ''' the period rises from 3 toward 12 for heavier smoothing. The minimum swing grows from 0.03
    ''' toward 0.1 as recent EMA movement grows.
    ''' </summary>
    Public Function FindPeaksAndTroughsDynamic(ByVal prices As ArrayList,
                                          Optional ByVal baseEmaPeriod As Integer = 3,
                                          Optional ByVal maxEmaPeriod As Integer = 12,
                                          Optional ByVal minMinSwing As Double = 0.03,
                                          Optional ByVal maxMinSwing As Double = 0.1,
                                          Optional ByVal slopeLookback As Integer = 5,
                                          Optional ByVal confirmBars As Integer = 1,
                                          Optional ByVal breakoutBars As Integer = 10,
                                          Optional ByVal weakSlopeThreshold As Double = 0.02,
                                          Optional ByVal zeroProximityThreshold As Double = 0.15) As ArrayList
        Dim signals As New ArrayList()

        ' Initialize signals array
        If prices Is Nothing OrElse prices.Count < 3 Then
            Return signals
        End If

        Dim dataCount As Integer = prices.Count
        Dim maxIndex As Integer = dataCount - 1
        For i As Integer = 0 To maxIndex
            signals.Add(0)
        Next

        Try
            ' Convert prices to doubles array for EMA calculation
            Dim priceValues(dataCount - 1) As Double
            For i As Integer = 0 To dataCount - 1
                priceValues(i) = CDbl(prices(i))
            Next

            ' Single adaptive EMA calculation
            Dim emaValues(dataCount - 1) As Double
            emaValues(0) = priceValues(0)

            ' Last confirmed swing level and its bar
            Dim lastSwing As Double = emaValues(0)
            Dim lastSwingIndex As Integer = 0
            ' Current direction: 0 = none, 5 = downtrend, 3 = uptrend
            Dim currentTrend As Integer = 0

            ' Calculate adaptive EMA and track slopes
            For i As Integer = 1 To dataCount - 1
                ' Calculate the slope magnitude by looking at recent EMA changes
                Dim slope As Double = 0

                ' The slope is the mean absolute EMA change over the slopeLookback - 1 changes
                ' ending at bar i-1; bars before slopeLookback keep slope 0, so near zero they get
                ' the full period 12.
                If i >= slopeLookback Then
                    ' Use average EMA change over lookback period to determine slope
                    Dim totalChange As Double = 0
                    For j As Integer = (i - slopeLookback + 1) To i - 1
                        totalChange += Math.Abs(emaValues(j) - emaValues(j - 1))
                    Next
                    slope = totalChange / (slopeLookback - 1)
                End If

                ' Detect weak slope region with special handling for zero crossings
                Dim effectiveEmaPeriod As Integer = baseEmaPeriod

                ' Special handling for weak slope regions with zero crossings
                If slope < weakSlopeThreshold AndAlso Math.Abs(emaValues(i - 1)) < zeroProximityThreshold Then
                    ' In weak slope region near zero - increase smoothing
                    ' Calculate proximity to zero with more aggressive scaling
                    Dim proximityToZero As Double = 1 - (slope / weakSlopeThreshold)
                    ' A slope of 0.01 gives proximity 0.5 and 3 + CInt(4.5); CInt rounds half to
                    ' even, so the period is 7 and alpha 0.25.
                    If proximityToZero < 0 Then proximityToZero = 0
                    If proximityToZero > 1 Then proximityToZero = 1

                    ' Increase EMA period in proportion to slope and proximity to zero
                    effectiveEmaPeriod = baseEmaPeriod + CInt((maxEmaPeriod - baseEmaPeriod) * proximityToZero)
                End If

                ' Calculate alpha based on adaptive period
                Dim alpha As Double = 2 / (effectiveEmaPeriod + 1)

                ' Calculate EMA value
                emaValues(i) = alpha * priceValues(i) + (1 - alpha) * emaValues(i - 1)
            Next

            ' Continue with zigzag detection for EMA-based signals
            ' With adaptive EMA-based zigzag algorithm
            For i As Integer = 2 To dataCount - 1
                ' Calculate minSwing with adaptive adjustment for the current EMA region
                Dim adaptiveMinSwing As Double = minMinSwing

                ' Use the recent EMA changes to scale the minimum swing
                If i >= slopeLookback Then
                    ' Here the mean covers slopeLookback changes ending at bar i; a slope of 0.05
                    ' gives ratio 0.5 and a minimum swing of 0.03 + 0.07 * 0.5 = 0.065.
                    Dim totalChange As Double = 0
                    For j As Integer = (i - slopeLookback + 1) To i
                        totalChange += Math.Abs(emaValues(j) - emaValues(j - 1))
                    Next
                    Dim slope As Double = totalChange / slopeLookback
                    Dim slopeRatio As Double = slope / maxMinSwing
                    If slopeRatio > 1 Then slopeRatio = 1
                    If slopeRatio < 0 Then slopeRatio = 0
                    adaptiveMinSwing = minMinSwing + (maxMinSwing - minMinSwing) * slopeRatio
                End If

                ' Calculate EMA slopes for signal generation
                Dim slopePrev As Double = emaValues(i - 1) - emaValues(i - 2)
                Dim slopeCurrent As Double = emaValues(i) - emaValues(i - 1)

                ' Peak detection: transition from rising to falling EMA
                If slopePrev > 0 AndAlso slopeCurrent <= 0 Then
                    ' Potential peak detected
                    Dim potentialPeak As Double = emaValues(i - 1)

                    ' Check if swing from the last swing is significant
                    If Math.Abs(potentialPeak - lastSwing) >= adaptiveMinSwing Then
                        ' Confirm with future bars if possible
                        Dim isConfirmed As Boolean = True

                        For j As Integer = 1 To confirmBars
                            If i + j - 1 < dataCount AndAlso emaValues(i + j - 1) > potentialPeak Then
                                isConfirmed = False
                                Exit For
                            End If
                        Next

                        If isConfirmed Then
                            ' Use the raw signal value 5 for downtrend
                            signals(i) = 5
                            lastSwing = potentialPeak
                            lastSwingIndex = i
                            currentTrend = 5
                        End If
                    End If

                    ' Trough detection: transition from falling to rising EMA
                ElseIf slopePrev < 0 AndAlso slopeCurrent >= 0 Then
                    ' Potential trough detected
                    Dim potentialTrough As Double = emaValues(i - 1)

                    ' Check if swing from the last swing is significant
                    If Math.Abs(potentialTrough - lastSwing) >= adaptiveMinSwing Then
                        ' Confirm with future bars if possible
                        Dim isConfirmed As Boolean = True

                        For j As Integer = 1 To confirmBars
                            If i + j - 1 < dataCount AndAlso emaValues(i + j - 1) < potentialTrough Then
                                isConfirmed = False
                                Exit For
                            End If
                        Next

                        If isConfirmed Then
                            ' Use the raw signal value 3 for uptrend
                            signals(i) = 3
                            lastSwing = potentialTrough
                            lastSwingIndex = i
                            currentTrend = 3
                        End If
                    End If
                End If

                ' Breakout detection for EMA-based signals
                ' If in uptrend and the EMA falls below the last swing
                If currentTrend = 3 Then
                    If i - lastSwingIndex >= breakoutBars Then
                        If emaValues(i) < lastSwing Then
                            signals(i) = 5
                            lastSwing = emaValues(i)
                            lastSwingIndex = i
                            currentTrend = 5
                        End If
                    End If
                End If
                ' If in downtrend and the EMA rises above the last swing
                If currentTrend = 5 Then
                    If i - lastSwingIndex >= breakoutBars Then
                        If emaValues(i) > lastSwing Then
                            signals(i) = 3
                            lastSwing = emaValues(i)
                            lastSwingIndex = i
                            currentTrend = 3
                        End If
                    End If
                End If
            Next


        Catch ex As Exception
        End Try

        Return signals
    End Function

End Module
