' Builds a JavaScript "var data = [...]" literal of price bars from the chart's date, OHLC and
' volume lists plus two EMA and two SMA series, then stores it in jsondata and returns it. It also
' compares the new bar count with totalrecords to decide whether to jump the scroll bar to the
' end.
Partial Public Class Form13
    Inherits System.Windows.Forms.Form

    Public Function GetJsonString()
        Try
            Dim datelist1 As New ArrayList
            Dim datelist2 As New ArrayList
            Dim openlist As New ArrayList
            Dim highlist As New ArrayList
            Dim lowlist As New ArrayList
            Dim closelist As New ArrayList
            Dim vollist As New ArrayList
            Dim ema1list As New ArrayList
            Dim ema2list As New ArrayList
            Dim sma1list As New ArrayList
            Dim sma2list As New ArrayList

            ' steprecords is reset to 1 on every call, so each list is read with the same start
            ' and with an end of countlist(0) minus 1.
            steprecords = 1
            Dim endstepoption = ichart.countlist(0) - steprecords
            datelist1.AddRange(ichart.datetimelists(steprecords, endstepoption))
            datelist2.AddRange(ichart.d3datelists(steprecords, endstepoption))
            openlist.AddRange(ichart.openlists(steprecords, endstepoption))
            highlist.AddRange(ichart.highlists(steprecords, endstepoption))
            lowlist.AddRange(ichart.lowlists(steprecords, endstepoption))
            closelist.AddRange(ichart.closelists(steprecords, endstepoption))
            vollist.AddRange(ichart.vollists(steprecords, endstepoption))
            ema1list.AddRange(MovingAverage.ema1lists(steprecords, endstepoption))
            ema2list.AddRange(MovingAverage.ema2lists(steprecords, endstepoption))
            sma1list.AddRange(MovingAverage2.sma1lists(steprecords, endstepoption))
            sma2list.AddRange(MovingAverage2.sma2lists(steprecords, endstepoption))

            Dim jsonpluginarea As String = "var data = ["
            Dim i As Integer = 0
            ' The loop is bounded by datelist2, so every other list must hold at least as many
            ' items or indexing throws.
            While i < datelist2.Count
                ' A bar whose high equals its low is written flat, with open, high, low and close
                ' all set to the close.
                If highlist(i) <> lowlist(i) Then
                    ' Values are emitted as quoted strings with a trailing comma after each entry,
                    ' and Decimal.Round uses banker's rounding, so 12.345 becomes 12.34.
                    jsonpluginarea += "{ID:'" & i & "',Instant:'" & datelist1(i) & "',Date:'" & datelist2(i) & "',Open:'" & Decimal.Round(openlist(i), 2) & "',High:'" & Decimal.Round(highlist(i), 2) & "',Low:'" & Decimal.Round(lowlist(i), 2) & "',Close:'" & Decimal.Round(closelist(i), 2) & "',Volume:'" & vollist(i) & "',Ema1:'" & Decimal.Round(ema1list(i), 2) & "',Ema2:'" & Decimal.Round(ema2list(i), 2) & "',Sma1:'" & Decimal.Round(sma1list(i), 2) & "',Sma2:'" & Decimal.Round(sma2list(i), 2) & "'},"
                Else
                    jsonpluginarea += "{ID:'" & i & "',Instant:'" & datelist1(i) & "',Date:'" & datelist2(i) & "',Open:'" & Decimal.Round(closelist(i), 2) & "',High:'" & Decimal.Round(closelist(i), 2) & "',Low:'" & Decimal.Round(closelist(i), 2) & "',Close:'" & Decimal.Round(closelist(i), 2) & "',Volume:'" & vollist(i) & "',Ema1:'" & Decimal.Round(ema1list(i), 2) & "',Ema2:'" & Decimal.Round(ema2list(i), 2) & "',Sma1:'" & Decimal.Round(sma1list(i), 2) & "',Sma2:'" & Decimal.Round(sma2list(i), 2) & "'},"
                End If
                i = i + 1
            End While
            jsonpluginarea += "];"
            ' The view follows new data only when more than five bars arrived: a previous total of
            ' 100 with 106 now gives 6 and scrolls to the end, while 105 gives 5 and does not.
            If i - totalrecords > 5 Then
                unevenbars = 1
                scrolloption = "end"
                pushend = 0
                HScrollBar1.Value = ichart.countlist(0)
            Else
                unevenbars = 0
            End If
            totalrecords = i
            ' An empty result makes i zero, so this index throws and the handler below runs.
            finalclose = closelist(i - 1)

            jsondata = jsonpluginarea

            Return jsonpluginarea
        Catch ex As Exception
            ' On any failure the timer stops, jsondata keeps its old value and the function
            ' returns Nothing.
            Timer5.Enabled = False
        End Try

    End Function

End Class
