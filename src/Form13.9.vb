' Builds JavaScript text for a chart page: one object per price bar with prices, volume and
' indicator values, plus two marker arrays. GetfullJsonString pulls aligned slices from ichart and
' the indicator modules, walks them by a shared index, and writes the results into form state: the
' cached fulljsondata, supportdata, tradedata, totalrecords, supstance and the final* fields. When
' firstscroll is 1 it returns the cached text instead. On any exception it stops Timer5, shows a
' message, sets baddata and returns Nothing.
Imports Newtonsoft
Imports Newtonsoft.Json
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Drawing.Text
Imports System.Security.Permissions

Partial Public Class Form13
    Inherits System.Windows.Forms.Form

    Public Function GetfullJsonString()

        Try 'grab JSON String

            ' When firstscroll is 1, the text from the last full build is returned unchanged and
            ' no form fields are updated.
            If firstscroll = 1 Then
                Return fulljsondata
            End If


            ' Every list below is read with the same index s, so each source must yield at least
            ' as many items as d3datelist; a shorter one throws, and the Catch block handles it.
            Dim datetimelist As New ArrayList
            Dim d3datelist As New ArrayList
            Dim openlist As New ArrayList
            Dim highlist As New ArrayList
            Dim lowlist As New ArrayList
            Dim closelist As New ArrayList
            Dim vollist As New ArrayList

            Dim franklinlist As New ArrayList
            Dim zerolist As New ArrayList
            Dim zeroUplist As New ArrayList
            Dim emalist As New ArrayList
            Dim signallistt As New ArrayList
            Dim signallist1 As New ArrayList
            Dim signallist2 As New ArrayList
            Dim franklinintegrallist As New ArrayList
            Dim zerointegrallist As New ArrayList
            Dim rsilist As New ArrayList
            Dim fastlist As New ArrayList
            Dim aroonlist As New ArrayList
            Dim mfil As New ArrayList
            Dim rocl As New ArrayList
            Dim cmfl As New ArrayList
            Dim ema1list As New ArrayList
            Dim ema2list As New ArrayList
            Dim sma1list As New ArrayList
            Dim sma2list As New ArrayList
            Dim peaklist As New ArrayList
            Dim ind1List As New ArrayList
            Dim ind2List As New ArrayList

            ' steprecords is reset to 80 on every call, overwriting any earlier value.
            steprecords = 80

            ' Bar count minus 80 minus offsetrecords; for example 500 bars with offsetrecords 20
            ' gives 400. The same pair is passed to every source so their slices line up.
            Dim recordcount = ichart.countlist(0) - (steprecords) - offsetrecords
            datetimelist.AddRange(ichart.datetimelists(steprecords, recordcount))
            d3datelist.AddRange(ichart.d3datelists(steprecords, recordcount))
            openlist.AddRange(ichart.openlists(steprecords, recordcount))
            highlist.AddRange(ichart.highlists(steprecords, recordcount))
            lowlist.AddRange(ichart.lowlists(steprecords, recordcount))
            closelist.AddRange(ichart.closelists(steprecords, recordcount))
            vollist.AddRange(ichart.vollists(steprecords, recordcount))

            franklinlist.AddRange(TradingSimulator.franklinlists(steprecords, recordcount))
            ' zerolist and zerointegrallist both come from TradingSimulator.zeroline with the same
            ' arguments, so the Zero and Slow fields share one source.
            zerolist.AddRange(TradingSimulator.zeroline(steprecords, recordcount))
            zeroUplist.AddRange(TradingSimulator.momentum(steprecords, recordcount))
            ' One signallist call per mode string, producing the Next, Stpl and Target fields.
            signallist1.AddRange(signallist(steprecords, recordcount, "next"))
            signallist2.AddRange(signallist(steprecords, recordcount, "stoploss"))
            signallistt.AddRange(signallist(steprecords, recordcount, "target"))
            franklinintegrallist.AddRange(TradingSimulator.franklinintegral(steprecords, recordcount))
            zerointegrallist.AddRange(TradingSimulator.zeroline(steprecords, recordcount))
            aroonlist.AddRange(aroon.aroonlists(steprecords, recordcount))
            mfil.AddRange(MoneyFlowIndex.mfilists(steprecords, recordcount))
            rocl.AddRange(RocCalculator.roclists(steprecords, recordcount))
            cmfl.AddRange(chaikin.cmflists(steprecords, recordcount))
            ema1list.AddRange(MovingAverage.ema1lists(steprecords, recordcount))
            ema2list.AddRange(MovingAverage.ema2lists(steprecords, recordcount))
            sma1list.AddRange(MovingAverage2.sma1lists(steprecords, recordcount))
            sma2list.AddRange(MovingAverage2.sma2lists(steprecords, recordcount))
            ' peaklist holds the per-bar codes that choose which marker, if any, is written in the
            ' loop.
            peaklist.AddRange(TradingSimulator.findpeaks(steprecords, recordcount, peakdetect))
            ind1List.AddRange(ichart.indicator1lists(steprecords, recordcount))
            ind2List.AddRange(ichart.indicator2lists(steprecords, recordcount))

            ' The output is JavaScript object-literal text with unquoted keys and single-quoted
            ' values, not strict JSON. supportdata and tradedata are form fields restarted on
            ' every call.
            Dim jsondata As String = "var data = ["
            supportdata = "var supportdata = ["
            tradedata = "var tradedata = ["
            ' s is declared outside the loop, so it holds the bar count once the loop ends. With
            ' no bars it stays 0, and s - 1 below throws.
            Dim s As Integer = 0
            For s = 0 To d3datelist.Count - 1
                Dim candlejson As String

                ' A bar whose high equals its low is written with its close in all four price
                ' fields.
                If highlist(s) <> lowlist(s) Then
                    ' Prices are rounded to 2 places and Franklin to 4. Volume, Zero, ZeroUp and
                    ' the Custom values are written as they are. Every object, including the last,
                    ' ends with a comma.
                    candlejson = "{ID:'" & s & "',Instant:'" & datetimelist(s) & "',Date:'" & d3datelist(s) & "',Open:'" & Decimal.Round(openlist(s), 2) & "',High:'" & Decimal.Round(highlist(s), 2) & "',Low:'" & Decimal.Round(lowlist(s), 2) & "',Close:'" & Decimal.Round(closelist(s), 2) & "',Volume:'" & vollist(s) & "',Franklin:'" & Decimal.Round(franklinlist(s), 4) & "',Zero:'" & zerolist(s) & "',ZeroUp:'" & zeroUplist(s) & "',Next:'" & Decimal.Round(signallist1(s), 2) & "',Fast:'" & Decimal.Round(franklinintegrallist(s), 2) & "',Slow:'" & Decimal.Round(zerointegrallist(s), 2) & "',Stpl:'" & Decimal.Round(signallist2(s), 2) & "',Target:'" & Decimal.Round(signallistt(s), 2) & "',Aroon:'" & Decimal.Round(aroonlist(s), 2) & "',Mfi:'" & Decimal.Round(mfil(s), 2) & "',Proc:'" & Decimal.Round(rocl(s), 2) & "',Cmf:'" & Decimal.Round(cmfl(s), 2) & "',Ema1:'" & Decimal.Round(ema1list(s), 2) & "',Ema2:'" & Decimal.Round(ema2list(s), 2) & "',Sma1:'" & Decimal.Round(sma1list(s), 2) & "',Sma2:'" & Decimal.Round(sma2list(s), 2) & "',Custom1:'" & ind1List(s) & "',Custom2:'" & ind2List(s) & "'},"
                Else
                    candlejson = "{ID:'" & s & "',Instant:'" & datetimelist(s) & "',Date:'" & d3datelist(s) & "',Open:'" & Decimal.Round(closelist(s), 2) & "',High:'" & Decimal.Round(closelist(s), 2) & "',Low:'" & Decimal.Round(closelist(s), 2) & "',Close:'" & Decimal.Round(closelist(s), 2) & "',Volume:'" & vollist(s) & "',Franklin:'" & Decimal.Round(franklinlist(s), 4) & "',Zero:'" & zerolist(s) & "',ZeroUp:'" & zeroUplist(s) & "',Next:'" & Decimal.Round(signallist1(s), 2) & "',Fast:'" & Decimal.Round(franklinintegrallist(s), 2) & "',Slow:'" & Decimal.Round(zerointegrallist(s), 2) & "',Stpl:'" & Decimal.Round(signallist2(s), 2) & "',Target:'" & Decimal.Round(signallistt(s), 2) & "',Aroon:'" & Decimal.Round(aroonlist(s), 2) & "',Mfi:'" & Decimal.Round(mfil(s), 2) & "',Proc:'" & Decimal.Round(rocl(s), 2) & "',Cmf:'" & Decimal.Round(cmfl(s), 2) & "',Ema1:'" & Decimal.Round(ema1list(s), 2) & "',Ema2:'" & Decimal.Round(ema2list(s), 2) & "',Sma1:'" & Decimal.Round(sma1list(s), 2) & "',Sma2:'" & Decimal.Round(sma2list(s), 2) & "',Custom1:'" & ind1List(s) & "',Custom2:'" & ind2List(s) & "'},"

                End If

                ' Only codes 1 to 5 write a marker. Zero, negative and other codes add nothing.
                If peaklist(s) > 0 Then


                    Select Case peaklist(s)

                        ' Code 1 writes a buy marker at the low, or at the close for a flat bar,
                        ' into supportdata. It also overwrites supstance with that price rounded
                        ' to 1 place, so after the loop supstance describes the last code 1 or 2
                        ' bar.
                        Case 1
                            If highlist(s) <> lowlist(s) Then
                                Dim supportjson As String = "{ date: parseDate('" & d3datelist(s) & "'), type: 'buy', price: '" & Decimal.Round(lowlist(s), 2) & "' },"
                                supstance = "Support: " & Decimal.Round((lowlist(s)), 1)
                                supportdata += supportjson
                            Else
                                Dim supportjson As String = "{ date: parseDate('" & d3datelist(s) & "'), type: 'buy', price: '" & Decimal.Round(closelist(s), 2) & "' },"
                                supstance = "Support: " & Decimal.Round((closelist(s)), 1)
                                supportdata += supportjson
                            End If

                        ' Code 2 mirrors code 1 as a sell marker at the high, labelled as
                        ' resistance.
                        Case 2
                            If highlist(s) <> lowlist(s) Then
                                Dim supportjson As String = "{ date: parseDate('" & d3datelist(s) & "'), type: 'sell', price: '" & Decimal.Round(highlist(s), 2) & "' },"
                                supstance = "Resistance: " & Decimal.Round((highlist(s)), 1)
                                supportdata += supportjson
                            Else
                                Dim supportjson As String = "{ date: parseDate('" & d3datelist(s) & "'), type: 'sell', price: '" & Decimal.Round(closelist(s), 2) & "' },"
                                supstance = "Resistance: " & Decimal.Round((closelist(s)), 1)
                                supportdata += supportjson
                            End If

                        ' Codes 3 to 5 add to tradedata instead and leave supstance alone.
                        Case 3
                            If highlist(s) <> lowlist(s) Then
                                Dim supportjson As String = "{ date: parseDate('" & d3datelist(s) & "'), type: 'buy', price: '" & Decimal.Round(lowlist(s), 2) & "' },"
                                tradedata += supportjson
                            Else
                                Dim supportjson As String = "{ date: parseDate('" & d3datelist(s) & "'), type: 'buy', price: '" & Decimal.Round(closelist(s), 2) & "' },"
                                tradedata += supportjson
                            End If

                        ' Hold markers are priced at the low, like buys.
                        Case 4
                            If highlist(s) <> lowlist(s) Then
                                Dim supportjson As String = "{ date: parseDate('" & d3datelist(s) & "'), type: 'hold', price: '" & Decimal.Round(lowlist(s), 2) & "' },"
                                tradedata += supportjson
                            Else
                                Dim supportjson As String = "{ date: parseDate('" & d3datelist(s) & "'), type: 'hold', price: '" & Decimal.Round(closelist(s), 2) & "' },"
                                tradedata += supportjson
                            End If

                        ' Sell markers in tradedata are priced at the high, as in code 2.
                        Case 5
                            If highlist(s) <> lowlist(s) Then
                                Dim supportjson As String = "{ date: parseDate('" & d3datelist(s) & "'), type: 'sell', price: '" & Decimal.Round(highlist(s), 2) & "' },"
                                tradedata += supportjson
                            Else
                                Dim supportjson As String = "{ date: parseDate('" & d3datelist(s) & "'), type: 'sell', price: '" & Decimal.Round(closelist(s), 2) & "' },"
                                tradedata += supportjson
                            End If


                    End Select

                End If

                ' The bar object is appended after its markers are handled, so each of the three
                ' strings keeps bar order.
                jsondata += candlejson

            Next
            ' All three strings close with "];" even when no markers were added, giving an empty
            ' array.
            jsondata += "];"
            supportdata += "];"
            tradedata += "];"
            ' This compares against the count from the previous call. For example, 400 before and
            ' 410 now gives 10, which is above 5, so the scroll bar jumps to the end. A growth of
            ' 5 or fewer clears unevenbars.
            If s - totalrecords > 5 Then
                unevenbars = 1
                scrolloption = "end"
                pushend = 0
                HScrollBar1.Value = ichart.countlist(0)
            Else
                unevenbars = 0
            End If
            ' totalrecords is updated only after the comparison, so the next call measures growth
            ' from this count.
            totalrecords = s
            ' The final* fields take the last bar, index s - 1. finalrsi is read from the "next"
            ' signal series.
            finalclose = closelist(s - 1)
            firstdate = d3datelist(0)
            finaldate = d3datelist(s - 1)
            finalfranklin = franklinlist(s - 1)
            finalrsi = signallist1(s - 1)
            ' finalfast and finalmacd are set to 0 rather than read from a series.
            finalfast = 0
            finalmacd = 0
            finalaroon = aroonlist(s - 1)
            finalmfi = mfil(s - 1)
            finalroc = rocl(s - 1)
            finalcmf = cmfl(s - 1)

            finalcustom1 = ind1List(s - 1)
            finalcustom2 = ind2List(s - 1)

            ' This cache is what the firstscroll shortcut returns.
            fulljsondata = jsondata

            GetfullJsonString = jsondata
        Catch ex As Exception
            ' On any failure in the build, Timer5 is disabled, a message box is shown and baddata
            ' is set to 1. The function then returns Nothing, and fields assigned before the
            ' failure keep their new values.
            Timer5.Enabled = False
            MsgBox("Error loading technical indicators. Possible missing Or corrupted data.", MsgBoxStyle.Exclamation)
            baddata = 1
        End Try
    End Function


End Class
