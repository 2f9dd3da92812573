' Turns one symbol's closing prices into a 50-day weighted average, its 25-day EMA, their percent
' gap (syvanix) and a 5-day EMA, then scans these series for up and down signals. analyze or
' analyze_old must run first, once MarketDataService holds the symbol's closes; it refills the
' module-level lists, which it keeps index-aligned with the close series. result, ScanSymbol,
' findarrows, findarrows_old and ranklist then read those lists together with the public settings
' and add matches to uparrow, downarrow or StockList. Every method swallows its own exceptions, so
' failures show up as Nothing, 0 or partly filled lists.
Option Explicit On

Module checkme

    ''' <summary>
    ''' Percent gap between the weighted average and its EMA, one entry per close. After analyze,
    ''' the first 74 entries (indexes 0 to 73) hold the 1.79E308 padding.
    ''' </summary>
    Public syvanix As New ArrayList
    ''' <summary>
    ''' ranklist adds one row per symbol to this table: symbol, name and rank value.
    ''' </summary>
    Public StockList As New DataTable("stocklist")

    ''' <summary>
    ''' 50-day weighted average of the closes. Index k matches close k, and the first 49 slots are
    ''' padding.
    ''' </summary>
    Private wmalist As New ArrayList
    ''' <summary>
    ''' 25-period EMA of wmalist. Its first real value is at index 73.
    ''' </summary>
    Private wmaema As New ArrayList
    ''' <summary>
    ''' Filled only by analyze_old, with wma minus EMA. result reads it.
    ''' </summary>
    Private frank As New ArrayList
    ''' <summary>
    ''' analyze fills it with a 5-period EMA of syvanix, and analyze_old with a 5-period EMA of
    ''' frank. findarrows and stdevline read it.
    ''' </summary>
    Private frankema As New ArrayList
    ''' <summary>
    ''' Holds frank minus frankema, newest first. Only analyze_old fills it.
    ''' </summary>
    Private netema As New ArrayList

    ''' <summary>
    ''' Selects the scan path. In result, 0 jumps straight to the depth checks. In ScanSymbol, 0
    ''' runs the trend checks and then the depth checks.
    ''' </summary>
    Public scantype = 0
    ''' <summary>
    ''' These are late-bound settings that the scan methods read. Only result and ScanSymbol write
    ''' lowcut and highcut, and they derive them from cutoff on the depth path.
    ''' </summary>
    Public cutoff As Object
    ''' <summary>
    ''' In result and ScanSymbol, 0 asks for a rising syvanix inside the lowcut to highcut band, and
    ''' 1 asks for a run of rises.
    ''' </summary>
    Public trend As Object
    Public strength As Object
    ''' <summary>
    ''' ndays and strength set how many consecutive rises result's trend 1 path needs, and the
    ''' percent each rise must exceed.
    ''' </summary>
    Public ndays As Object
    Public lowcut As Object
    Public highcut As Object
    ''' <summary>
    ''' 0 ranks on the last syvanix value. Any other value ranks on the last running integral.
    ''' </summary>
    Public rankby As Object
    ''' <summary>
    ''' Picks the marker scheme in findarrows and findarrows_old. 2 scans the integral, 3 marks the
    ''' integral's zero crossings, 4 marks its turning points, 5 filters the band marks, and 0 adds
    ''' sign-change or deviation-line marks.
    ''' </summary>
    Public tradetype As Object
    ''' <summary>
    ''' findarrows and findarrows_old add rows of symbol, name, days back from the newest entry, and
    ''' the scanned value at the mark. Each Rows.Add passes four values.
    ''' </summary>
    Public uparrow As New DataTable("buylist")
    Public downarrow As New DataTable("selllist")
    ''' <summary>
    ''' Holds the final running sum from the latest syvanixintegral call.
    ''' </summary>
    Public lastintegral As Object

    ''' <summary>
    ''' Builds wmalist, wmaema, ag, syvanix and frankema for the loaded symbol, all aligned to the
    ''' same day index. It has no Return, so the result is always Nothing.
    ''' </summary>
    Public Function analyze()
        Dim p = 50 'trendline period
        Dim q = 25 'ema period
        Dim r = 5 'trendline smoothing period
        Dim t = 0
        Dim u = 0
        Dim v = 1
        Dim w = 1
        Dim y = 0
        Dim x = 0.0
        Dim aa = 0
        Dim ab = 0.0
        Dim ac As Object
        Dim ad As Object
        Dim ae As Object
        Dim af As Object
        Dim ag = New ArrayList
        Dim ah = 0
        Dim ai = 0.0

        Try
            wmalist.Clear()
            wmaema.Clear()
            ag.Clear()
            frankema.Clear()
            syvanix.Clear()
            ' ad = 2 / 26, about 0.0769, is the weight each new wma value gets in the 25-period
            ' EMA.
            ad = 2 / (q + 1)
            ' y ends as 1 + 2 + ... + 50 = 1275, the sum of the weights. Dividing by it turns each
            ' weighted sum into an average.
            Do While w < p + 1
                y = y + w 'expected average sum
                w = w + 1
            Loop

            Do While t < p - 1
                ' 1.79E308, close to Double.MaxValue, marks a day with no value yet. It keeps
                ' every list index-aligned with the close series; syvanixlists and syvanixemalists
                ' turn any value of 100 or more into 0.
                wmalist.Add(1.79 * (10 ^ 308))
                t = t + 1
            Loop

            ' The newest close sets the scale for the whole series. When it is under 100, every
            ' close enters the weighted sum times 10, so wmalist, wmaema and ag sit at ten times
            ' the price level.
            Dim qq As Integer = 1
            If MarketDataService.closelst(MarketDataService.countlist() - 1) < 100 Then
                qq = 10
            End If
            ' Each pass weights the items from closelists(u, p) by 1, 2, 3 and so on, in the order
            ' they come, then divides by 1275. Example: 50 equal closes of 20 with qq 10 give 20 *
            ' 10 * 1275 / 1275 = 200. u starts at 0 while t starts at 49, so wmalist(49) is the
            ' first real value. When countlist is at least 49, wmalist ends with one entry per
            ' close.
            Do While t < MarketDataService.countlist() 'start of array
                For Each item In MarketDataService.closelists(u, p)
                    x = x + (item * v * qq) 'cal wma for each day sum
                    v = v + 1 'x arranged to conform to Sum(x*y)
                Next
                wmalist.Add(x / y) 'standardized x with each y as constant
                x = 0 'reset x for next wma
                v = 1 'reset x arg for next wma
                t = t + 1 'move 1 day forward for n period
                u = u + 1 'move 1 day forward for 1 period
            Loop

            ' Writes 49 + 24 = 73 pad slots into wmaema, ag and syvanix. Index 73 is filled by the
            ' seed below, so all three stay aligned with wmalist.
            Do While aa < p - 1 + (q - 1)
                wmaema.Add(1.79 * (10 ^ 308))
                ag.Add(1.79 * (10 ^ 308))
                syvanix.Add(1.79 * (10 ^ 308))
                aa = aa + 1
            Loop

            Dim dd As Object
            ' The seed is the plain average of the first 25 real wma values, wmalist(49) to
            ' wmalist(73), stored at index 73. With fewer than 74 closes GetRange throws, and the
            ' Catch leaves the lists holding only padding.
            For Each item In wmalist.GetRange(p - 1, q)
                ab = ab + item
            Next
            ac = ab / q
            wmaema.Add(ac)
            ag.Add(1.79 * (10 ^ 308))
            syvanix.Add(1.79 * (10 ^ 308))
            aa = aa + 1

            ' From index 74 on, each EMA value is 0.0769 of today's wma plus 0.9231 of yesterday's
            ' EMA. Example: a wma of 110 over a prior EMA of 100 gives 110 * 0.0769 + 100 * 0.9231
            ' = 100.77.
            Do While aa < wmalist.Count
                ae = wmalist.Item(aa)
                af = ae * ad + wmaema.Item(aa - 1) * (1 - ad)
                wmaema.Add(af)
                ag.Add(ae - af)
                ' syvanix is the gap between the wma and its ema, in percent of the wma. Example:
                ' wma 110, ema 100 gives (110 - 100) / 110 * 100 = 9.09. The ratio does not change
                ' under the qq scaling; ag does.
                Dim fv As Object = ((ae - af) / ae) * 100
                syvanix.Add(fv)
                aa = aa + 1
            Loop

            ' frankema padding is 50 + 24 + 4 = 78 slots, so its first value sits at index 78.
            Do While ah < p + (q - 1) + (r - 1)
                frankema.Add(1.79 * (10 ^ 308))
                ah = ah + 1
            Loop

            ' Seed for frankema: plain average of syvanix(74) to syvanix(78), stored at index 78.
            ' This throws unless there are at least 79 closes, and the Catch then leaves frankema
            ' holding only padding.
            For Each item In syvanix.GetRange(p + q - 1, r)
                ai = ai + item
            Next
            dd = ai / r
            frankema.Add(dd)
            ah = ah + 1
            Dim fc = 2 / (r + 1)
            ' The loop runs to the end of syvanix, so frankema ends the same length as syvanix and
            ' wmalist.
            Do While ah < syvanix.Count
                Dim fe As Object
                ' Each step smooths syvanix with weight 1/3 (fc = 2 / 6).
                fe = syvanix.Item(ah) * fc + frankema.Item(ah - 1) * (1 - fc)
                frankema.Add(fe)
                ah = ah + 1
            Loop
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Runs the same wma and EMA steps as analyze, but also fills frank with wma minus EMA, and
    ''' smooths frank rather than syvanix into frankema. result reads frank and frankema. After
    ''' analyze alone, frank is empty, so result fails at its first Item call and returns Nothing.
    ''' </summary>
    Public Function analyze_old()
        Dim p = 50 'trendline period
        Dim q = 25 'ema period
        Dim r = 5 'trendline smoothing period
        Dim t = 0
        Dim u = 0
        Dim v = 1
        Dim w = 1
        Dim y = 0
        Dim x = 0
        Dim aa = 0
        Dim ab = 0
        Dim ac As Object
        Dim ad As Object
        Dim ae As Object
        Dim af As Object
        Dim ah = 0
        Dim ai = 0

        Try
            wmalist.Clear()
            wmaema.Clear()
            frank.Clear()
            frankema.Clear()
            netema.Clear()
            syvanix.Clear()
            ad = 2 / (q + 1)
            Do While w < p + 1
                y = y + w 'expected average sum
                w = w + 1
            Loop

            Do While t < p - 1
                wmalist.Add(1.79 * (10 ^ 308))
                t = t + 1
            Loop

            Dim qq As Integer = 1
            If MarketDataService.closelst(MarketDataService.countlist() - 1) < 100 Then
                qq = 10
            End If
            Do While t < MarketDataService.countlist() 'start of array
                For Each item In MarketDataService.closelists(u, p)
                    x = x + (item * v * qq) 'cal wma for each day sum
                    v = v + 1 'x arranged to conform to Sum(x*y)
                Next
                wmalist.Add(x / y) 'standardized x with each y as constant
                x = 0 'reset x for next wma
                v = 1 'reset x arg for next wma
                t = t + 1 'move 1 day forward for n period
                u = u + 1 'move 1 day forward for 1 period
            Loop

            Do While aa < p - 1 + (q - 1)
                wmaema.Add(1.79 * (10 ^ 308))
                frank.Add(1.79 * (10 ^ 308))
                syvanix.Add(1.79 * (10 ^ 308))
                aa = aa + 1
            Loop

            Dim dd As Object
            For Each item In wmalist.GetRange(p - 1, q)
                ab = ab + item
            Next
            ac = ab / q
            wmaema.Add(ac)
            frank.Add(1.79 * (10 ^ 308))
            syvanix.Add(1.79 * (10 ^ 308))
            aa = aa + 1

            Do While aa < wmalist.Count
                ae = wmalist.Item(aa)
                af = ae * ad + wmaema.Item(aa - 1) * (1 - ad)
                wmaema.Add(af)
                frank.Add(ae - af)
                syvanix.Add(((ae - af) / ae) * 100)
                aa = aa + 1
            Loop

            ' Writes 49 + 24 + 4 = 77 slots, one fewer than analyze, so the seed built from
            ' frank(74) to frank(78) lands at index 77.
            Do While ah < p - 1 + (q - 1) + (r - 1)
                frankema.Add(1.79 * (10 ^ 308))
                ah = ah + 1
            Loop

            For Each item In frank.GetRange(p + q - 1, r)
                ai = ai + item
            Next
            dd = ai / r
            frankema.Add(dd)
            ah = ah + 1
            Dim fc = 2 / (r + 1)
            ' Each step also stores frank minus its smoothed value in netema, starting from index
            ' 78. Until the Reverse below, netema(0) pairs with frank(78).
            Do While ah < frank.Count
                Dim fe As Object
                fe = frank.Item(ah) * fc + frankema.Item(ah - 1) * (1 - fc)
                frankema.Add(fe)
                netema.Add(frank.Item(ah) - fe)
                ah = ah + 1
            Loop
            ' Reverse puts the newest difference first.
            netema.Reverse()
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Classifies the newest syvanix values: 1 for an up pattern, 2 for a down pattern, and Nothing
    ''' for no match or an error.
    ''' </summary>
    Public Function result()
        Dim o As Integer = 0
        Dim ak As Integer = 0
        Try
            Dim i, j, k, l, m, n As Object
            ' i is the newest index of frank, and syvanix is read at that same index. The two line
            ' up while they have the equal lengths that analyze_old leaves them with.
            i = frank.Count - 1
            j = frankema.Count - 1
            k = frank.Item(i)
            l = frank.Item(i - 1)
            m = frankema.Item(j)
            n = frankema.Item(j - 1)

            Dim syvanix1 As Object
            Dim syvanix2 As Object
            Dim syvanix3 As Object
            syvanix1 = syvanix.Item(i)
            syvanix2 = syvanix.Item(i - 1)
            syvanix3 = syvanix.Item(i - 2)

            ' scantype 0 skips the settings-driven checks below and uses the cutoff band and fixed
            ' thresholds instead.
            If scantype = 0 Then GoTo depth
            ' Uses lowcut and highcut as they stand. They are computed from cutoff only on the
            ' depth path, so this branch relies on values set earlier.
            If trend = 0 Then
                If syvanix1 > syvanix2 Then
                    If syvanix1 < highcut And syvanix1 > lowcut Then
                        Return 1
                    End If
                End If
            End If

            If trend = 1 Then
                Dim itr As Integer = 0
                ' Walks back from the newest value and stops at the first day that did not rise.
                ' Example: ndays 2, strength 4, syvanix 1.0, 1.1, 1.2 gives changes of 9.1 and
                ' 10.0, newest first. Both exceed 4, so itr reaches 2.
                Do While ak < ndays
                    Dim currentValue As Object = syvanix.Item(i - ak)
                    Dim previousValue As Object = syvanix.Item(i - ak - 1)
                    Dim changePercent
                    If currentValue <= previousValue Then
                        Exit Do
                    End If

                    ' Dividing by a negative previous value makes a rise come out negative, which
                    ' Math.Abs undoes. Example: -2 to -1 gives -50, which counts as 50.
                    changePercent = Math.Round((currentValue - previousValue) / previousValue * 100, 1)
                    If Math.Abs(changePercent) > strength Then
                        itr = itr + 1
                    End If
                    ak = ak + 1
                Loop
                ' Needs every rise to exceed strength and the last syvanix to be above -2.5.
                If itr = ndays And syvanix1 > -2.5 Then
                    Return 1
                End If
            End If

            ' The down check runs only while the newest frank value is positive, that is, while
            ' the wma is above its EMA.
            If k > 0 Then
                Dim t1 = 0
                Dim itr = 0
                ' Same walk as above, but for falls, fixed at three days and 3 percent, with each
                ' drop measured against the earlier value. Example: 2.0, 1.9, 1.8, 1.7 gives 5.6,
                ' 5.3 and 5.0, newest first, so t1 is 3.
                Do While itr < 3
                    Dim currentValue As Object = syvanix.Item(i - itr)
                    Dim previousValue As Object = syvanix.Item(i - itr - 1)
                    Dim changePercent
                    If currentValue > previousValue Then
                        Exit Do
                    End If

                    changePercent = Math.Round((previousValue - currentValue) / previousValue * 100, 1)
                    If Math.Abs(changePercent) > 3 Then
                        t1 = t1 + 1
                    End If
                    itr = itr + 1
                Loop
                ' Three straight falls of more than 3 percent each, with the last syvanix under
                ' 2.5.
                If t1 = 3 And syvanix1 < 2.5 Then
                    Return 2
                End If
            End If
depth:
            'depth scan
            If scantype = 0 Then
                If trend = 0 Then
                    ' A cutoff of 0 gives a fixed band of -0.05 to 0.05. Otherwise the band runs
                    ' from cutoff times 1.05 to cutoff times 0.95; for a cutoff of -2 that is -2.1
                    ' to -1.9. The values stay in lowcut and highcut for later calls.
                    If cutoff = 0 Then
                        lowcut = -0.05
                        highcut = 0.05
                    Else
                        highcut = 0.95 * cutoff
                        lowcut = 1.05 * cutoff
                    End If
                    If syvanix1 > syvanix2 Then
                        If syvanix1 < highcut And syvanix1 > lowcut Then
                            Return 1
                        End If
                    End If
                End If

                If trend = 1 Then
                    Dim itr As Integer = 0
                    ' ak is still 0 here, because scantype 0 jumped past the first loop. This path
                    ' needs three consecutive rises of more than 3 percent each, and puts no bound
                    ' on the last value.
                    Do While ak < 3
                        Dim currentValue As Object = syvanix.Item(i - ak)
                        Dim previousValue As Object = syvanix.Item(i - ak - 1)
                        Dim changePercent
                        If currentValue <= previousValue Then
                            Exit Do
                        End If

                        changePercent = Math.Round((currentValue - previousValue) / previousValue * 100, 1)
                        If Math.Abs(changePercent) > 3 Then
                            itr = itr + 1
                        End If
                        ak = ak + 1
                    Loop
                    If itr = 3 Then
                        Return 1
                    End If
                End If

                ' The depth down check keys on syvanix itself being under 0.01, not on frank, and
                ' puts no extra bound on the last value.
                If syvanix1 < 0.01 Then
                    Dim t1 = 0
                    Dim itr = 0
                    Do While itr < 3
                        Dim currentValue As Object = syvanix.Item(i - itr)
                        Dim previousValue As Object = syvanix.Item(i - itr - 1)
                        Dim changePercent
                        If currentValue > previousValue Then
                            Exit Do
                        End If

                        changePercent = Math.Round((previousValue - currentValue) / previousValue * 100, 1)
                        If Math.Abs(changePercent) > 3 Then
                            t1 = t1 + 1
                        End If
                        itr = itr + 1
                    Loop
                    If t1 = 3 Then
                        Return 2
                    End If
                End If
            End If
            'depth scan
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Calls scanfast(sym) first. If countlist then returns more than 0, it appends "sym,name" to
    ''' goodlist.txt; otherwise to badlist.txt. Both paths are relative, so they resolve against the
    ''' working directory. StreamWriter with True creates a missing file and appends to an existing
    ''' one.
    ''' </summary>
    Public Function createlist(sym As String, nam As String)
        Try
            MarketDataService.scanfast(sym)
            Dim strfilePath As String = "goodlist.txt"
            Dim strfilePatha As String = "badlist.txt"
            If MarketDataService.countlist() > 0 Then
                Dim objWriter As New System.IO.StreamWriter(strfilePath, True)
                objWriter.WriteLine(sym & "," & nam)
                objWriter.Close()
            Else
                Dim objWriter As New System.IO.StreamWriter(strfilePatha, True)
                objWriter.WriteLine(sym & "," & nam)
                objWriter.Close()
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Drops the first n syvanix entries. A negative n makes RemoveRange throw, and the Catch
    ''' leaves syvanix unchanged.
    ''' </summary>
    Public Function slice(n As Integer)
        Try
            ' RemoveRange checks its bounds before removing, so an n past Count leaves syvanix
            ' unchanged. Afterwards syvanix indexes no longer line up with frankema or wmalist.
            syvanix.RemoveRange(0, n)
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' The rank value is the last syvanix (rankby 0) or the last running integral. Rows.Add needs
    ''' StockList to have three columns; otherwise the add throws and is swallowed.
    ''' </summary>
    Public Function ranklist(sym As String, name As String)
        Try
            ' closelst is called with no index here. A symbol whose value is 1 or less gets no
            ' row.
            Dim lastprice = MarketDataService.closelst()
            Dim lastsyvanix
            Dim rankvalue As Object
            If rankby = 0 Then
                ' rankby 0 takes the raw last syvanix value, without the zeroing of values of 100
                ' or more that syvanixlists applies on the integral path.
                lastsyvanix = syvanix.Count - 1
                rankvalue = syvanix(lastsyvanix)
            Else
                Dim listsyvanix As New ArrayList
                ' syvanixintegral also sets lastintegral, so after this call it equals rankvalue.
                listsyvanix.AddRange(syvanixintegral(0, syvanix.Count()))
                rankvalue = listsyvanix(listsyvanix.Count - 1)
            End If

            If lastprice > 1 Then
                StockList.Rows.Add(sym, name, rankvalue)
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Trapezoid running sum over syvanixlists(n, m). Example: 1, 3, 5, 7 gives 1, 2, 6, 12;
    ''' element 0 is the raw value. This needs m of at least 3, otherwise the result is Nothing and
    ''' callers' AddRange throws.
    ''' </summary>
    Public Function syvanixintegral(n As Integer, m As Integer)
        Try

            Dim prevsum As Object
            Dim integ As Object
            Dim list As New ArrayList
            Dim outlist As New ArrayList
            list.AddRange(syvanixlists(n, m))

            prevsum = (list.Item(1) + list.Item(0)) / 2
            integ = ((list.Item(2) + list.Item(1)) / 2) + prevsum
            outlist.Add(list.Item(0))
            outlist.Add(prevsum)
            outlist.Add(integ)
            prevsum = integ
            ' outlist gets one entry per input, so outlist(k) lines up with syvanix(n + k). The
            ' loop extends the sum from index 3 up to m - 1.
            Dim idx As Integer = 3
            Do While idx < m
                integ = ((list.Item(idx) + list.Item(idx - 1)) / 2) + prevsum
                outlist.Add(integ)
                prevsum = integ
                idx = idx + 1
            Loop

            Dim lastindex As Integer
            lastindex = outlist.Count - 1
            lastintegral = outlist.Item(lastindex)

            Return outlist
        Catch
        End Try
    End Function

    ''' <summary>
    ''' Copies m syvanix values, starting at index n, into a new list in order. For n 80 and m 3 it
    ''' returns syvanix(80), syvanix(81) and syvanix(82).
    ''' </summary>
    Public Function syvanixlists(n As Integer, m As Integer)
        Try
            Dim ftemp As New ArrayList
            Dim va As Integer = 0
            Do While va < m
                ' Padding sentinels and any value of 100 or more count as 0. A range past the end
                ' of syvanix returns Nothing.
                If syvanix(n + va) < 100 Then
                    ftemp.Add(syvanix(n + va))
                Else
                    ftemp.Add(0)
                End If
                va = va + 1
            Loop
            Return ftemp
        Catch
        End Try
    End Function

    ''' <summary>
    ''' Marks turning points on syvanix, or on its integral when tradetype is 2. Only the most
    ''' recent mark is reported: 1 for up, 2 for down, 0 for no marks, -1 on error, Nothing
    ''' otherwise. With [type] "down" only sell rows are added.
    ''' </summary>
    Public Function findarrows_old(sym As String, name As String, [type] As String)
        Dim highval, highidx, lowval, lowidx As Object
        Try
            Dim m As Integer = 0
            Dim n As Integer = 0
            ' n is 0 and o is syvanix.Count, so the scan covers the whole series from index 0. q
            ' keeps the values in day order, and r is a copy to sort.
            Dim o As Integer = syvanix.Count
            Dim p = 0.05
            Dim q As New ArrayList
            Dim r As New ArrayList
            Dim s As New ArrayList
            Dim t As New ArrayList
            Dim u, v As String
            Dim w, x, y, z, aa
            Dim ac = -1
            ' p sets the band width as a share of the range: 0.05 normally and 1 for tradetype 0,
            ' where a sign-change pass below adds its own marks.
            If tradetype = 0 Then
                p = 1
            End If
            If tradetype = 2 Then
                Dim listsyvanix As New ArrayList
                listsyvanix.AddRange(syvanixintegral(n, o))
                q.AddRange(listsyvanix)
                r.AddRange(listsyvanix)
            Else
                q.AddRange(syvanix.GetRange(n, o))
                r.AddRange(syvanix.GetRange(n, o))
            End If
            m = 0
            ' After the sort, x is the smallest value and w the largest. The first band is the
            ' full range times p around q(0), with z as its lower edge and aa as its upper edge.
            r.Sort()
            x = r(0)
            w = r(o - 1)
            y = (w - x) * p
            z = q(0) - y
            aa = q(0) + y
            u = ",3"
            v = ",5"
            ' This is a band breakout scan. ac is -1 before the first break, 0 after a break up,
            ' and 1 after a break down. A break above aa that follows a break down records the
            ' lowest point since then with code 3. A break below z that follows a break up records
            ' the highest point with code 5. Each break recentres the band on the current value,
            ' and the band stays there until the next break.
            Do While m < o

                Dim q1 As Object
                q1 = q.Item(m)
                ' The half-width depends on the value's sign: w * p above 0, and minus x times p
                ' at or below 0. Example: max 4, min -2 and p 0.05 give 0.2 for positive values
                ' and 0.1 otherwise.
                If q1 > 0 Then
                    y = w * p
                Else
                    y = (0 - x) * p
                End If
                ' Example with those numbers: the first band is 0.7 to 1.3 around q(0) = 1. A
                ' value of 1.4 breaks up and recentres the band to 1.2 to 1.6. After a peak of
                ' 1.5, a value of 1.1 falls below 1.2, so the index of 1.5 is recorded with code
                ' 5.
                If q1 > aa Then

                    If ac = 1 Then
                        Dim r1 As String
                        r1 = lowidx & u
                        s.Add(r1)
                    End If

                    z = q1 - y
                    aa = q1 + y
                    ac = 0
                    highval = q1
                    highidx = m
                End If

                ' The running high and low update every day and reset at each break, so a recorded
                ' index points at the extreme reached since the previous break, not at the break
                ' day.
                If highval <= q1 Then
                    highval = q1
                    highidx = m
                End If

                If q1 < z Then

                    If ac = 0 Then
                        Dim r1 As String
                        r1 = highidx & v
                        s.Add(r1)
                    End If

                    aa = q1 + y
                    z = q1 - y
                    ac = 1
                    lowval = q1
                    lowidx = m
                End If

                If lowval >= q1 Then
                    lowval = q1
                    lowidx = m
                End If

                ' t gets one 0 per day, giving a marker list aligned with q.
                t.Add(0)
                m = m + 1
            Loop
            If tradetype = 0 Then
                ' For tradetype 0, al holds each day's relative change clipped to the range -0.3
                ' to 0.3, with 0.3 for day 0. A sign flip between consecutive changes marks the
                ' day before as a trough (1) or a peak (2). Example: q of 1, 2, 1.5 gives al of
                ' 0.3, 0.3, -0.25, so index 1 gets code 2.
                Dim al As New ArrayList
                Dim am As Integer = 0
                If p = 1 Then
                    Do While am < q.Count
                        If am > 0 Then
                            Dim an As Object = (q.Item(am) - q.Item(am - 1)) / q.Item(am - 1)
                            If ((q.Item(am) - q.Item(am - 1)) / q.Item(am - 1)) > 0.3 Then
                                an = 0.3
                            End If
                            If ((q.Item(am) - q.Item(am - 1)) / q.Item(am - 1)) < -0.3 Then
                                an = -0.3
                            End If
                            al.Add(an)
                        Else
                            al.Add(0.3)
                        End If
                        am = am + 1
                    Loop

                    am = 1
                    Do While am < q.Count
                        If al.Item(am) / al.Item(am - 1) < 0 Then
                            If q.Item(am) > q.Item(am - 1) Then
                                Dim uu As String
                                uu = am - 1 & ",1"
                                s.Add(uu)
                            Else
                                Dim uu As String
                                uu = am - 1 & ",2"
                                s.Add(uu)
                            End If
                        End If
                        am = am + 1
                    Loop
                End If
            End If


            ' Marks are applied in the order they were collected, so a later mark at the same
            ' index replaces an earlier one. ub(0) is the index and ub(1) the code as text.
            For Each item In s
                Dim ua As String = item
                Dim ub() As String = ua.Split(",")
                t.RemoveAt(ub(0))
                t.Insert(ub(0), ub(1))
            Next

            ' tradetype 3 rewrites every index from 1 on from the integral's sign: 3 where it
            ' turns positive, 5 where it turns negative, and 0 elsewhere. Band marks therefore
            ' survive only at index 0.
            If tradetype = 3 Then
                Dim slistint As New ArrayList
                slistint.AddRange(syvanixintegral(n, o))

                Dim nu As Integer = 1
                Do While nu < slistint.Count
                    Try
                        If slistint.Item(nu - 1) < 0 And slistint.Item(nu) > 0 Then
                            t.RemoveAt(nu)
                            t.Insert(nu, "3")
                        ElseIf slistint.Item(nu - 1) > 0 And slistint.Item(nu) < 0 Then
                            t.RemoveAt(nu)
                            t.Insert(nu, "5")
                        Else
                            t.RemoveAt(nu)
                            t.Insert(nu, "0")
                        End If
                    Catch ex As Exception

                    End Try
                    nu = nu + 1
                Loop
            End If

            ' tradetype 4 marks the integral's local turning points, 3 at a trough and 5 at a
            ' peak, and clears every other index from 1 up to the second to last. At the last
            ' index Item(nu + 1) is out of range, so the inner Catch skips it and its earlier mark
            ' stays.
            If tradetype = 4 Then
                Dim nu As Integer = 1
                Dim slistint As New ArrayList
                slistint.AddRange(syvanixintegral(n, o))
                Do While nu < slistint.Count
                    Try
                        If slistint.Item(nu - 1) > slistint.Item(nu) And slistint.Item(nu) < slistint.Item(nu + 1) Then
                            t.RemoveAt(nu)
                            t.Insert(nu, "3")
                        ElseIf slistint.Item(nu - 1) < slistint.Item(nu) And slistint.Item(nu) > slistint.Item(nu + 1) Then
                            t.RemoveAt(nu)
                            t.Insert(nu, "5")
                        Else
                            t.RemoveAt(nu)
                            t.Insert(nu, "0")
                        End If
                    Catch ex As Exception

                    End Try
                    nu = nu + 1
                Loop
            End If

            ' tradetype 5 keeps band code 3 only where the value is at or below 0, drops every
            ' band code 5, then adds code 5 at each peak of the integral. The peak loop ends by
            ' throwing into its Catch at the last index.
            If tradetype = 5 Then
                Dim nu As Integer = 1
                Dim integralvalues As New ArrayList
                integralvalues.AddRange(syvanixintegral(n, o))
                Dim su As String
                Dim s1() As String
                For Each su In s
                    Try
                        s1 = su.Split(",")
                        If s1(1) = 3 Then
                            If q(s1(0)) > 0 Then
                                t.RemoveAt(s1(0))
                                t.Insert(s1(0), "0")
                            End If
                        End If
                        If s1(1) = 5 Then
                            t.RemoveAt(s1(0))
                            t.Insert(s1(0), "0")
                        End If
                    Catch ex As Exception

                    End Try
                Next
                Try
                    Do While nu < integralvalues.Count
                        If integralvalues.Item(nu - 1) < integralvalues.Item(nu) And integralvalues.Item(nu) > integralvalues.Item(nu + 1) Then
                            t.RemoveAt(nu)
                            t.Insert(nu, "5")
                        End If
                        nu = nu + 1
                    Loop
                Catch ex As Exception

                End Try
            End If

            ' tradetype 0 clears marks on adjacent days in pairs. With marks at 10, 11 and 12,
            ' indexes 10 and 11 become 0 and 12 stays.
            If tradetype = 0 Then
                Dim nu As Integer = 1
                Do While nu < t.Count - 2
                    If t.Item(nu) > 0 And t.Item(nu + 1) > 0 Then
                        t.RemoveAt(nu)
                        t.Insert(nu, 0)
                        t.RemoveAt(nu + 1)
                        t.Insert(nu + 1, 0)
                    End If
                    nu = nu + 1
                Loop
            End If
            Dim sell As New ArrayList
            Dim sellint As Integer = 0
            ' Collects "age,value,code" for every marked day except the newest, where age is the
            ' number of days back from the newest entry. With 200 entries, a mark at index 195 has
            ' age 4. The last item in sell is therefore the most recent mark.
            Do While sellint < t.Count - 1
                If t.Item(sellint) > 0 Then
                    Dim v142 As Object
                    v142 = (t.Count - sellint - 1) & "," & q.Item(sellint) & "," & t.Item(sellint)
                    sell.Add(v142)
                End If
                sellint = sellint + 1
            Loop
            ' With no marks, sell is empty, Item(-1) throws, and the method returns 0.
            Try
                Dim selllast As String
                selllast = sell.Item(sell.Count - 1)

                If selllast.Length > 0 Then
                    Dim selllast1() As String = selllast.Split(",")
                    If ((selllast1(2) = 3) Or (selllast1(2) = 1)) And [type] = "updown" Then
                        uparrow.Rows.Add(sym, name, selllast1(0), selllast1(1))
                        Return 1
                    ElseIf selllast1(2) = 5 Or selllast1(2) = 2 Then
                        downarrow.Rows.Add(sym, name, selllast1(0), selllast1(1))
                        Return 2
                    End If
                End If
            Catch es As Exception
                Return 0
            End Try
        Catch ez As Exception
            Return -1
        End Try
    End Function
    ''' <summary>
    ''' Same scheme as findarrows_old, but it skips the first 80 days, so syvanix needs more than 80
    ''' entries. It has no [type] gate and returns Nothing on error.
    ''' </summary>
    Public Function findarrows(sym As String, name As String)
        Dim highval, highidx, lowval, lowidx As Object
        Try
            Dim m As Integer = 0
            ' Scan day m is day 80 + m of syvanix and frankema. analyze puts the first real
            ' syvanix at index 74 and the first real frankema at 78, so every value read here lies
            ' past the padding.
            Dim dsc As Integer = 80
            Dim n As Integer = syvanix.Count() - dsc
            Dim p = 0.05
            Dim q As New ArrayList
            Dim r As New ArrayList
            Dim s As New ArrayList
            Dim t As New ArrayList
            Dim u As New ArrayList
            Dim v, w As String
            Dim x, y, z, aa, ab
            Dim ad = -1
            ' Input depends on tradetype. 2 scans the integral from day 80 with a narrow band (p
            ' 0.01), 0 scans frankema with p 1, and any other value scans syvanix. s holds
            ' syvanix, or the integral for tradetype 2, and its sorted extremes set the band width
            ' even when q is frankema.
            If tradetype = 2 Then
                p = 0.01
                Dim listsyvanix As New ArrayList
                listsyvanix.AddRange(syvanixintegral(dsc, n))
                Do While m < n
                    q.Add(listsyvanix(m))
                    r.Add(listsyvanix(m))
                    s.Add(listsyvanix(m))
                    m = m + 1
                Loop
            ElseIf tradetype = 0 Then
                p = 1
                Do While m < n
                    q.Add(frankema(dsc + m))
                    r.Add(frankema(dsc + m))
                    s.Add(syvanix(dsc + m))
                    m = m + 1
                Loop
            Else
                Do While m < n
                    q.Add(syvanix(dsc + m))
                    r.Add(frankema(dsc + m))
                    s.Add(syvanix(dsc + m))
                    m = m + 1
                Loop
            End If
            m = 0
            s.Sort()
            y = s(0)
            x = s(n - 1)
            z = (x - y) * p
            aa = q(0) - z
            ab = q(0) + z
            v = ",3"
            w = ",5"

            ' Runs the same breakout scan as findarrows_old, with aa as the lower edge, ab as the
            ' upper edge, ad as the state, t collecting "index,code", and u as the marker list.
            Do While m < n
                Dim r1 As Object
                r1 = q.Item(m)
                If r1 > 0 Then
                    z = x * p
                Else
                    z = (0 - y) * p
                End If
                If r1 > ab Then

                    If ad = 1 Then
                        Dim s1 As String
                        s1 = lowidx & v
                        t.Add(s1)
                    End If

                    aa = r1 - z
                    ab = r1 + z
                    ad = 0
                    highval = r1
                    highidx = m
                End If

                If highval <= r1 Then
                    highval = r1
                    highidx = m
                End If

                If r1 < aa Then

                    If ad = 0 Then
                        Dim s1 As String
                        s1 = highidx & w
                        t.Add(s1)
                    End If

                    ab = r1 + z
                    aa = r1 - z
                    ad = 1
                    lowval = r1
                    lowidx = m
                End If

                If lowval >= r1 Then
                    lowval = r1
                    lowidx = m
                End If

                u.Add(0)
                m = m + 1
            Loop
            ' For tradetype 0 the band marks are discarded. They are replaced by crossings of two
            ' lines built from dev, the rolling spread of frankema: an upper line at 2 * dev(k)
            ' and a lower line at -mins - 2 * dev(k), where mins is the smallest dev over the 50
            ' days before k. Crossing the lower line either way gives code 3; crossing the upper
            ' line either way gives code 5.
            If tradetype = 0 Then
                Dim stdev = 51
                Dim dev As New ArrayList
                dev.AddRange(stdevline(dsc, n))
                t.Clear()
                Dim red = 0
                Do While stdev < q.Count
                    Try
                        Dim stdi As New ArrayList
                        stdi.AddRange(dev.GetRange(stdev - 50, 50))
                        stdi.Sort()
                        Dim mins As Double = stdi.Item(0)
                        ' Example: dev of 0.5 on both days with mins 0 puts the lines at -1 and 1.
                        ' q going from -0.9 to -1.1 records code 3, and from 0.9 to 1.1 records
                        ' code 5. Below k 140, dev is 0, so both lines sit at 0 and the first two
                        ' branches catch any zero crossing as code 3.
                        If q(stdev) < (-mins) - (dev(stdev) * 2) And q(stdev - 1) > (-mins) - (dev(stdev - 1) * 2) Then
                            Dim arrow3 As String
                            arrow3 = stdev & ",3"
                            t.Add(arrow3)
                            red = 3
                        ElseIf q(stdev) > (-mins) - (dev(stdev) * 2) And q(stdev - 1) < (-mins) - (dev(stdev - 1) * 2) Then
                            Dim arrow3 As String
                            arrow3 = stdev & ",3"
                            t.Add(arrow3)
                            red = 3
                        ElseIf q(stdev) > dev(stdev) * 2 And q(stdev - 1) < dev(stdev - 1) * 2 Then
                            Dim arrow3 As String
                            arrow3 = stdev & ",5"
                            t.Add(arrow3)
                            red = 5
                        ElseIf q(stdev) < dev(stdev) * 2 And q(stdev - 1) > dev(stdev - 1) * 2 Then
                            Dim arrow3 As String
                            arrow3 = stdev & ",5"
                            t.Add(arrow3)
                            red = 5
                        End If
                        ' After a 5 mark, a rise through -0.02 that also ends above -mins - dev(k)
                        ' adds code 3 at the same index. Because t is applied in order, it
                        ' replaces a 5 added on the same day.
                        If red = 5 And q(stdev) > -0.02 And q(stdev - 1) < -0.02 And q(stdev) > (-mins - dev(stdev)) Then
                            Dim arrow3 As String
                            arrow3 = stdev & ",3"
                            t.Add(arrow3)
                            red = 3
                        End If
                    Catch ss As Exception

                    End Try
                    stdev = stdev + 1
                Loop
            End If

            For Each item In t
                Dim v1 As String = item
                Dim v2() As String = v1.Split(",")
                u.RemoveAt(v2(0))
                u.Insert(v2(0), v2(1))
            Next



            ' Works like the tradetype 3 pass in findarrows_old, but takes the integral from day
            ' 80, so its index k matches u(k).
            If tradetype = 3 Then
                Dim slistint As New ArrayList
                slistint.AddRange(syvanixintegral(dsc, n))

                Dim nu As Integer = 1
                Do While nu < slistint.Count
                    Try
                        If slistint.Item(nu - 1) < 0 And slistint.Item(nu) > 0 Then
                            u.RemoveAt(nu)
                            u.Insert(nu, "3")
                        ElseIf slistint.Item(nu - 1) > 0 And slistint.Item(nu) < 0 Then
                            u.RemoveAt(nu)
                            u.Insert(nu, "5")
                        Else
                            u.RemoveAt(nu)
                            u.Insert(nu, "0")
                        End If
                    Catch ex As Exception

                    End Try
                    nu = nu + 1
                Loop
            End If

            ' Works like findarrows_old's tradetype 4 pass on the integral from day 80. The last
            ' index throws on Item(nu + 1), so it keeps its earlier mark.
            If tradetype = 4 Then
                Dim nu As Integer = 1
                Dim slistint As New ArrayList
                slistint.AddRange(syvanixintegral(dsc, n))
                Do While nu < slistint.Count
                    Try
                        If slistint.Item(nu - 1) > slistint.Item(nu) And slistint.Item(nu) < slistint.Item(nu + 1) Then
                            u.RemoveAt(nu)
                            u.Insert(nu, "3")
                        ElseIf slistint.Item(nu - 1) < slistint.Item(nu) And slistint.Item(nu) > slistint.Item(nu + 1) Then
                            u.RemoveAt(nu)
                            u.Insert(nu, "5")
                        Else
                            u.RemoveAt(nu)
                            u.Insert(nu, "0")
                        End If
                    Catch ex As Exception

                    End Try
                    nu = nu + 1
                Loop
            End If

            ' Works like findarrows_old's tradetype 5 pass. Here q holds syvanix from day 80, so
            ' code 3 survives only where that value is at or below 0.
            If tradetype = 5 Then
                Dim nu As Integer = 1
                Dim slistint As New ArrayList
                slistint.AddRange(syvanixintegral(dsc, n))
                Dim smpl As String
                Dim sp() As String
                For Each smpl In t
                    Try
                        sp = smpl.Split(",")
                        If sp(1) = 3 Then
                            If q(sp(0)) > 0 Then
                                u.RemoveAt(sp(0))
                                u.Insert(sp(0), "0")
                            End If
                        End If
                        If sp(1) = 5 Then

                            u.RemoveAt(sp(0))
                            u.Insert(sp(0), "0")

                        End If
                    Catch ex As Exception

                    End Try
                Next
                Try
                    Do While nu < slistint.Count
                        If slistint.Item(nu - 1) < slistint.Item(nu) And slistint.Item(nu) > slistint.Item(nu + 1) Then
                            u.RemoveAt(nu)
                            u.Insert(nu, "5")
                        End If
                        nu = nu + 1
                    Loop
                Catch ex As Exception

                End Try
            End If

            Dim sell As New ArrayList
            Dim sellint As Integer = 0
            ' Unlike findarrows_old, this loop includes the newest day, so a mark on it has age 0,
            ' and an up mark is always written to uparrow.
            Do While sellint < u.Count
                If u.Item(sellint) > 0 Then
                    Dim v142 As Object
                    v142 = (u.Count - sellint - 1) & "," & q.Item(sellint) & "," & u.Item(sellint)
                    sell.Add(v142)
                End If
                sellint = sellint + 1
            Loop
            Try
                Dim selllast As String
                selllast = sell.Item(sell.Count - 1)

                If selllast.Length > 0 Then
                    Dim selllast1() As String = selllast.Split(",")
                    If (selllast1(2) = 3) Or (selllast1(2) = 1) Then
                        uparrow.Rows.Add(sym, name, selllast1(0), selllast1(1))
                        Return 1
                    ElseIf selllast1(2) = 5 Or selllast1(2) = 2 Then
                        downarrow.Rows.Add(sym, name, selllast1(0), selllast1(1))
                        Return 2
                    End If
                End If
            Catch es As Exception
                Return 0
            End Try
        Catch ez As Exception

        End Try
    End Function
    ''' <summary>
    ''' Builds dev for findarrows: m entries, one per scan day counted from n.
    ''' </summary>
    Private Function stdevline(n As Integer, m As Integer)
        Try
            Dim ftemp As New ArrayList
            Dim va As Integer = 0
            Do While va < m
                ' dev(k) is 0 for k below 140. Otherwise it is the spread of frankema(n + k - 50)
                ' to frankema(n + k - 1).
                If va < 140 Then
                    ftemp.Add(0)
                Else
                    ftemp.Add(StdDeviation(syvanixemalists(n + va - 50, 50)))
                End If

                va = va + 1
            Loop
            Return ftemp
        Catch
        End Try
    End Function

    ''' <summary>
    ''' Computes the population standard deviation, dividing by Count. Example: 1, 2, 3 has mean 2,
    ''' squared deviations 1, 0, 1, variance 2/3, and a result of 0.816.
    ''' </summary>
    Private Function StdDeviation(data As ArrayList) As Double
        Try
            ' The throw is caught below, and a Double function that ends without Return yields 0,
            ' so an empty list gives 0.
            If data.Count = 0 Then
                Throw New ArgumentException("Data set cannot be empty.")
            End If
            Dim sum As Double = 0.0
            For Each num As Double In data
                sum += num
            Next
            Dim mean As Double = sum / data.Count
            Dim sumSquares As Double = 0.0
            For Each num As Double In data
                sumSquares += Math.Pow((num - mean), 2)
            Next
            Dim variance As Double = sumSquares / data.Count
            Return Math.Sqrt(variance)
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Applies the same filter as syvanixlists, but over frankema through syvanixema: m values from
    ''' index n, with values of 100 or more, including padding, replaced by 0.
    ''' </summary>
    Private Function syvanixemalists(n As Integer, m As Integer)
        Try
            Dim ftemp As New ArrayList
            Dim va As Integer = 0
            Do While va < m
                If syvanixema(n + va) < 100 Then
                    ftemp.Add(syvanixema(n + va))
                Else
                    ftemp.Add(0)
                End If
                va = va + 1
            Loop
            Return ftemp
        Catch
        End Try
    End Function
    ''' <summary>
    ''' Reads frankema by index. An index out of range returns Nothing instead of throwing.
    ''' </summary>
    Private Function syvanixema(n As Integer)
        Try
            Return frankema(n)
        Catch
        End Try
    End Function
    ''' <summary>
    ''' Returns 1 or 2 for a match, otherwise Nothing. It needs at least three syvanix values.
    ''' </summary>
    Public Function ScanSymbol(sym As String, name As String)
        Dim p As Integer = 1
        Dim q As Integer = 0
        Dim r As Integer = 0
        Try
            Dim i, j, k, l As Object
            i = syvanix.Count - 1
            j = syvanix.Item(i)
            k = syvanix.Item(i - 1)
            l = syvanix.Item(i - 2)

            ' scantype 1 jumps to Depthscan, whose block runs only for scantype 0, so the call
            ' ends with Nothing. Any value other than 0 or 1 runs only the trend checks.
            If scantype = 1 Then GoTo Depthscan

            ' trend 0 first asks findarrows_old for a down signal, which may add a row to
            ' downarrow; only a result of 2 ends the scan. The band test then uses lowcut and
            ' highcut as they stand, before the depth block recomputes them from cutoff.
            If trend = 0 Then
                Dim downtrend = findarrows_old(sym, name, "down")
                If downtrend = 2 Then
                    ScanSymbol = downtrend
                    Exit Function
                End If
                If j > k Then
                    If j < highcut And j > lowcut Then
                        ScanSymbol = 1
                        Exit Function
                    End If
                End If
            End If

            ' trend 1 leaves the decision to findarrows_old, whose 1, 2, 0, -1 or Nothing becomes
            ' the result.
            If trend = 1 Then
                ScanSymbol = findarrows_old(sym, name, "updown")
                Exit Function
            End If
Depthscan:
            ' For scantype 0 with trend 0, this repeats the band test with lowcut and highcut
            ' freshly set from cutoff, as result does.
            If scantype = 0 Then
                If trend = 0 Then
                    If cutoff = 0 Then
                        lowcut = -0.05
                        highcut = 0.05
                    Else
                        highcut = 0.95 * cutoff
                        lowcut = 1.05 * cutoff
                    End If
                    If j > k Then
                        If j < highcut And j > lowcut Then
                            ScanSymbol = 1
                            Exit Function
                        End If
                    End If
                End If
                If trend = 1 Then
                    ScanSymbol = findarrows_old(sym, name, "updown")
                    Exit Function
                End If
            End If
        Catch ex As Exception

        End Try

    End Function

End Module
