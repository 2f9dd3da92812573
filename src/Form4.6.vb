' Draws an end-of-day price chart with two EMA lines and a chosen indicator underneath, or hands
' off to the intraday plot when an intraday view is active. plotchart reads the EMA periods, pane
' height and visibility flags from settings.xml, configures six chart profiles and two stacked Y
' panes, then fills DataArray with (x, y) column pairs, one row per day. Indicator values come
' from lists held by TradingSimulator, stochastic, RsiCalculator, aroon, MacdIndicator,
' MoneyFlowIndex, RocCalculator and chaikin, which must already be filled for the current stock. A
' warning label appears when data gaps are found, and for the Franklin chart a background
' simulation may start.
Imports System.Xml
Imports System.IO
Partial Public Class Form4
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws indicator m, where 1 to 9 picks WMA, Franklin, stochastic, RSI, Aroon, MACD, MFI, ROC
    ''' or Chaikin; any other value leaves the indicator pane without a data series. The return
    ''' value is always Nothing; the chart is drawn as a side effect.
    ''' </summary>
    Function plotchart(ByVal m As Integer)
        'check whether interday or intraday chart
        'if intraday chart, call plotintraday(m,node,0) which is the same plotchart call, but for intraday
        'else check all other settings

        Dim c, s As Object
        ' Next row to write in DataArray; both fill loops keep advancing it, so the leading
        ' padding rows and the real rows follow each other without a gap.
        Dim p As Integer = 0
        ' Start index into the price lists for the padding rows, used when the requested span
        ' reaches into the first emax days.
        Dim wc As Integer = 0
        Dim ema1, ema2, height, visible, simulate As Object

        ' Offset added to emax to index the price and indicator lists in the main loop.
        Dim h As Integer = 0
        Dim st, max As Object
        ' Stays 0 unless some row has a missing indicator value or the last two dates are more
        ' than a week apart; then it holds m and the warning label is shown.
        Dim missingdata As Integer = 0
        Try


            ' A positive intra means an intraday view is active, so plotting goes to plotintraday
            ' and the chart control is disabled.
            If intra > 0 Then
                XyChartNETCtl.Enabled = False
                plotintraday(m, nodintra, 0)
            ElseIf ichart.countlist(0) < 90 Then

        Else    'process if interday
            ' The interday path resets intra to 0 and hides the warning label from any earlier
            ' plot before building the chart again.
            plotsetup()
            intra = 0
            Label3.Visible = False

            ' Number of days to show, taken from the form's _dayCount.
            st = _dayCount
            ' The first 80 entries of each list are treated as warm-up and are never plotted with
            ' real indicator values, because the EMAs and indicators need that history first.
            emax = 80
            ' The file is reloaded on every call, so edits to settings.xml take effect on the next
            ' redraw.
            _xmlDocument.Load("settings.xml")
            Dim xnodes As XmlNodeList = _xmlDocument.SelectNodes("settings/" & database(numbase) & "/EODcharts")  'find the interval of the database
            Dim Count1 As Integer = xnodes.Count()
            ' Values are read only when exactly one EODcharts node exists for the current
            ' database; zero or several nodes fall back to the defaults below.
            If Count1 = 1 Then
                For Each xn As XmlNode In xnodes
                    ema1 = xn("ema1").InnerText
                    ema2 = xn("ema2").InnerText
                    height = xn("height").InnerText
                    visible = xn("visible").InnerText
                    simulate = xn("simulate").InnerText

                Next
            Else
                ' Defaults are a 12 and 26 EMA, a 50/50 pane split, visible EMA lines and
                ' simulation on.
                ema1 = 12 : ema2 = 26 : height = 50 : visible = "True" : simulate = "True"
            End If
            heloc = height
            ' The scrollbar sits just below the price pane; for example, a height of 50 puts it at
            ' half the control height plus 10 pixels, and 60 puts it at 60% plus 0.
            HScrollBar1.Top = (XyChartNETCtl.Height * (heloc / 100) + (10 + (50 - heloc)))

            With XyChartNETCtl

                ' All six profiles are set up here; the m switch below then cuts NumProfiles to
                ' the number the chosen indicator uses.
                .NumProfiles = 6 'Specify how many profiles will be plotted

                .NumXScales = 1 'Number of X Scales allowed for both main and inset charts
                .NumYScales = 2 'Number of Y Scales allowed for both main and inset charts
                .YStacking = True 'Y stacking property - Has to be set to either TRUE or FALSE for XYChartNET control to function.  If set to TRUE, needs YSTACK settings further in this file
                .NumYStacks = 2
                ' The price pane takes height percent of the chart and the indicator pane the
                ' rest, so a setting of 50 splits it evenly.
                .YStack(0).HeightPercentage = height
                .YStack(1).HeightPercentage = 100 - height

                .YStack(0).NumYScales = 1
                .YStack(1).NumYScales = 1
                'date axis
                With .XAxis(0).Scale
                    .LabelColor = Color.Black
                    .TicksColor = Color.Black
                    .FormatStyle = XYChartNET.XYChartNETCtl.FormatStyles.DateTime
                    .DateTimeFormat = "dd-MMM-yy"
                    .Label = " "
                    .ScaleMode = XYChartNET.XYChartNETCtl.ScaleModes.AUTO
                End With

                'closing value axis
                With .YAxis(0).Scale
                    .Visible = True
                    .LabelVertical = "Closing Value"
                    .LabelColor = Color.Black
                    .TicksColor = Color.Black
                    .ScaleMode = XYChartNET.XYChartNETCtl.ScaleModes.AUTO
                End With

                'indicator axis
                With .YAxis(1)
                    .Grid.LineOption = XYChartNET.XYChartNETCtl.LineOptions.Solid
                    .Grid.LineColor = Color.Green
                    With .Scale
                        .Visible = True
                        .LabelColor = Color.Black
                        .TicksColor = Color.Black
                        .ScaleMode = XYChartNET.XYChartNETCtl.ScaleModes.AUTO
                    End With
                End With
                ''price
                With .Profile(0)
                    ' Profiles 0 to 2 (price and both EMAs) share Y scale 0 in the top pane;
                    ' profiles 3 to 5 use Y scale 1 in the indicator pane.
                    .XScale = 0 'Specify X axis used for each of the above profiles x data
                    .YScale = 0 'Specify y axis used for each of the above profiles y data
                    .LineOption = XYChartNET.XYChartNETCtl.LineOptions.Solid
                    .LineWidth = XYChartNET.XYChartNETCtl.WidthOptions.P4
                    .LineStyle = XYChartNET.XYChartNETCtl.StyleOptions.S1
                    .MarkerOption = XYChartNET.XYChartNETCtl.LineOptions.None
                    .LineColor = Color.Blue
                End With
                'ema1
                With .Profile(1)
                    .XScale = 0
                    .YScale = 0
                    .LineOption = XYChartNET.XYChartNETCtl.LineOptions.Solid
                    .LineWidth = XYChartNET.XYChartNETCtl.WidthOptions.P3
                    .LineStyle = XYChartNET.XYChartNETCtl.StyleOptions.S1
                    .MarkerOption = XYChartNET.XYChartNETCtl.LineOptions.None
                    .LineColor = Color.Red
                End With
                'ema2
                With .Profile(2)
                    .XScale = 0
                    .YScale = 0
                    .LineOption = XYChartNET.XYChartNETCtl.LineOptions.Solid
                    .LineWidth = XYChartNET.XYChartNETCtl.WidthOptions.P3
                    .LineStyle = XYChartNET.XYChartNETCtl.StyleOptions.S1
                    .MarkerOption = XYChartNET.XYChartNETCtl.LineOptions.None
                    .LineColor = Color.Green
                End With
                'indicator
                With .Profile(3)
                    .XScale = 0 'Specify X axis used for each of the above profiles x data
                    .YScale = 1 'Specify y axis used for each of the above profiles y data
                    .LineOption = XYChartNET.XYChartNETCtl.LineOptions.Solid
                    .LineWidth = XYChartNET.XYChartNETCtl.WidthOptions.P4
                    .LineStyle = XYChartNET.XYChartNETCtl.StyleOptions.S1
                    .MarkerOption = XYChartNET.XYChartNETCtl.LineOptions.None
                    .LineColor = Color.Blue
                End With
                'second indicator line
                With .Profile(4)
                    .XScale = 0
                    .YScale = 1
                    .LineOption = XYChartNET.XYChartNETCtl.LineOptions.Solid
                    .LineWidth = XYChartNET.XYChartNETCtl.WidthOptions.P3
                    .LineStyle = XYChartNET.XYChartNETCtl.StyleOptions.S1
                    .MarkerOption = XYChartNET.XYChartNETCtl.LineOptions.None
                    .LineColor = Color.Red
                End With
                'markers
                With .Profile(5)
                    .XScale = 0
                    .YScale = 1
                    .LineOption = XYChartNET.XYChartNETCtl.LineOptions.Solid
                    .LineWidth = XYChartNET.XYChartNETCtl.WidthOptions.P5
                    .LineStyle = XYChartNET.XYChartNETCtl.StyleOptions.S1
                    .MarkerOption = XYChartNET.XYChartNETCtl.LineOptions.Solid
                    .MarkerSize = 5
                    .MarkerFillColor = Color.Red
                    .MarkerStyle = XYChartNET.XYChartNETCtl.MarkerStyleOptions.Circle
                    .LineColor = Color.White

                End With


            End With
            s = st
            ' Each profile gets the same sample count, the number of days asked for.
            XyChartNETCtl.Profile(0).NumSamples = s
            XyChartNETCtl.Profile(1).NumSamples = s
            XyChartNETCtl.Profile(2).NumSamples = s
            XyChartNETCtl.Profile(3).NumSamples = s
            XyChartNETCtl.Profile(4).NumSamples = s
            XyChartNETCtl.Profile(5).NumSamples = s
            XyChartNETCtl.Profile(0).Label = "close value"
            XyChartNETCtl.Profile(1).Label = "EMA(" & ema1 & ")"
            XyChartNETCtl.Profile(2).Label = "EMA(" & ema2 & ")"
            ' The visible setting is the text "True" or "False", turned into a Boolean here so
            ' that it can hide both EMA lines.
            XyChartNETCtl.Profile(1).Visible = CBool(visible)
            XyChartNETCtl.Profile(2).Visible = CBool(visible)
            GroupBox1.Visible = False

            With XyChartNETCtl
                If m = 1 Then     'wma
                    .NumProfiles = 5
                    ' DataArray holds one x and one y column per profile: column 2k is the date
                    ' and column 2k+1 the value of profile k. With NumProfiles 5 the columns run
                    ' from 0 to 9.
                    ReDim DataArray(0 To .Profile(1).NumSamples, 0 To (2 * .NumProfiles) - 1)
                    .YAxis(1).Scale.LabelVertical = "WMA-EMA"
                    .Profile(3).Label = "WMA(50)"
                    .Profile(4).Label = "WMAEMA(25)"
                ElseIf m = 2 Then    'franklin
                    ' Franklin uses all six profiles: oscillator, zero line and trend reversal
                    ' markers, so the columns run from 0 to 11.
                    .NumProfiles = 6
                    ReDim DataArray(0 To .Profile(1).NumSamples, 0 To (2 * .NumProfiles) - 1)
                    .YAxis(1).Scale.LabelVertical = "Franklin Oscillator"
                    .Profile(3).Label = "Franklin"
                    .Profile(4).Label = "Zero line"

                    .Profile(5).Label = "Trend Reversal"
                    GroupBox1.Visible = True
                ElseIf m = 3 Then   'stochastic
                    .NumProfiles = 5
                    ReDim DataArray(0 To .Profile(1).NumSamples, 0 To (2 * .NumProfiles) - 1)
                    .YAxis(1).Scale.LabelVertical = "Stochastic"
                    .Profile(3).Label = "%K(14)"
                    .Profile(4).Label = "%S(3)"
                ElseIf m = 4 Then
                    ' A single indicator line needs four profiles (price, two EMAs, indicator),
                    ' which gives columns 0 to 7.
                    .NumProfiles = 4          'rsi
                    ReDim DataArray(0 To .Profile(1).NumSamples, 0 To (2 * .NumProfiles) - 1)
                    .YAxis(1).Scale.LabelVertical = "RSI"
                    .Profile(3).Label = "RSI(14)"
                ElseIf m = 5 Then
                    .NumProfiles = 4          'aroon
                    ReDim DataArray(0 To .Profile(1).NumSamples, 0 To (2 * .NumProfiles) - 1)
                    .YAxis(1).Scale.LabelVertical = "Aroon Oscillator"
                    .Profile(3).Label = "Aroon(25)"
                ElseIf m = 6 Then
                    .NumProfiles = 5          'macd
                    ReDim DataArray(0 To .Profile(1).NumSamples, 0 To (2 * .NumProfiles) - 1)
                    .YAxis(1).Scale.LabelVertical = "MACD"
                    .Profile(3).Label = "MACD(12,26)"
                    .Profile(4).Label = "EMA(9)"
                ElseIf m = 7 Then     'mfi
                    .NumProfiles = 4
                    ReDim DataArray(0 To .Profile(1).NumSamples, 0 To (2 * .NumProfiles) - 1)
                    .YAxis(1).Scale.LabelVertical = "Money Flow Index"
                    .Profile(3).Label = "MFI(14)"
                ElseIf m = 8 Then
                    .NumProfiles = 4          'rate of change
                    ReDim DataArray(0 To .Profile(1).NumSamples, 0 To (2 * .NumProfiles) - 1)
                    .YAxis(1).Scale.LabelVertical = "Price Rate of Change (ROC)"
                    .Profile(3).Label = "ROC(12)"
                ElseIf m = 9 Then
                    .NumProfiles = 4
                    ReDim DataArray(0 To .Profile(1).NumSamples, 0 To (2 * .NumProfiles) - 1)
                    .YAxis(1).Scale.LabelVertical = "Chaikin Money Flow (CMF)"
                    .Profile(3).Label = "CMF(21)"
                End If
            End With

            wc = 0
            'see if enough data
            If st >= ichart.countlist(0) - emax Then  'u dont have enough data for ema
                wc = ichart.countlist(0) - st
                ' The close index wc starts at the same value as the first datelists argument and
                ' moves up with it, which keeps each close on the row of its own date.
                For Each xyz As Date In ichart.datelists(wc, emax - wc)
                    'WMA
                    c = xyz.ToOADate
                    DataArray(p, 0) = c
                    DataArray(p, 1) = ichart.closelst(wc)

                    DataArray(p, 2) = c
                    ' 1.79E+308 marks a missing value; the EMA and indicator columns get it for
                    ' the warm-up days, which have no computed values.
                    DataArray(p, 3) = 1.79E+308
                    DataArray(p, 4) = c
                    DataArray(p, 5) = 1.79E+308
                    If m = 1 Then    'wma
                        DataArray(p, 6) = c
                        DataArray(p, 7) = 1.79E+308
                        DataArray(p, 8) = c
                        DataArray(p, 9) = 1.79E+308

                    ElseIf m = 2 Then    'franklin with suppresion line of zero
                        DataArray(p, 6) = c
                        DataArray(p, 7) = 1.79E+308
                        DataArray(p, 8) = c
                        DataArray(p, 9) = 1.79E+308

                    ElseIf m = 3 Then     'stochastic
                        DataArray(p, 6) = c
                        DataArray(p, 7) = 1.79E+308
                        DataArray(p, 8) = c
                        DataArray(p, 9) = 1.79E+308

                    ElseIf m = 4 Then    'rsi
                        DataArray(p, 6) = c
                        DataArray(p, 7) = 1.79E+308

                    ElseIf m = 5 Then    'aroon
                        DataArray(p, 6) = c
                        DataArray(p, 7) = 1.79E+308


                    ElseIf m = 6 Then     'MACD
                        DataArray(p, 6) = c
                        DataArray(p, 7) = 1.79E+308
                        DataArray(p, 8) = c
                        DataArray(p, 9) = 1.79E+308
                    ElseIf m = 7 Then
                        DataArray(p, 6) = c
                        DataArray(p, 7) = 1.79E+308

                    ElseIf m = 8 Then
                        DataArray(p, 6) = c
                        DataArray(p, 7) = 1.79E+308

                    ElseIf m = 9 Then
                        DataArray(p, 6) = c
                        DataArray(p, 7) = 1.79E+308


                    End If
                    wc = wc + 1
                    p = p + 1
                Next

            End If
            ' The main loop's start (st), count (max) and list offset (h) are chosen here. With
            ' 500 days stored and 450 asked for: st becomes 80, max 420 and h 0, so 30 padding
            ' rows plus 420 real rows give 450. With 250 asked for: max is 250, st is 250 and h is
            ' 170, so h + emax starts at index 250.
            If st >= ichart.countlist(0) - emax Then
                st = emax
                max = ichart.countlist(0) - emax
                h = 0
            Else
                max = st
                st = ichart.countlist(0) - st
                h = st - emax
            End If
            ' hbar stores the end index of the plotted range (st + max), which is 500 in both
            ' examples.
            hbar = (st + max)
            For Each xyz As Date In ichart.datelists(st, max)
                c = xyz.ToOADate
                DataArray(p, 0) = c
                ' h + emax always equals the list index of the current date, because it starts at
                ' st and both go up by one on each pass.
                DataArray(p, 1) = ichart.closelst(h + emax)
                DataArray(p, 2) = c
                ' The first EMA is read with a first argument of 0 and the second with
                ' countlist(0), so both lines come from one store in MovingAverage.
                DataArray(p, 3) = MovingAverage.GetEmaListValue(0, h + emax)
                DataArray(p, 4) = c
                DataArray(p, 5) = MovingAverage.GetEmaListValue(ichart.countlist(0), h + emax)


                If m = 1 Then    'WMA
                    DataArray(p, 6) = c
                    DataArray(p, 7) = TradingSimulator.wmadata(h + emax)
                    DataArray(p, 8) = c
                    DataArray(p, 9) = TradingSimulator.wmaemadata(h + emax)
                    ' A sentinel value in the indicator list means that day's value could not be
                    ' computed, so the chart is flagged as missing data.
                    If TradingSimulator.wmadata(h + emax) = 1.79E+308 Then

                        missingdata = m
                    End If

                ElseIf m = 2 Then    'franklin
                    DataArray(p, 6) = c
                    DataArray(p, 7) = TradingSimulator.franklin(h + emax)

                    DataArray(p, 8) = c
                    ' The zero line is a constant 0 series plotted next to the Franklin
                    ' oscillator.
                    DataArray(p, 9) = 0
                    DataArray(p, 10) = c
                    'trend reversal
                    If c > Now.ToOADate - 40 Then
                        DataArray(p, 11) = TradingSimulator.trendreversal(h + emax)
                    Else
                        DataArray(p, 11) = 1.79E+308
                    End If

                    If TradingSimulator.franklin(h + emax) = 1.79E+308 Then
                        missingdata = m
                    End If

                ElseIf m = 3 Then     'stochastic
                    DataArray(p, 6) = c
                    DataArray(p, 7) = stochastic.fastdata(h + emax)
                    DataArray(p, 8) = c
                    DataArray(p, 9) = stochastic.slowdata(h + emax)
                    ' Only the fast line is checked; a gap in the slow line alone does not raise
                    ' the warning.
                    If stochastic.fastdata(h + emax) = 1.79E+308 Then
                        missingdata = m
                    End If

                ElseIf m = 4 Then    'rsi
                    DataArray(p, 6) = c
                    DataArray(p, 7) = RsiCalculator.rsidata(h + emax)

                    If RsiCalculator.rsidata(h + emax) = 1.79E+308 Then
                        missingdata = m
                    End If

                ElseIf m = 5 Then    'aroon
                    DataArray(p, 6) = c
                    DataArray(p, 7) = aroon.oscillator(h + emax)

                    If aroon.oscillator(h + emax) = 1.79E+308 Then
                        missingdata = m
                    End If
                ElseIf m = 6 Then     'MACD

                    DataArray(p, 6) = c
                    DataArray(p, 7) = MacdIndicator.macddata(h + emax)
                    DataArray(p, 8) = c
                    DataArray(p, 9) = MacdIndicator.signaldata(h + emax)
                    If MacdIndicator.macddata(h + emax) = 1.79E+308 Then
                        missingdata = m
                    End If
                ElseIf m = 7 Then

                    DataArray(p, 6) = c
                    DataArray(p, 7) = MoneyFlowIndex.mfidata(h + emax)
                    If MoneyFlowIndex.mfidata(h + emax) = 1.79E+308 Then
                        missingdata = m
                    End If
                ElseIf m = 8 Then  'rate of change
                    DataArray(p, 6) = c
                    DataArray(p, 7) = RocCalculator.rocdata(h + emax)

                    If RocCalculator.rocdata(h + emax) = 1.79E+308 Then
                        missingdata = m
                    End If

                ElseIf m = 9 Then

                    DataArray(p, 6) = c
                    DataArray(p, 7) = chaikin.GetMoneyFlowValue(h + emax)
                    If chaikin.GetMoneyFlowValue(h + emax) = 1.79E+308 Then
                        missingdata = m
                    End If


                End If

                h = h + 1
                p = p + 1
            Next

            Dim datex As Date
            Dim datex1 As Date
            ' Compares the two most recent dates, so this needs at least two entries in the date
            ' list. A gap of more than 7 days between them (for example 1 March to 10 March) also
            ' counts as missing data.
            datex = ichart.datelst(ichart.countlist(0) - 1)
            datex1 = ichart.datelst(ichart.countlist(0) - 2)
            Dim diff As Double = datex.ToOADate - datex1.ToOADate
            If diff > 7 Then
                missingdata = m   'missing data for the month
            End If
            Dim fsize As Integer
            ' The label font scales with the form's share of the screen width; a 960 pixel form on
            ' a 1920 pixel screen gives 14 * 0.5 = 7 points.
            fsize = Int(14 * (Me.Width / Screen.PrimaryScreen.Bounds.Width))
            Dim fra As New Drawing.Font("Microsoft Sans Serif", fsize, FontStyle.Bold)
            If missingdata > 0 Then
                ' The warning is placed three quarters of the way down the chart control.
                Label3.Top = XyChartNETCtl.Top + XyChartNETCtl.Height * 0.75
                Label3.Text = "Some data for this chart is missing"
                Label3.Font = fra
                Label3.Visible = True
                Label3.BringToFront()
            End If

            ' nplot records which indicator is now on screen.
            nplot = m
            ' The filled array is handed to the control only after every row is written, and
            ' Refresh then draws it.
            XyChartNETCtl.ChartData = DataArray
            XyChartNETCtl.Refresh()
            Dim fres As New Drawing.Font("Microsoft Sans Serif", 8, FontStyle.Bold)
            LinkLabel1.Visible = True
            LinkLabel2.Visible = True
            LinkLabel3.Visible = True
            ' LinkLabel3 is placed 65 pixels above ListBox2.
            LinkLabel3.Top = ListBox2.Top - 65
            LinkLabel4.Visible = False

            LinkLabel1.Font = fres
            LinkLabel1.Text = "Intraday charts"
            LinkLabel1.BringToFront()
            LinkLabel2.BringToFront()
            LinkLabel3.BringToFront()
            Panel1.BringToFront()
            chartlabel(0)
            XyChartNETCtl.Focus()
            'simulation
            If BackgroundWorker2.IsBusy = False And m = 2 And simulate = True Then
                BackgroundWorker2.RunWorkerAsync()
            Else
                TradingSimulator.cancelsimulation = True

            End If

        End If
        Catch ex As Exception
            ' Any exception anywhere in plotting, such as a bad settings file, an index outside a
            ' list or a failed load, ends up here with the same message, and whatever was drawn
            ' before stays on the chart.
            MsgBox("Unable to download data for this stock. Please try after some time")
        End Try
        Return Nothing
    End Function
End Class
