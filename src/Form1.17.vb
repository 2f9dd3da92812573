' Draws a daily price chart with a chosen indicator panel under it, using a chart control that has
' two stacked Y areas. Chart settings come from settings.xml for the current database: the two EMA
' periods, the height of the price panel, whether the EMAs are shown and whether to simulate.
' Fixed defaults are used when that section is absent or cannot be read. The visible window is
' taken from the series held by ichart and copied row by row into the shared DataArray as
' date/value column pairs, next to values that the indicator classes have already computed.
' Missing values are marked by a large sentinel and raise an on-screen warning. After plotting, a
' background simulation may start, and the function returns 1 on success or 0 when anything
' throws.
Imports System.Data.SqlClient
Imports System.Xml
Imports Newtonsoft
Imports MetaStockReader.MetaStock
Imports System.ServiceProcess
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Plots indicator m (1 to 9) under the price panel for the last ndays sessions. A nonzero
    ''' entry stops the background simulation from starting. Returns 1 when the chart is drawn and 0
    ''' after any exception.
    ''' </summary>
    Public Function plotquick(ByVal m As Integer, Optional ByVal ndays As Integer = 75, Optional ByVal entry As Integer = 0)
        Dim b1 = 0 'Start index for the moving average lists
        Dim enddate As Date
        Dim prevdate As Date
        Dim fontsize As Integer
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim k As Integer = 0
        Dim m1 As Date
        Dim p As Object
        Dim q

        Dim f As Font
        Dim x As Integer = 0
        ' These locals are untyped, so each holds either XML text or a numeric default. Later uses
        ' rely on implicit conversion; for example, vsbl "True" becomes Boolean True and hgt "60"
        ' becomes 60.
        Dim ema1, ema2, hgt, vsbl, simu

        Try
            Try
                ' The settings node is used only when exactly one EODcharts element matches the
                ' selected database. Zero or several matches fall back to the defaults 12, 26, 50,
                ' "True" and "True". So does any load or lookup error, including a missing child
                ' element.
                _xmlDocument.Load("settings.xml")
                Dim nodelist1 As XmlNodeList
                Dim nodeCount1 As Integer
                nodelist1 = _xmlDocument.SelectNodes("settings/" & database(numbase) & "/EODcharts")
                nodeCount1 = nodelist1.Count
                If nodeCount1 = 1 Then
                    For Each node1 As XmlNode In nodelist1
                        ema1 = node1.Item("ema1").InnerText
                        ema2 = node1.Item("ema2").InnerText
                        hgt = node1.Item("height").InnerText
                        vsbl = node1.Item("visible").InnerText
                        simu = node1.Item("simulate").InnerText
                    Next
                Else
                    ema1 = 12
                    ema2 = 26
                    hgt = 50
                    vsbl = "True"
                    simu = "True"
                End If
            Catch ex As Exception
                ema1 = 12
                ema2 = 26
                hgt = 50
                vsbl = "True"
                simu = "True"
            End Try

            heloc = CInt(hgt)
            ' Puts the scroll bar just under the price panel. With a chart height of 600 and hgt
            ' 50, the top is 600*0.5 + 10 + 0 = 310. With hgt 70, it is 420 + 10 - 20 = 410.
            HScrollBar1.Top = CInt((XyChartNETCtl.Height * (heloc / 100)) + (10 + (50 - heloc)))

            ' _dayCount is set before plotsetup is called. The warning label is hidden and cleared
            ' so that a message from an earlier plot does not carry over.
            _dayCount = ndays
            Call plotsetup()
            intra = 0
            Label3.Visible = False
            Label3.Text = ""

            With XyChartNETCtl
                ' Six profiles are configured here, the most any indicator needs. The branch on m
                ' below lowers NumProfiles to the number that indicator fills.
                .NumProfiles = 6 ' One for daily close prices and Exponential Moving average, WMA for WMA crossover and fast and slow data for Stochastic %K and %D
                .NumXScales = 1
                .NumYScales = 2
                .Title.Label = currentname

                ' The top stack holds price and EMAs on Y scale 0, and the bottom stack holds the
                ' indicator on Y scale 1. hgt is the top stack's share in percent, so a value of
                ' 60 splits the chart 60/40.
                .YStacking = True
                .NumYStacks = 2
                .YStack(0).HeightPercentage = CSng(hgt)
                .YStack(1).HeightPercentage = 100 - hgt
                .YStack(0).NumYScales = 1
                .YStack(1).NumYScales = 1

                With .XAxis(0).Scale
                    .LabelColor = Color.Black
                    .TicksColor = Color.Black
                    .FormatStyle = XYChartNet.XYChartNETCtl.FormatStyles.FORMAT_DATETIME
                    .DateTimeFormat = "dd-MMM-yy"
                    .Label = " "
                    .ScaleMode = XYChartNet.XYChartNETCtl.ScaleModes.SCALEMODE_AUTO
                End With

                With .YAxis(0).Scale
                    .Visible = True
                    .LabelVertical = "Closing Value"
                    .LabelColor = Color.Black
                    .TicksColor = Color.Black
                    .ScaleMode = XYChartNet.XYChartNETCtl.ScaleModes.SCALEMODE_AUTO
                End With
                With .YAxis(1)
                    With .Grid
                        .LineOption = XYChartNet.XYChartNETCtl.LineOptions.LINEOPTION
                        .LineColor = Color.Green
                    End With
                    With .Scale
                        .Visible = True
                        .LabelColor = Color.Black
                        .TicksColor = Color.Black
                        .ScaleMode = XYChartNet.XYChartNETCtl.ScaleModes.SCALEMODE_AUTO
                    End With
                End With
                ' Profiles 0 to 2 are close, fast EMA and slow EMA on the price scale. Profiles 3
                ' to 5 belong to the indicator panel.
                With .Profile(0)
                    .XScale = 0
                    .YScale = 0
                    .LineOption = XYChartNet.XYChartNETCtl.LineOptions.LINEOPTION
                    .LineWidth = XYChartNet.XYChartNETCtl.WidthOptions.WIDTHOPTION_MEDIUM
                    .LineStyle = XYChartNet.XYChartNETCtl.StyleOptions.SOLID
                    .MarkerOption = XYChartNet.XYChartNETCtl.LineOptions.NOLINE
                    .LineColor = Color.Blue
                End With
                With .Profile(1)
                    .XScale = 0
                    .YScale = 0
                    .LineOption = XYChartNet.XYChartNETCtl.LineOptions.LINEOPTION
                    .LineWidth = XYChartNet.XYChartNETCtl.WidthOptions.WIDTHOPTION_THIN
                    .LineStyle = XYChartNet.XYChartNETCtl.StyleOptions.SOLID
                    .MarkerOption = XYChartNet.XYChartNETCtl.LineOptions.NOLINE
                    .LineColor = Color.Red
                End With
                With .Profile(2)
                    .XScale = 0
                    .YScale = 0
                    .LineOption = XYChartNet.XYChartNETCtl.LineOptions.LINEOPTION
                    .LineWidth = XYChartNet.XYChartNETCtl.WidthOptions.WIDTHOPTION_THIN
                    .LineStyle = XYChartNet.XYChartNETCtl.StyleOptions.SOLID
                    .MarkerOption = XYChartNet.XYChartNETCtl.LineOptions.NOLINE
                    .LineColor = Color.Green
                End With
                With .Profile(3)
                    .XScale = 0
                    .YScale = 1
                    .LineOption = XYChartNet.XYChartNETCtl.LineOptions.LINEOPTION
                    .LineWidth = XYChartNet.XYChartNETCtl.WidthOptions.WIDTHOPTION_MEDIUM
                    .LineStyle = XYChartNet.XYChartNETCtl.StyleOptions.SOLID
                    .MarkerOption = XYChartNet.XYChartNETCtl.LineOptions.NOLINE
                    .LineColor = Color.Blue
                End With
                With .Profile(4)
                    .XScale = 0
                    .YScale = 1
                    .LineOption = XYChartNet.XYChartNETCtl.LineOptions.LINEOPTION
                    .LineWidth = XYChartNet.XYChartNETCtl.WidthOptions.WIDTHOPTION_THIN
                    .LineStyle = XYChartNet.XYChartNETCtl.StyleOptions.SOLID
                    .MarkerOption = XYChartNet.XYChartNETCtl.LineOptions.NOLINE
                    .LineColor = Color.Red
                End With
                ' Only m = 2 keeps six profiles. This marker-style profile is therefore drawn just
                ' for its trend reversal points.
                With .Profile(5)
                    .XScale = 0
                    .YScale = 1
                    .LineOption = XYChartNet.XYChartNETCtl.LineOptions.LINEOPTION
                    .LineWidth = XYChartNet.XYChartNETCtl.WidthOptions.WIDTHOPTION_THICK
                    .LineStyle = XYChartNet.XYChartNETCtl.StyleOptions.SOLID
                    .MarkerOption = XYChartNet.XYChartNETCtl.LineOptions.LINEOPTION
                    .MarkerSize = 5
                    .MarkerFillColor = Color.Red
                    .MarkerStyle = XYChartNet.XYChartNETCtl.MarkerStyleOptions.MARKER_X
                    .LineColor = Color.White
                End With
                .Profile(0).Label = "close value"
                .Profile(1).Label = "EMA(" & ema1 & ")"
                .Profile(2).Label = "EMA(" & ema2 & ")"

                ' vsbl is converted from its text or default value to Boolean. Both EMA lines are
                ' shown or hidden together.
                .Profile(1).Visible = vsbl
                .Profile(2).Visible = vsbl
            End With

            ' emax is the index in the full series where the visible window starts. If fewer than
            ' 80 points come before it, the window shrinks so emax becomes 80 while the window
            ' still ends on the last point. For example, 150 points with ndays 75 give emax 75,
            ' which changes to ndays 70 and emax 80. _dayCount is updated to match.
            emax = ichart.countlist(0) - ndays
            If emax < 80 Then
                ndays = ichart.countlist(0) - 80
                emax = 80
                _dayCount = ndays
            End If
            LinkLabel5.Visible = False
            GroupBox1.Visible = False
            With XyChartNETCtl
                q = ndays
                ' Sample counts are set on all six profiles before NumProfiles is trimmed below.
                ' DataArray is sized from Profile(1).NumSamples, which equals ndays.
                .Profile(0).NumSamples = q
                .Profile(1).NumSamples = q
                .Profile(2).NumSamples = q
                .Profile(3).NumSamples = q
                .Profile(4).NumSamples = q
                .Profile(5).NumSamples = q
                If m = 1 Then
                    .NumProfiles = 5
                    ' VB ReDim takes upper bounds, so the array has rows 0 to ndays and two
                    ' columns per profile. Even columns hold X and odd columns hold Y. With 5
                    ' profiles, the columns run from 0 to 9.
                    ReDim DataArray(.Profile(1).NumSamples, 2 * .NumProfiles - 1)
                    .YAxis(1).Scale.LabelVertical = "WMA-EMA"
                    .Profile(3).Label = "WMA(50)"
                    .Profile(4).Label = "WMAEMA(25)"
                ElseIf m = 2 Then
                    .NumProfiles = 6
                    ReDim DataArray(.Profile(1).NumSamples, 2 * .NumProfiles - 1)
                    ' The Franklin view also shows LinkLabel5 and GroupBox1. Both were hidden just
                    ' above, so every other indicator leaves them hidden.
                    .YAxis(1).Scale.LabelVertical = "Franklin Oscillator"
                    .Profile(3).Label = "Franklin"
                    .Profile(4).Label = "Zero line"
                    .Profile(5).Label = "Trend Reversal"
                    LinkLabel5.Visible = True
                    GroupBox1.Visible = True
                ElseIf m = 3 Then
                    .NumProfiles = 5
                    ReDim DataArray(.Profile(1).NumSamples, 2 * .NumProfiles - 1)
                    .YAxis(1).Scale.LabelVertical = "Stochastic"
                    .Profile(3).Label = "%K(14)"
                    .Profile(4).Label = "%S(3)"
                ElseIf m = 4 Then
                    .NumProfiles = 4
                    ReDim DataArray(.Profile(1).NumSamples, 2 * .NumProfiles - 1)
                    .YAxis(1).Scale.LabelVertical = "RSI"
                    .Profile(3).Label = "RSI(14)"
                ElseIf m = 5 Then
                    .NumProfiles = 4
                    ReDim DataArray(.Profile(1).NumSamples, 2 * .NumProfiles - 1)
                    .YAxis(1).Scale.LabelVertical = "Aroon Oscillator"
                    .Profile(3).Label = "Aroon(25)"
                ElseIf m = 6 Then
                    .NumProfiles = 5
                    ReDim DataArray(.Profile(1).NumSamples, 2 * .NumProfiles - 1)
                    .YAxis(1).Scale.LabelVertical = "MACD"
                    .Profile(3).Label = "MACD(12,26)"
                    .Profile(4).Label = "EMA(9)"
                ElseIf m = 7 Then
                    .NumProfiles = 4
                    ReDim DataArray(.Profile(1).NumSamples, 2 * .NumProfiles - 1)
                    .YAxis(1).Scale.LabelVertical = "Money Flow Index"
                    .Profile(3).Label = "MFI(14)"
                ElseIf m = 8 Then
                    .NumProfiles = 4
                    ReDim DataArray(.Profile(1).NumSamples, 2 * .NumProfiles - 1)
                    .YAxis(1).Scale.LabelVertical = "Price Rate of Change (ROC)"
                    .Profile(3).Label = "ROC(12)"
                ElseIf m = 9 Then
                    .NumProfiles = 4
                    ReDim DataArray(.Profile(1).NumSamples, 2 * .NumProfiles - 1)
                    .YAxis(1).Scale.LabelVertical = "Chaikin Money Flow (CMF)"
                    .Profile(3).Label = "CMF(21)"

                End If
            End With

            ' j counts from emax through the full series, and k counts rows of DataArray. The two
            ' always move together, so row k holds series point j + emax. p, the OLE Automation
            ' date of the row, is the X value for every profile.
            For Each m1 In ichart.datelists(emax, ndays)
                p = m1.ToOADate()
                DataArray(k, 0) = p
                DataArray(k, 1) = ichart.closelst(j + emax)
                DataArray(k, 2) = p
                ' The fast EMA is read with b1 (0) as the first argument and the slow EMA with
                ' countlist(0). Both take the same series index j + emax as the close price.
                DataArray(k, 3) = MovingAverage.GetEmaListValue(b1, j + emax)
                DataArray(k, 4) = p
                DataArray(k, 5) = MovingAverage.GetEmaListValue(ichart.countlist(0), j + emax)

                If m = 1 Then
                    DataArray(k, 6) = p
                    DataArray(k, 7) = TradingSimulator.wmadata(j + emax)
                    DataArray(k, 8) = p
                    DataArray(k, 9) = TradingSimulator.wmaemadata(j + emax)

                    ' A value equal to 1.79E308 marks a point the indicator could not compute. x
                    ' records m so the warning is shown after the loop. Later rows do not clear
                    ' it.
                    If TradingSimulator.wmadata(j + emax) = 1.79 * (10 ^ 308) Then
                        x = m
                    End If
                ElseIf m = 2 Then
                    DataArray(k, 6) = p
                    DataArray(k, 7) = TradingSimulator.franklin(j + emax)
                    DataArray(k, 8) = p
                    ' A constant zero in profile 4 draws the zero line for the Franklin
                    ' oscillator.
                    DataArray(k, 9) = 0 'Places a baseline for the wma volume plot
                    DataArray(k, 10) = p

                    ' Trend reversal markers are taken only for dates less than 40 days before
                    ' now. Older rows are filled with the sentinel expression instead.
                    If p > Now.ToOADate - 40 Then
                        DataArray(k, 11) = TradingSimulator.trendreversal(j + emax)
                    Else
                        DataArray(k, 11) = (1.79 * (10 ^ 308)) - 1
                    End If

                    If TradingSimulator.franklin(j + emax) = 1.79 * (10 ^ 308) Then
                        x = m
                    End If

                ElseIf m = 3 Then
                    DataArray(k, 6) = p
                    ' Stochastic puts fast %K in profile 3 and slow data in profile 4. The
                    ' missing-data check looks only at the fast series.
                    DataArray(k, 7) = stochastic.fastdata(j + emax)
                    DataArray(k, 8) = p
                    DataArray(k, 9) = stochastic.slowdata(j + emax)

                    If stochastic.fastdata(j + emax) = 1.79 * (10 ^ 308) Then
                        x = m
                    End If
                ElseIf m = 4 Then
                    DataArray(k, 6) = p
                    DataArray(k, 7) = RsiCalculator.rsidata(j + emax)
                    If RsiCalculator.rsidata(j + emax) = 1.79 * (10 ^ 308) Then
                        x = m
                    End If
                ElseIf m = 5 Then
                    DataArray(k, 6) = p
                    DataArray(k, 7) = aroon.oscillator(j + emax)
                    If aroon.oscillator(j + emax) = 1.79 * (10 ^ 308) Then
                        x = m
                    End If
                ElseIf m = 6 Then
                    DataArray(k, 6) = p
                    ' Only the MACD line is checked for the sentinel. The signal line is copied as
                    ' it is.
                    DataArray(k, 7) = MacdIndicator.macddata(j + emax)
                    DataArray(k, 8) = p
                    DataArray(k, 9) = MacdIndicator.signaldata(j + emax)
                    If MacdIndicator.macddata(j + emax) = 1.79 * (10 ^ 308) Then
                        x = m
                    End If
                ElseIf m = 7 Then
                    DataArray(k, 6) = p
                    DataArray(k, 7) = MoneyFlowIndex.mfidata(j + emax)
                    If MoneyFlowIndex.mfidata(j + emax) = 1.79 * (10 ^ 308) Then
                        x = m
                    End If
                ElseIf m = 8 Then
                    DataArray(k, 6) = p
                    DataArray(k, 7) = RocCalculator.rocdata(j + emax)
                    If RocCalculator.rocdata(j + emax) = 1.79 * (10 ^ 308) Then
                        x = m
                    End If
                ElseIf m = 9 Then
                    DataArray(k, 6) = p
                    ' The Chaikin value is fetched twice for the same index: once to plot it and
                    ' once to test it against the sentinel.
                    DataArray(k, 7) = chaikin.GetMoneyFlowValue(j + emax)
                    If chaikin.GetMoneyFlowValue(j + emax) = 1.79 * (10 ^ 308) Then
                        x = m
                    End If
                End If

                j = j + 1
                k = k + 1
            Next

            ' The last two dates of the full series are compared, not the window. A gap of more
            ' than 7 days (for example 8) also sets the warning. Exactly 7 days does not.
            enddate = CDate(ichart.datelst(ichart.countlist(0) - 1))
            prevdate = CDate(ichart.datelst(ichart.countlist(0) - 2))

            'Check if there are missing dates in the chart at the end of the data
            If (enddate.ToOADate - prevdate.ToOADate > 7) Then
                x = m ' for weekly charts the data is irregular and is currently not being handled
            End If

            ' Scales a 14-point base by the form's share of the screen width, with a minimum of 1.
            ' A form 960 pixels wide on a 1920-pixel screen gives Int(14 * 0.5) = 7.
            fontsize = Math.Max(1, Int(14 * (Me.Width / Screen.PrimaryScreen.Bounds.Width)))
            f = New Font("Microsoft Sans Serif", fontsize, FontStyle.Bold)

            If x > 0 Then
                Label3.Top = CInt(XyChartNETCtl.Top + XyChartNETCtl.Height * 0.75)
                Label3.Text = "Some data for this chart is missing"
                ' If the new font equals the label's current one, it is disposed at once.
                ' Otherwise it is assigned to the label and stays in use there. On the no-warning
                ' path it is always disposed.
                If f.Equals(Label3.Font) Then
                    f.Dispose()
                Else
                    Label3.Font = f
                End If
                Label3.Visible = True
                Label3.BringToFront()
            Else
                f.Dispose()
            End If
            ' nplot records which indicator is on screen. ChartData then receives the filled
            ' array, and Refresh redraws the control.
            nplot = m
            XyChartNETCtl.ChartData = DataArray
            XyChartNETCtl.Refresh()
            XyChartNETCtl.Focus()

            Dim f1 As Font
            f1 = New Font("Microsoft Sans Serif", 8, FontStyle.Bold)
            LinkLabel1.Visible = True
            LinkLabel2.Visible = True
            LinkLabel3.Visible = True
            ' LinkLabel3 is placed 65 pixels above ListBox2. The three link labels and Panel1 are
            ' brought in front of the chart.
            LinkLabel3.Top = ListBox2.Top - 65
            LinkLabel4.Visible = False
            ' The same dispose-or-assign rule as the warning font applies to the 8-point link
            ' font.
            If f1.Equals(LinkLabel1.Font) Then
                f1.Dispose()
            Else
                LinkLabel1.Font = f1
            End If
            LinkLabel1.Text = "Intraday charts"
            LinkLabel1.BringToFront()
            LinkLabel2.BringToFront()
            LinkLabel3.BringToFront()
            Panel1.BringToFront()

            ' The simulation starts only when the worker is idle, entry is 0 and simu converts to
            ' True. In every other case, including when a run is already busy, cancelsimulation is
            ' set on TradingSimulator.
            If Not BackgroundWorker2.IsBusy And entry = 0 And simu = True Then
                BackgroundWorker2.RunWorkerAsync()
            Else
                TradingSimulator.cancelsimulation = True
            End If
            Return (1)

        Catch ex As Exception
            ' Any exception reaches this handler, whether it comes from chart setup, series
            ' indexing or the copy loop. It sets timeinterval to 1, hides the links, brings the
            ' chart forward and tells the user the data could not be downloaded.
            timeinterval = 1
            LinkLabel1.Visible = False
            LinkLabel2.Visible = False
            LinkLabel3.Visible = False
            XyChartNETCtl.BringToFront()
            MsgBox("Unable to download data for this stock. Please try after some time")
            Return (0)
        End Try
    End Function

End Class
