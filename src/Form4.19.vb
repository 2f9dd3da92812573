' Builds the end-of-day chart for the current stock. The top stack shows the closing value and two
' EMA lines. The bottom stack shows one indicator, chosen by m from 1 to 9. plotquick reads chart
' settings from settings.xml, configures the XYChart control's scales and profiles, and fills the
' shared DataArray with date/value column pairs from ichart and the indicator series. It then
' hands the array to the control and adjusts the scroll bar, link labels and warning label. Along
' the way it reads and writes form state such as emax, _dayCount, heloc, hbar, nplot and intra,
' and may start BackgroundWorker2 for the simulation; SetBoldFont switches a control to a bold
' font and disposes the replaced one only when it is not the parent's.
Imports System.Data.OleDb
Imports System.Math
Imports System.Xml
Imports XYChartNet.XYChartNETCtl

Partial Public Class Form4
    Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' Returns 1 after plotting and 0 when an exception is caught, after a message box. It
        ''' returns Nothing when any of the three size checks fails, and then leaves the form
        ''' untouched. m picks the lower-stack indicator and ndays the number of trading days shown;
        ''' any entry other than 0 keeps the background simulation from being started.
        ''' </summary>
        Public Function plotquick(ByVal m As Integer, Optional ByVal ndays As Integer = 75, Optional ByVal entry As Integer = 0)
        ' Late-bound Objects, because values read from the XML are strings while the defaults are
        ' numbers, and both are later used in arithmetic, string labels and Boolean tests.
        Dim ema1, ema2, chartHeight, vis, simulate As Object
        ' e drives the index into the price and indicator lists, k is the next DataArray row, and
        ' x is set to m as soon as any missing data is seen.
        Dim e, k As Integer
        Dim p, s As Object
        Dim x As Integer
        e = 0
        k = 0
        x = 0

        Try
            ' At least 90 days of history are required. The window check just below compares
            ' against emax as it stands on entry, because emax is only set to 80 further down.
            If (ichart.countlist(0) >= 90) Then
                If (ndays < (ichart.countlist(0) - emax)) Then
                    If ndays >= 7 Then
                        _dayCount = ndays
                        plotsetup()

                        intra = 0
                        ' Clears any warning left from a previous chart before deciding whether
                        ' this one needs it.
                        Label3.Visible = False
                        Label3.Text = ""
                        Try
                            ' Settings are looked up per database under
                            ' settings/<database(numbase)>/EODcharts. Only exactly one matching
                            ' node is used; zero or several nodes fall back to the defaults. Any
                            ' load or read error, including a missing child element, also lands in
                            ' the Catch with the same defaults.
                            _xmlDocument.Load("settings.xml")
                            Dim nl As XmlNodeList = _xmlDocument.SelectNodes("settings/" & database(numbase) & "/EODcharts")
                            Dim nodeCount As Integer = nl.Count
                            If nodeCount = 1 Then

                                For Each node As XmlNode In nl
                                    ' InnerText yields strings, so these variables hold text on
                                    ' this path but numbers on the default path.
                                    ema1 = node("ema1").InnerText
                                    ema2 = node("ema2").InnerText
                                    chartHeight = node("height").InnerText
                                    vis = node("visible").InnerText
                                    simulate = node("simulate").InnerText
                                Next
                            Else
                                ema1 = 12
                                ema2 = 26
                                chartHeight = 50
                                vis = "True"
                                simulate = "True"
                            End If
                        Catch ex As Exception
                            ema1 = 12
                            ema2 = 26
                            chartHeight = 50
                            vis = "True"
                            simulate = "True"
                        End Try
                        heloc = chartHeight
                        ' Places the scroll bar under the top stack. With the default height 50,
                        ' Top is half the control height plus 10. With 60, it is 0.6 times the
                        ' height plus 10 + (50 - 60) = 0, so the fixed offset shrinks as the top
                        ' stack grows.
                        HScrollBar1.Top = (XyChartNETCtl.Height * (heloc / 100)) + (10 + (50 - heloc))
                        With (XyChartNETCtl)


                            ' Six profiles cover the widest case (m = 2); NumProfiles is reduced
                            ' per indicator further down, after the profiles are configured.
                            .NumProfiles = 6
                            .NumXScales = 1
                            .NumYScales = 2

                            'stack two Y axes (scales) vertically
                            .YStacking = True
                            .NumYStacks = 2

                            'split the chart area between the stacks by the configured height
                            .YStack(0).HeightPercentage = chartHeight
                            .YStack(1).HeightPercentage = 100 - chartHeight
                            'set the number of scales in each stack to one
                            .YStack(0).NumYScales = 1
                            .YStack(1).NumYScales = 1


                            'configure the X axis label format
                            With (.XAxis(0).Scale)
                                .LabelColor = Color.Black
                                .TicksColor = Color.Black
                                ' X values are OLE automation dates (ToOADate below), shown here
                                ' as day-month-year.
                                .FormatStyle = FormatStyles.YYMMDD
                                .DateTimeFormat = "dd-MMM-yy"
                                .Label = " "
                                .ScaleMode = ScaleModes.Auto
                            End With

                            'then configure the label of Y axis scale 0

                            With (.YAxis(0).Scale)
                                .Visible = True
                                .LabelVertical = "Closing Value"
                                .LabelColor = Color.Black
                                .TicksColor = Color.Black
                                .ScaleMode = ScaleModes.Auto
                            End With

                            'configure the Y axis scale 1

                            With (.YAxis(1))
                                'set the scale major gridline on, and make it green in color
                                With .Grid
                                    .LineOption = LineOptions.LineOn
                                    .LineColor = Color.Green
                                End With


                                'configure the Y axis scale format
                                With (.Scale)
                                    .Visible = True
                                    .LabelColor = Color.Black
                                    .TicksColor = Color.Black
                                    .ScaleMode = ScaleModes.Auto
                                End With
                            End With


                            'configure profile 0

                            With (.Profile(0))
                                ' Profiles 0 to 2 share Y scale 0, the upper stack, and carry the
                                ' close and the two EMA series from DataArray columns 0 to 5.
                                .XScale = 0
                                .YScale = 0
                                .LineOption = LineOptions.LineOn
                                .LineWidth = 3
                                .LineStyle = StyleOptions.Solid
                                .MarkerOption = LineOptions.LineOff
                                .LineColor = Color.Blue
                            End With

                            With (.Profile(1))
                                .XScale = 0
                                .YScale = 0
                                .LineOption = LineOptions.LineOn
                                .LineWidth = 2
                                .LineStyle = StyleOptions.Solid
                                .MarkerOption = LineOptions.LineOff
                                .LineColor = Color.Red
                            End With

                            With (.Profile(2))
                                .XScale = 0
                                .YScale = 0
                                .LineOption = LineOptions.LineOn
                                .LineWidth = 2
                                .LineStyle = StyleOptions.Solid
                                .MarkerOption = LineOptions.LineOff
                                .LineColor = Color.Green
                            End With

                            ' Profiles 3 to 5 sit on Y scale 1, the lower stack, and carry the
                            ' indicator lines whose labels are chosen per m below.
                            With (.Profile(3))
                                .XScale = 0
                                .YScale = 1
                                .LineOption = LineOptions.LineOn
                                .LineWidth = 3
                                .LineStyle = StyleOptions.Solid
                                .MarkerOption = LineOptions.LineOff
                                .LineColor = Color.Blue
                            End With

                            With (.Profile(4))
                                .XScale = 0
                                .YScale = 1
                                .LineOption = LineOptions.LineOn
                                .LineWidth = 2
                                .LineStyle = StyleOptions.Solid
                                .MarkerOption = LineOptions.LineOff
                                .LineColor = Color.Red
                            End With

                            ' A white line with red four-pointed star markers. Only m = 2 fills
                            ' this profile's columns, with trend reversal values.
                            With (.Profile(5))
                                .XScale = 0
                                .YScale = 1
                                .LineOption = LineOptions.LineOn
                                .LineWidth = 4
                                .LineStyle = StyleOptions.Solid
                                .MarkerOption = LineOptions.LineOn
                                .MarkerSize = 5
                                .MarkerFillColor = Color.Red
                                .MarkerStyle = MarkerStyleOptions.Star4Pointed
                                .LineColor = Color.White
                            End With

                            .Profile(0).Label = "close value"

                            ' The labels show the configured periods, for example EMA(12) and
                            ' EMA(26) with the defaults.
                            .Profile(1).Label = "EMA(" & ema1 & ")"
                            .Profile(2).Label = "EMA(" & ema2 & ")"
                            ' vis is either the settings text or the default "True", and it is
                            ' converted to Boolean on assignment through late binding.
                            .Profile(1).Visible = vis
                            .Profile(2).Visible = vis

                        End With
                        ' From here on emax is 80. It marks where the indexed data starts and is
                        ' also the divisor base for the scroll position below.
                        emax = 80
                        _dayCount = ndays
                        With XyChartNETCtl
                            s = ndays
                            ' Every profile gets ndays samples, matching the rows filled below.
                            .Profile(0).NumSamples = s
                            .Profile(1).NumSamples = s
                            .Profile(2).NumSamples = s
                            .Profile(3).NumSamples = s
                            .Profile(4).NumSamples = s
                            .Profile(5).NumSamples = s
                            ' Each branch sets how many profiles m uses. It then resizes
                            ' DataArray, which clears it, to NumSamples + 1 rows (upper bound
                            ' NumSamples) with two columns per profile: an X date followed by a Y
                            ' value. For example, m = 2 uses 6 profiles, so columns 0 to 11.
                            If (m = 1) Then
                                .NumProfiles = 5
                                ReDim DataArray(.Profile(1).NumSamples - 0, (2 * .NumProfiles) - 1)
                                .YAxis(1).Scale.LabelVertical = "WMA-EMA"
                                .Profile(3).Label = "WMA(50)"
                                .Profile(4).Label = "WMAEMA(25)"
                            ElseIf (m = 2) Then
                                .NumProfiles = 6
                                ReDim DataArray(.Profile(1).NumSamples - 0, (2 * .NumProfiles) - 1)
                                .YAxis(1).Scale.LabelVertical = "Franklin Oscillator"
                                .Profile(3).Label = "Franklin"
                                .Profile(4).Label = "Zero line"
                                .Profile(5).Label = "Trend Reversal"
                            ElseIf (m = 3) Then
                                .NumProfiles = 5
                                ReDim DataArray(.Profile(1).NumSamples - 0, (2 * .NumProfiles) - 1)
                                .YAxis(1).Scale.LabelVertical = "Stochastic"
                                .Profile(3).Label = "%K(14)"
                                .Profile(4).Label = "%S(3)"
                            ElseIf (m = 4) Then
                                .NumProfiles = 4
                                ReDim DataArray(.Profile(1).NumSamples - 0, (2 * .NumProfiles) - 1)
                                .YAxis(1).Scale.LabelVertical = "RSI"
                                .Profile(3).Label = "RSI(14)"
                            ElseIf (m = 5) Then
                                .NumProfiles = 4
                                ReDim DataArray(.Profile(1).NumSamples - 0, (2 * .NumProfiles) - 1)
                                .YAxis(1).Scale.LabelVertical = "Aroon Oscillator"
                                .Profile(3).Label = "Aroon(25)"
                            ElseIf (m = 6) Then
                                .NumProfiles = 5
                                ReDim DataArray(.Profile(1).NumSamples - 0, (2 * .NumProfiles) - 1)
                                .YAxis(1).Scale.LabelVertical = "MACD"
                                .Profile(3).Label = "MACD(12,26)"
                                .Profile(4).Label = "EMA(9)"
                            ElseIf (m = 7) Then
                                .NumProfiles = 4
                                ReDim DataArray(.Profile(1).NumSamples - 0, (2 * .NumProfiles) - 1)
                                .YAxis(1).Scale.LabelVertical = "Money Flow Index"
                                .Profile(3).Label = "MFI(14)"
                            ElseIf (m = 8) Then
                                .NumProfiles = 4
                                ReDim DataArray(.Profile(1).NumSamples - 0, (2 * .NumProfiles) - 1)
                                .YAxis(1).Scale.LabelVertical = "Price Rate of Change (ROC)"
                                .Profile(3).Label = "ROC(12)"
                            ElseIf (m = 9) Then
                                .NumProfiles = 4
                                ReDim DataArray(.Profile(1).NumSamples - 0, (2 * .NumProfiles) - 1)
                                .YAxis(1).Scale.LabelVertical = "Chaikin Money Flow (CMF)"
                                .Profile(3).Label = "CMF(21)"
                            End If
                        End With
                        Dim il As Integer = 0
                        ' This runs only when the window reaches back into the first emax entries.
                        ' Those rows get the close value, but every other Y column gets 1.79E+308,
                        ' the same value the code below treats as missing.
                        If ndays >= (ichart.countlist(0) - emax) Then
                            il = ichart.countlist(0) - ndays
                            ' il starts at countlist(0) - ndays and is passed with emax - il, so
                            ' il + (emax - il) = emax. These rows therefore end exactly where the
                            ' second block starts at pk1 = emax. Example: with countlist 200 and
                            ' ndays 150, the call is datelists(50, 30).
                            For Each dateValue As Date In ichart.datelists(il, emax - il)

                                p = dateValue.ToOADate
                                DataArray(k, 0) = p
                                ' The close is read at il, the same position as the date, and il
                                ' advances once per row.
                                DataArray(k, 1) = ichart.closelst(il)
                                DataArray(k, 2) = p
                                DataArray(k, 3) = 1.79E+308
                                DataArray(k, 4) = p
                                DataArray(k, 5) = 1.79E+308
                                If (m = 1) Then
                                    DataArray(k, 6) = p
                                    DataArray(k, 7) = 1.79E+308
                                    DataArray(k, 8) = p
                                    DataArray(k, 9) = 1.79E+308
                                ElseIf (m = 2) Then
                                    DataArray(k, 6) = p
                                    DataArray(k, 7) = 1.79E+308
                                    DataArray(k, 8) = p
                                    DataArray(k, 9) = 1.79E+308
                                ElseIf (m = 3) Then
                                    DataArray(k, 6) = p
                                    DataArray(k, 7) = 1.79E+308
                                    DataArray(k, 8) = p
                                    DataArray(k, 9) = 1.79E+308
                                ElseIf (m = 4) Then
                                    DataArray(k, 6) = p
                                    DataArray(k, 7) = 1.79E+308
                                ElseIf (m = 5) Then
                                    DataArray(k, 6) = p
                                    DataArray(k, 7) = 1.79E+308
                                ElseIf (m = 6) Then
                                    DataArray(k, 6) = p
                                    DataArray(k, 7) = 1.79E+308
                                    DataArray(k, 8) = p
                                    DataArray(k, 9) = 1.79E+308
                                ElseIf (m = 7) Then
                                    DataArray(k, 6) = p
                                    DataArray(k, 7) = 1.79E+308
                                ElseIf (m = 8) Then
                                    DataArray(k, 6) = p
                                    DataArray(k, 7) = 1.79E+308
                                ElseIf (m = 9) Then
                                    DataArray(k, 6) = p
                                    DataArray(k, 7) = 1.79E+308
                                End If
                                il = il + 1
                                k = k + 1
                            Next
                        End If

                        Dim pk1, pk2 As Object
                        ' Chooses where the indexed data starts. Either way, hbar = pk1 + pk2
                        ' equals countlist(0). Example: countlist 300, ndays 75 and emax 80 give
                        ' pk1 = 225, pk2 = 75 and e = 145, so the first row reads index e + emax =
                        ' 225. With countlist 200 and ndays 150, the values are pk1 = 80, pk2 =
                        ' 120 and e = 0.
                        If (ndays >= (ichart.countlist(0) - emax)) Then
                            pk1 = emax
                            pk2 = ichart.countlist(0) - emax
                            e = 0
                        Else
                            pk1 = ichart.countlist(0) - ndays
                            pk2 = ndays
                            e = pk1 - emax
                        End If
                        hbar = pk1 + pk2

                        ' k continues from any leading rows. e + emax starts at pk1 and rises by
                        ' one per row, so every series is read at the same position as its date.
                        For Each dateValue As Date In ichart.datelists(pk1, pk2)
                            p = dateValue.ToOADate
                            DataArray(k, 0) = p
                            DataArray(k, 1) = ichart.closelst(e + emax)
                            DataArray(k, 2) = p
                            ' The two EMA series both come from MovingAverage.GetEmaListValue. The
                            ' second is addressed with countlist(0) as the first argument instead
                            ' of 0.
                            DataArray(k, 3) = CDbl(MovingAverage.GetEmaListValue(0, e + emax))
                            DataArray(k, 4) = p
                            DataArray(k, 5) = CDbl(MovingAverage.GetEmaListValue(ichart.countlist(0), e + emax))

                            If (m = 1) Then
                                DataArray(k, 6) = p
                                DataArray(k, 7) = CDbl(TradingSimulator.wmadata(e + emax))
                                DataArray(k, 8) = p
                                DataArray(k, 9) = CDbl(TradingSimulator.wmaemadata(e + emax))
                                ' An indicator value equal to 1.79E+308 counts as missing. It sets
                                ' x, and x later shows the warning label; the same test is
                                ' repeated for each m.
                                If (TradingSimulator.wmadata(e + emax) = 1.79E+308) Then
                                    x = m
                                End If
                            ElseIf (m = 2) Then
                                DataArray(k, 6) = p
                                DataArray(k, 7) = CDbl(TradingSimulator.franklin(e + emax))
                                DataArray(k, 8) = p
                                ' A constant 0 in every row draws the zero reference line for the
                                ' Franklin oscillator.
                                DataArray(k, 9) = 0
                                DataArray(k, 10) = p
                                ' Trend reversal values are plotted only for dates less than 40
                                ' days before now. Older rows get 1.79E+308 instead.
                                If (p > Now.ToOADate - 40) Then
                                    DataArray(k, 11) = CDbl(TradingSimulator.trendreversal(e + emax))
                                Else
                                    DataArray(k, 11) = 1.79E+308
                                End If
                                If (TradingSimulator.franklin(e + emax) = 1.79E+308) Then
                                    x = m
                                End If
                            ElseIf (m = 3) Then
                                DataArray(k, 6) = p
                                DataArray(k, 7) = CDbl(stochastic.fastdata(e + emax))
                                DataArray(k, 8) = p
                                DataArray(k, 9) = CDbl(stochastic.slowdata(e + emax))
                                If (stochastic.fastdata(e + emax) = 1.79E+308) Then
                                    x = m
                                End If
                            ElseIf (m = 4) Then
                                DataArray(k, 6) = p
                                DataArray(k, 7) = CDbl(RsiCalculator.rsidata(e + emax))
                                If (RsiCalculator.rsidata(e + emax) = 1.79E+308) Then
                                    x = m
                                End If
                            ElseIf (m = 5) Then
                                DataArray(k, 6) = p
                                DataArray(k, 7) = aroon.oscillator(e + emax)
                                If (aroon.oscillator(e + emax) = 1.79E+308) Then
                                    x = m
                                End If
                            ElseIf (m = 6) Then
                                DataArray(k, 6) = p
                                DataArray(k, 7) = MacdIndicator.macddata(e + emax)
                                DataArray(k, 8) = p
                                DataArray(k, 9) = MacdIndicator.signaldata(e + emax)
                                If (MacdIndicator.macddata(e + emax) = 1.79E+308) Then
                                    x = m
                                End If
                            ElseIf (m = 7) Then
                                DataArray(k, 6) = p
                                DataArray(k, 7) = MoneyFlowIndex.mfidata(e + emax)
                                If (MoneyFlowIndex.mfidata(e + emax) = 1.79E+308) Then
                                    x = m
                                End If
                            ElseIf (m = 8) Then
                                DataArray(k, 6) = p
                                DataArray(k, 7) = RocCalculator.rocdata(e + emax)
                                If (RocCalculator.rocdata(e + emax) = 1.79E+308) Then
                                    x = m
                                End If
                            ElseIf (m = 9) Then
                                DataArray(k, 6) = p
                                DataArray(k, 7) = chaikin.GetMoneyFlowValue(e + emax)
                                If (chaikin.GetMoneyFlowValue(e + emax) = 1.79E+308) Then
                                    x = m
                                End If
                            End If
                            e = e + 1
                            k = k + 1
                        Next

                        ' A gap of more than 7 days between the last two dates also triggers the
                        ' warning. Reading two entries back is covered by the 90-day check.
                        Dim lastDate As Date = ichart.datelst(ichart.countlist(0) - 1)
                        Dim previousDate As Date = ichart.datelst(ichart.countlist(0) - 2)
                        If (lastDate.ToOADate - previousDate.ToOADate > 7) Then
                            x = m
                        End If
                        ' Scales 14 points by the form's share of the screen width. For example, a
                        ' 960-pixel form on a 1920-pixel screen gives 7.
                        Dim fontSize As Integer = CInt(Int(14 * (Me.Width / Screen.PrimaryScreen.Bounds.Width)))
                        If (x > 0) Then
                            ' The warning is placed three quarters of the way down the chart, over
                            ' the indicator stack.
                            Label3.Top = XyChartNETCtl.Top + XyChartNETCtl.Height * 0.75
                            Label3.Text = "Some data for this chart is missing"
                            SetBoldFont(Label3, fontSize)
                            Label3.Visible = True
                            Label3.BringToFront()
                        End If
                        ' nplot records which indicator is now drawn, for use by the rest of the
                        ' form.
                        nplot = m

                        ' The array is handed to the control only after every row is filled, and
                        ' Refresh then redraws with the new data.
                        Me.XyChartNETCtl.ChartData = DataArray
                        Me.XyChartNETCtl.Refresh()

                        Me.XyChartNETCtl.Focus()
                        ' Sets the scroll position from the share of history shown. With countlist
                        ' 300, emax 80 and ndays 75, it is (1 - 75/220) * 100 ≈ 65.9, converted to
                        ' 66 for the Integer Value; a window covering all 220 days gives 0.
                        HScrollBar1.Value = (1 - (ndays / (ichart.countlist(0) - emax))) * 100

                        LinkLabel1.Visible = True
                        LinkLabel2.Visible = True
                        LinkLabel3.Visible = True
                        LinkLabel3.Top = ListBox2.Top - 65
                        LinkLabel4.Visible = False
                        HScrollBar1.Visible = True
                        SetBoldFont(LinkLabel1, 8)
                        LinkLabel1.Text = "Intraday charts"
                        LinkLabel1.BringToFront()
                        LinkLabel2.BringToFront()
                        LinkLabel3.BringToFront()
                        Panel1.BringToFront()
                        ' The simulation starts on BackgroundWorker2 only on a fresh entry (entry
                        ' = 0), with simulate true and no run already in progress. In every other
                        ' case, TradingSimulator.cancelsimulation is set instead.
                        If ((Not BackgroundWorker2.IsBusy) And entry = 0 And simulate = True) Then
                            BackgroundWorker2.RunWorkerAsync()
                        Else
                            TradingSimulator.cancelsimulation = True
                        End If
                        Return 1
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any failure in the plotting path re-shows the scroll bar and reports a download
            ' problem to the user.
            HScrollBar1.Visible = True
            MsgBox("Unable to download data for this stock. Please try after some time")
            Return 0
        End Try
        ' Reached only when a size check fails, so callers get Nothing rather than 0 or 1.
        Return Nothing
    End Function

    ''' <summary>
    ''' Gives a control a bold Microsoft Sans Serif font of the given size, used for the warning
    ''' label and the intraday link.
    ''' </summary>
    Private Sub SetBoldFont(ByVal ctl As Control, ByVal size As Single)
        Dim current As Font = ctl.Font
        ' Returns early when the control already has this exact font, so repeated plots do not
        ' keep creating Font objects.
        If current.Bold AndAlso current.Size = size AndAlso current.Name = "Microsoft Sans Serif" Then
            Return
        End If
        ctl.Font = New Font("Microsoft Sans Serif", size, FontStyle.Bold)
        ' The replaced font is disposed only when it is not the parent's instance. A control with
        ' no font of its own reports its parent's Font, and disposing that would leave the parent
        ' holding a disposed font.
        If ctl.Parent IsNot Nothing AndAlso current IsNot ctl.Parent.Font Then
            current.Dispose()
        End If
    End Sub
End Class
