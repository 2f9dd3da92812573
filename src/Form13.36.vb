' Simulates future closing prices to estimate a stop-loss and a price target for the charted
' symbol. Both stoploss and findtarget repeatedly add a randomly moved close and call
' simulateFranklin. simulateFranklin appends that close to the shared smalllist and recomputes a
' 50-bar weighted average and its 25-period EMA, returning their percent gap for the last two
' bars. stoploss runs those gaps through a band-based turning-point scan, and findtarget recurses
' until the gap crosses a level. The methods share state in the fields smalllist, peakarray,
' iteration, overclocking, simrun and targets, and findmultiplier scales every move by
' timeinterval.
Imports System.DirectoryServices
Imports XyChartNet
Imports MetaLib.vbpi
Imports MetaLib
Imports System.Data.SqlClient
Partial Public Class Form13
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared so that the many recursive findtarget calls draw from one generator rather than
    ''' creating new instances that could share a time-based seed.
    ''' </summary>
    Private Shared ReadOnly sharedRnd As New Random()



    ''' <summary>
    ''' Simulates up to 150 closes, moving mostly down for lcall 3 and up for lcall 5, until the
    ''' newest detected turning point is no longer of the lcall kind; stop_loss gets the last
    ''' simulated price.
    ''' </summary>
    Public Function stoploss()
        Try
            Dim percentage As Double
            Dim counter As Integer = 0
            Dim sc_counter As Integer = 0
            Dim franklinlist As New ArrayList
            Dim frank_closelist As New ArrayList
            Dim sortedfranklin As New ArrayList
            Dim rnd As New Random()
            ' szvar triples daily moves, except for symbols containing "^", which keep the base
            ' size.
            Dim szvar As Integer = 3
            If currentsymbol.Contains("^") Then
                szvar = 1
            End If
            ' Three of the four entries share a sign, so a random index from 0 to 3 biases each
            ' move: mostly downward here and mostly upward in the arrays ending in 1. The strings
            ' become Double when assigned to percentage.
            Dim daily_actual_percentage() As String = {"-0.002", "-0.0015", "-0.0015", "0.001"}
            Dim daily_actual_percentage1() As String = {"0.002", "0.0015", "0.0015", "-0.001"}
            Dim intraday_actual_percentage() As String = {"-0.0003", "-0.0002", "-0.0002", "0.0002"}
            Dim intraday_actual_percentage1() As String = {"0.0003", "0.0002", "0.0002", "-0.0002"}

            ' smalllist is shared with simulateFranklin, which appends every simulated close, so
            ' it must start from the real closes.
            smalllist.Clear()
            peakarray.Clear()
            ' Both windows skip 80 bars at each end of the range for stepback; franklinlist grows
            ' with simulated values, while sortedfranklin keeps only real ones for low and high.
            franklinlist.AddRange(TradingSimulator.franklinlists(80, ichart.countlist(stepback) - 80))
            sortedfranklin.AddRange(TradingSimulator.franklinlists(80, ichart.countlist(stepback) - 80))
            Dim count2 As Double


            smalllist.AddRange(ichart.closelists(80, ichart.countlist(stepback) - 80))
            frank_closelist.AddRange(smalllist)

            count2 = smalllist.Count
            sortedfranklin.Sort()
            Dim low As Object = sortedfranklin(0)
            ' count2 comes from smalllist. This assumes sortedfranklin has the same length, so that
            ' this index is its largest value.
            Dim high As Object = sortedfranklin(count2 - 1)
            ' The initial band half-width is 5% of the real range; for example, high 40 and low
            ' -30 give 3.5, so the bands sit at the first value ±3.5.
            Dim diff_hilo As Object = (high - low) * 0.05


            Dim lowerband As Object = franklinlist(0) - diff_hilo
            Dim upperband As Object = franklinlist(0) + diff_hilo
            Dim ini_Price As Double
            Dim signalprice As Double
            Dim highvalue, highindex, lowvalue, lowindex As Object


            While sc_counter < 150
                If pdata = "Daily" Then
                    If lcall = 3 Then
                        percentage = daily_actual_percentage(rnd.Next(0, 4))
                    ElseIf lcall = 5 Then
                        percentage = daily_actual_percentage1(rnd.Next(0, 4))
                    End If

                    If percentage > 0 Then
                        ' Example: Daily, lcall 3, a pick of -0.0015 and szvar 3 with timeinterval
                        ' 5 (multiplier 1000) give -0.0045 - 0.005 = -0.0095, so a close of 100.00
                        ' becomes 99.05. The interval term always widens the move in the direction
                        ' of its sign.
                        percentage = percentage * szvar + Math.Round(timeinterval / findmultiplier(timeinterval, pdata), 5)
                    Else
                        percentage = percentage * szvar - Math.Round(timeinterval / findmultiplier(timeinterval, pdata), 5)
                    End If
                ElseIf pdata = "Intraday" Then
                    If lcall = 3 Then
                        percentage = intraday_actual_percentage(rnd.Next(0, 4))
                    ElseIf lcall = 5 Then
                        percentage = intraday_actual_percentage1(rnd.Next(0, 4))
                    End If
                    If percentage > 0 Then
                        ' Intraday moves skip szvar; for example, 0.0002 with timeinterval 60
                        ' (multiplier 80000) gives 0.0002 + 0.00075 = 0.00095.
                        percentage = percentage + Math.Round(timeinterval / findmultiplier(timeinterval, pdata), 5)
                    Else
                        percentage = percentage - Math.Round(timeinterval / findmultiplier(timeinterval, pdata), 5)
                    End If
                End If

                ' peakarray is rebuilt on each pass because the scan below rereads the whole of
                ' franklinlist.
                peakarray.Clear()

                ' Each step grows from the previous close, real or simulated, because
                ' simulateFranklin appends every new price to smalllist. Formatting rounds the
                ' price to cents before it converts back to Double.
                ini_Price = Format$((smalllist(count2 - 1)) * (1 + percentage), "0.00")
                frank_closelist.Add(ini_Price)


                Dim value = simulateFranklin(ini_Price)
                ' If simulateFranklin returns Nothing, the pair defaults to (0, 0) and a zero
                ' oscillator value is appended.
                Dim kvp As KeyValuePair(Of Double, Double) = If(value Is Nothing, New KeyValuePair(Of Double, Double)(), CType(value, KeyValuePair(Of Double, Double)))


                franklinlist.Add(kvp.Key)

                count2 = franklinlist.Count
                Dim peaktype As Integer = -1
                counter = 0
                ' This is a hysteresis scan: a turning point counts only when the value leaves the
                ' band on the side opposite the last extreme. The half-width is 5% of high for
                ' positive values and 5% of -low for negative ones; for example, high 40 gives 2
                ' and low -30 gives 1.5.
                Do While (counter < count2)
                    Dim data = franklinlist(counter)
                    If data > 0 Then
                        diff_hilo = high * 0.05
                    Else
                        diff_hilo = (0 - low) * 0.05
                    End If



                    If (data > upperband) Then
                        ' Breaking above upperband after a trough records the lowest point since
                        ' then as type 3. Each entry holds the index, the value, the type and the
                        ' current simulated price.
                        If peaktype = 1 Then
                            Dim peakentry As String = lowindex & "," & lowvalue & "," & "3" & "," & ini_Price
                            peakarray.Add(peakentry)
                        End If
                        lowerband = data - diff_hilo
                        upperband = data + diff_hilo
                        peaktype = 0
                        highvalue = data
                        highindex = counter
                    End If
                    ' Tracking the running extreme since the last break makes the recorded point
                    ' the true high, not the value that broke the band.
                    If (highvalue <= data) Then
                        highvalue = data
                        highindex = counter
                    End If
                    If (data < lowerband) Then
                        ' Falling below lowerband after a rise records the running high as type 5.
                        If peaktype = 0 Then
                            Dim peakentry As String = highindex & "," & highvalue & "," & "5" & "," & ini_Price
                            peakarray.Add(peakentry)
                        End If
                        upperband = data + diff_hilo
                        lowerband = data - diff_hilo
                        peaktype = 1
                        lowvalue = data
                        lowindex = counter
                    End If
                    If (lowvalue >= data) Then
                        lowvalue = data
                        lowindex = counter
                    End If
                    counter = counter + 1
                Loop
                ' Only the newest turning point is used; if none has been found, indexing -1
                ' throws and the Catch returns "".
                Dim nexts = peakarray(peakarray.Count - 1).ToString.Split(",")
                Dim signaltype As Object
                signaltype = nexts(2)
                ' nexts(0) indexes both franklinlist and frank_closelist, which relies on the two
                ' being appended in step, one entry per simulated close.
                target_frank = franklinlist(nexts(0))
                signalprice = frank_closelist(nexts(0))

                sc_counter = sc_counter + 1
                ' signaltype is the string "3" or "5", converted for the comparison, so the loop
                ' ends once the newest turning point is the opposite kind.
                If signaltype <> lcall Then
                    Exit While
                End If
            End While
            ' The nextsignal field gets the close at the last turning point, not signaltype.
            Me.nextsignal = signalprice
            ' stop_loss is the last simulated price, rounded to 2 decimals.
            Me.stop_loss = Math.Round(ini_Price, 2)

        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Recursively simulates closes, moving mostly up for lcall 3 and down for lcall 5, until the
    ''' oscillator from simulateFranklin passes level (above it for lcall 3, at or below it
    ''' otherwise), then adds that price to targets.
    ''' </summary>
    Public Function findtarget(ByVal level As Double, ByVal trend As Integer, ByVal flin As Double)
        Try
            ' Checking at every recursion step lets cancellation of BackgroundWorker9 stop the
            ' chain.
            If BackgroundWorker9.CancellationPending Then
                Exit Function
            End If
            Dim rnd As Random = sharedRnd
            Dim c As Integer
            ' c is taken on entry; since simulateFranklin appends to smalllist, each recursive
            ' call starts from the newest close.
            c = smalllist.Count - 1
            Dim szvar As Integer = 3
            If currentsymbol.Contains("^") Then
                szvar = 1
            End If
            Dim daily_actual_percentage() As String = {"-0.002", "-0.0015", "-0.0015", "0.001"}
            Dim daily_actual_percentage1() As String = {"0.002", "0.0015", "0.0015", "-0.001"}
            Dim intraday_actual_percentage() As String = {"-0.0003", "-0.0002", "-0.0002", "0.0002"}
            Dim intraday_actual_percentage1() As String = {"0.0003", "0.0002", "0.0002", "-0.0002"}

            Dim daily_further() As String = {"-0.007", "-0.006", "-0.004", "0.003"}
            Dim daily_further1() As String = {"0.008", "0.007", "0.006", "-0.003"}

            Dim intraday_further() As String = {"-0.0008", "-0.0006", "-0.0003", "0.0003"}
            Dim intraday_further1() As String = {"0.0008", "0.0006", "0.0003", "-0.0003"}

            Dim percentage As Double
            ' With overclocking 0 the moves match stoploss with the signs reversed; with
            ' overclocking 1 they come from the larger further arrays.
            If overclocking = 0 Then
                'normal
                If pdata = "Daily" Then
                    If lcall = 3 Then
                        percentage = daily_actual_percentage1(rnd.Next(0, 4))
                    ElseIf lcall = 5 Then
                        percentage = daily_actual_percentage(rnd.Next(0, 4))
                    End If
                    If percentage > 0 Then
                        percentage = percentage * szvar + Math.Round(timeinterval / findmultiplier(timeinterval, pdata), 5)
                    Else
                        percentage = percentage * szvar - Math.Round(timeinterval / findmultiplier(timeinterval, pdata), 5)
                    End If

                ElseIf pdata = "Intraday" Then

                    If lcall = 3 Then
                        percentage = intraday_actual_percentage1(rnd.Next(0, 4))
                    ElseIf lcall = 5 Then
                        percentage = intraday_actual_percentage(rnd.Next(0, 4))
                    End If

                    If percentage > 0 Then
                        percentage = percentage + Math.Round(timeinterval / findmultiplier(timeinterval, pdata), 5)
                    Else
                        percentage = percentage - Math.Round(timeinterval / findmultiplier(timeinterval, pdata), 5)
                    End If

                End If
            ElseIf overclocking = 1 Then
                'overclocking test 1 where simulate next sells
                If pdata = "Daily" Then
                    If lcall = 3 Then
                        ' Daily example with timeinterval 5: a pick of 0.007 gives 0.007 + 0.005 =
                        ' 0.012.
                        percentage = daily_further1(rnd.Next(0, 4)) + timeinterval / 1000
                    ElseIf lcall = 5 Then
                        percentage = daily_further(rnd.Next(0, 4)) - timeinterval / 1000
                    End If
                ElseIf pdata = "Intraday" Then
                    If lcall = 3 Then
                        percentage = intraday_further1(rnd.Next(0, 4))
                    ElseIf lcall = 5 Then
                        percentage = intraday_further(rnd.Next(0, 4))
                    End If
                End If
            End If

            Dim ini_Price As Double = Format$(smalllist(c) * (1 + percentage), "0.00")


            Dim value = simulateFranklin(ini_Price)

            Dim kvp As KeyValuePair(Of Double, Double) = If(value Is Nothing, New KeyValuePair(Of Double, Double)(), CType(value, KeyValuePair(Of Double, Double)))


            ' iteration, overclocking and simrun are fields, so their values persist between calls
            ' and through the recursion.
            iteration = iteration + 1

            ' After 70 steps without a crossing, the current price is taken as a target,
            ' overclocking switches on, and smalllist restarts from real closes ending 10 bars
            ' earlier. One more recursive run follows only while simrun is below 2.
            If iteration > 70 Then
                target = ini_Price
                targets.Add(target)

                iteration = 0
                overclocking = 1

                simrun = simrun + 1

                smalllist.Clear()

                smalllist.AddRange(ichart.closelists(80, ichart.countlist(stepback) - 80 - 10))
                If simrun < 2 Then
                    findtarget(level, lcall, flin)
                    Exit Function
                Else
                    Exit Function
                End If
            End If


            If lcall = 3 Then
                ' Until the crossing, each recursive call adds one more close; the iteration limit
                ' above bounds the depth.
                If kvp.Key > level Then
                    target = ini_Price
                    targets.Add(target)


                Else
                    findtarget(level, lcall, flin)
                End If
            Else
                If kvp.Key <= level Then
                    target = ini_Price
                    targets.Add(target)


                Else
                    findtarget(level, lcall, flin)
                End If
            End If
        Catch ex As Exception
            ' Any failure resets stepback and hides both panels and the picture box.
            stepback = 0
            Panel9.Visible = False
            Panel10.Visible = False
            PictureBox1.Visible = False
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Maps timeinterval to the divisor for the interval term of the percentage. A key missing from
    ''' the table returns 0, and a pdata other than Daily or Intraday falls through to return
    ''' Nothing.
    ''' </summary>
    Public Function findmultiplier(inputValue As Integer, pdata As String)
        Try
            Dim intradaydict As New Dictionary(Of Integer, Integer) From {
                {1, 20000},
                {2, 15000},
                {5, 20000},
                {15, 40000},
                {60, 80000}
            }


            Dim dailykdict As New Dictionary(Of Integer, Integer) From {
                {1, 2000},
                {2, 900},
                {5, 1000},
                {20, 1750},
                {10, 277}
            }

            If pdata = "Daily" Then
                If dailykdict.ContainsKey(inputValue) Then
                    Return dailykdict(inputValue)
                Else
                    Return 0
                End If
            ElseIf pdata = "Intraday" Then
                If intradaydict.ContainsKey(inputValue) Then
                    Return intradaydict(inputValue)
                Else
                    Return 0
                End If

            End If
        Catch
        End Try
    End Function
    ''' <summary>
    ''' Appends newclose to smalllist and recomputes a 50-bar linearly weighted average (frank),
    ''' then its 25-period EMA seeded by a simple average. It returns (latest, previous) as the
    ''' percent by which frank sits above its EMA.
    ''' </summary>
    Public Function simulateFranklin(ByVal newclose As Double)
        Dim BufferSize As Integer = 50
        Dim sumclose As Double
        Dim factor = 25
        Dim counter As Integer = 0
        Dim tempcounter As Integer = 0
        Dim multiplier As Integer = 1
        Dim multistep As Integer = 1
        Dim constantsum As Integer = 0
        Dim constantsumclose As Double = 0
        Dim sma As Object
        Dim constantsma As Integer = 0


        Dim constantsumema As Object

        Dim multiplier3 As Object
        Dim currentema As Object




        Dim frank As New ArrayList
        Dim ema_close As New ArrayList

        Try
            smalllist.Add(newclose)

            'Considering buffer size above 25

            'add to frank

            multiplier3 = 2 / (factor + 1)

            ' The loop gives constantsum = 1 + 2 + ... + 50 = 1275, the total of the weights.
            While multistep < BufferSize + 1
                constantsum = constantsum + multistep
                multistep = multistep + 1
            End While

            ' The 49 placeholders keep frank index-aligned with smalllist, so frank(i) covers
            ' closes i-49 through i.
            While counter < BufferSize - 1
                frank.Add(1.79E+308)
                counter = counter + 1
            End While

            While counter < smalllist.Count
                ' Weights run from 1 to 50, oldest to newest in the window, and the running sum is
                ' rounded to one decimal at each step. A non-numeric entry is skipped but still
                ' uses up a weight.
                For Each element As Object In smalllist.GetRange(tempcounter, BufferSize)
                    If IsNumeric(element) Then
                        constantsumclose = Format$(constantsumclose + (element * multiplier), "0.0")
                    End If
                    multiplier = multiplier + 1
                Next
                frank.Add(constantsumclose / constantsum)

                constantsumclose = 0
                multiplier = 1
                counter = counter + 1
                tempcounter = tempcounter + 1
            End While


            'SMA -CALCULATION
            While constantsma < (BufferSize - 1 + factor - 1)
                ' The 73 placeholders (49 + 24) align ema_close with frank. The seed SMA of
                ' frank(49..73) lands at index 73, so at least 74 closes are needed or GetRange
                ' throws.
                ema_close.Add(1.79E+308)
                constantsma = constantsma + 1
            End While

            For Each element As Object In frank.GetRange(BufferSize - 1, factor)
                sumclose = sumclose + element
            Next
            sma = sumclose / factor
            ema_close.Add(sma)
            constantsma = constantsma + 1


            'EMA calculation

            While constantsma < frank.Count
                constantsumema = frank(constantsma)
                ' multiplier3 = 2/26 ≈ 0.0769, so each EMA value is 7.7% of the new frank value
                ' plus 92.3% of the previous EMA.
                currentema = constantsumema * multiplier3 + ema_close(constantsma - 1) * (1 - multiplier3)

                ema_close.Add(currentema)
                constantsma = constantsma + 1
            End While


            Dim li3 As Integer = frank.Count - 1
            Dim targetvar As Object
            Dim x As Object

            ' Example: frank 102 and EMA 100 give 1.96. The previous value x rests on a real EMA
            ' only when smalllist holds at least 75 closes.
            targetvar = (frank(li3) - ema_close(li3)) / frank(li3) * 100
            x = (frank(li3 - 1) - ema_close(li3 - 1)) / frank(li3 - 1) * 100

            Dim kvp As New KeyValuePair(Of Double, Double)(targetvar, x)
            Return kvp

        Catch se As StackOverflowException
            ' Only StackOverflowException is caught here; other exceptions reach the calling
            ' method's handler.
            Panel9.Visible = False
            Panel10.Visible = False
            PictureBox1.Visible = False
            Exit Function
        End Try

    End Function
End Class
