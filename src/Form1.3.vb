' Builds and shows an end-of-day price chart with one chosen indicator in a second pane, using the
' XYChart control on the form. plotchart reads chart settings from settings.xml, lays out two
' stacked panes, and sizes and labels the chart profiles for the indicator number m. It then fills
' DataArray row by row from the ichart price lists and the indicator classes, and flags gaps it
' finds. Last, it hands DataArray to the control and shows the links. For m = 2 it may also start
' BackgroundWorker2.
Imports System.IO
Imports System.Xml
Imports MetaLib
Imports System.Security
Imports Newtonsoft
Imports System.Drawing.Drawing2D
Imports System.Data.Odbc
Imports System.Math

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Metastock"

    ''' <summary>
    ''' Draws the chart for indicator m (1 to 9, one branch each) and returns no value, so callers
    ''' get Nothing. Any exception in the outer Try turns into a message box and a disabled chart
    ''' rather than a partial redraw.
    ''' </summary>
    Public Function plotchart(ByVal m As Integer)
        ' These are Object because they hold strings read from XML or the numeric and string
        ' defaults. Later lines rely on late-bound conversion: "50" in arithmetic, "True" for
        ' Visible and in the simu test.
        Dim Ema1, Ema2, hgt, vsbl, simu As Object
        ' e and j both start at 0 and both step once per date, so they stay equal. e offsets the
        ' indicator lists and j indexes DataArray rows.
        Dim e As Integer = 0
        Dim j As Integer = 0
        Dim d As Object
        Dim z As Object
        Dim missingdata As Integer = 0
        Try
            'For the charts in graph, setup default settings if nothing is saved in the xml file
            Try
                ' A missing or unreadable file throws here, and the inner catch falls back to the
                ' same defaults as the Else branch.
                _xmlDocument.Load("settings.xml")
                ' Settings are kept per database, under settings/<database(numbase)>/EODcharts.
                Dim xmllst As XmlNodeList = _xmlDocument.SelectNodes("settings/" & database(numbase) & "/EODcharts")
                Dim xcount2 As Integer = xmllst.Count
                ' Only exactly one matching node is used. Zero or several matches both fall back
                ' to defaults, so a duplicated section in the file is ignored as a whole.
                If xcount2 = 1 Then
                    For Each node As XmlNode In xmllst
                        ' node.Item returns Nothing for an absent child element, so a missing tag
                        ' makes InnerText throw and all five values revert to defaults in the
                        ' catch.
                        Ema1 = node.Item("ema1").InnerText
                        Ema2 = node.Item("ema2").InnerText
                        hgt = node.Item("height").InnerText
                        vsbl = node.Item("visible").InnerText
                        simu = node.Item("simulate").InnerText
                    Next
                Else
                    Ema1 = 12 : Ema2 = 26 : hgt = 50 : vsbl = "True" : simu = "True"
                End If
            Catch ex As Exception
                Ema1 = 12 : Ema2 = 26 : hgt = 50 : vsbl = "True" : simu = "True"
            End Try

            ' The scrollbar sits under the top pane. Worked example: chart height 400 and hgt 50
            ' gives 400 * 0.5 + (10 + 0) = 210; hgt 60 gives 240 + (10 - 10) = 240.
            heloc = hgt
            HScrollBar1.Top = (((XyChartNETCtl.Height) * (heloc / 100)) + (10 + (50 - heloc)))
            ' plotsetup runs before the control is configured here, so any settings below override
            ' what it sets on the same properties.
            plotsetup()
            intra = 0
            Label3.Visible = False

            With XyChartNETCtl
                ' Six profiles are set up first so that all six can be styled. The m branches
                ' further down then lower NumProfiles to what the indicator needs.
                .NumProfiles = 6
                .NumXScales = 1
                .NumYScales = 2
                .YStacking = True
                .NumYStacks = 2
                ' hgt is a percentage, and the two panes always sum to 100, e.g. 50 and 50, or 70
                ' and 30.
                .YStack(0).HeightPercentage = hgt
                .YStack(1).HeightPercentage = 100 - hgt
                'to show only left scale of EOD chart
                .YStack(0).NumYScales = 1
                .YStack(1).NumYScales = 1

                'set the x-axis properties
                With .XAxis(0).Scale
                    .LabelColor = Color.Black
                    .TicksColor = Color.Black
                    .FormatStyle = XYChartNet.XYChartNETCtl.FormatStyles.almDateTime
                    .DateTimeFormat = "dd-MMM-yy"
                    .Label = " "
                    .ScaleMode = XYChartNet.XYChartNETCtl.ScaleModes.msdManual
                End With

                'set the y-axis properties
                With .YAxis(0).Scale
                    .Visible = True
                    .LabelVertical = "Closing Value"
                    .LabelColor = Color.Black
                    .TicksColor = Color.Black
                    .ScaleMode = XYChartNet.XYChartNETCtl.ScaleModes.msdManual
                End With
                With .YAxis(1)
                    .Grid.LineOption = XYChartNet.XYChartNETCtl.LineOptions.almLine
                    .Grid.LineColor = Color.Green
                    .Grid.LineWidth = XYChartNet.XYChartNETCtl.WidthOptions.almThinLine
                    With .Scale
                        .Visible = True
                        .LabelColor = Color.Black
                        .TicksColor = Color.Black
                        .ScaleMode = XYChartNet.XYChartNETCtl.ScaleModes.msdManual
                    End With
                End With

                'Setting up the profiles for plotting close data and EMA's
                With .Profile(0)
                    ' Profiles 0 to 2 (close, first EMA, second EMA) use Y scale 0. Profiles 3 to
                    ' 5 use Y scale 1 for the indicator.
                    .XScale = 0
                    .YScale = 0
                    .LineOption = XYChartNet.XYChartNETCtl.LineOptions.almLine
                    .LineWidth = XYChartNet.XYChartNETCtl.WidthOptions.almThickLine
                    .LineStyle = XYChartNet.XYChartNETCtl.StyleOptions.almSolidLine
                    .MarkerOption = XYChartNet.XYChartNETCtl.LineOptions.almNone
                    .LineColor = Color.Blue
                End With
                With .Profile(1)
                    .XScale = 0
                    .YScale = 0
                    .LineOption = XYChartNet.XYChartNETCtl.LineOptions.almLine
                    .LineWidth = XYChartNet.XYChartNETCtl.WidthOptions.almNormalLine
                    .LineStyle = XYChartNet.XYChartNETCtl.StyleOptions.almSolidLine
                    .MarkerOption = XYChartNet.XYChartNETCtl.LineOptions.almNone
                    .LineColor = Color.Red
                End With
                With .Profile(2)
                    .XScale = 0
                    .YScale = 0
                    .LineOption = XYChartNet.XYChartNETCtl.LineOptions.almLine
                    .LineWidth = XYChartNet.XYChartNETCtl.WidthOptions.almNormalLine
                    .LineStyle = XYChartNet.XYChartNETCtl.StyleOptions.almSolidLine
                    .MarkerOption = XYChartNet.XYChartNETCtl.LineOptions.almNone
                    .LineColor = Color.Green
                End With
                With .Profile(3)
                    .XScale = 0
                    .YScale = 1
                    .LineOption = XYChartNet.XYChartNETCtl.LineOptions.almLine
                    .LineWidth = XYChartNet.XYChartNETCtl.WidthOptions.almThickLine
                    .LineStyle = XYChartNet.XYChartNETCtl.StyleOptions.almSolidLine
                    .MarkerOption = XYChartNet.XYChartNETCtl.LineOptions.almNone
                    .LineColor = Color.Blue
                End With
                With .Profile(4)
                    .XScale = 0
                    .YScale = 1
                    .LineOption = XYChartNet.XYChartNETCtl.LineOptions.almLine
                    .LineWidth = XYChartNet.XYChartNETCtl.WidthOptions.almNormalLine
                    .LineStyle = XYChartNet.XYChartNETCtl.StyleOptions.almSolidLine
                    .MarkerOption = XYChartNet.XYChartNETCtl.LineOptions.almNone
                    .LineColor = Color.Red
                End With
                ' Profile 5 is drawn as a thick white line with red triangle markers of size 5,
                ' used by the Franklin branch for its reversal points.
                With .Profile(5)
                    .XScale = 0
                    .YScale = 1
                    .LineOption = XYChartNet.XYChartNETCtl.LineOptions.almLine
                    .LineWidth = XYChartNet.XYChartNETCtl.WidthOptions.almThickestLine
                    .LineStyle = XYChartNet.XYChartNETCtl.StyleOptions.almSolidLine
                    .MarkerOption = XYChartNet.XYChartNETCtl.LineOptions.almLine
                    .MarkerSize = 5
                    .MarkerFillColor = Color.Red
                    .MarkerStyle = XYChartNet.XYChartNETCtl.MarkerStyleOptions.almTriangle
                    .LineColor = Color.White
                End With

                'Setup the sample no and labels for the profiles

                z = ichart.countlist(0) - emax
                ' The first emax entries of the lists are skipped, so every index in the data loop
                ' is e + emax. For example, 300 dates with emax 26 give 274 samples.
                .Profile(0).NumSamples = z
                .Profile(1).NumSamples = z
                .Profile(2).NumSamples = z
                .Profile(3).NumSamples = z
                .Profile(4).NumSamples = z
                .Profile(5).NumSamples = z
                .Profile(0).Label = "close value"
                .Profile(1).Label = "EMA(" & Ema1 & ")"
                .Profile(2).Label = "EMA(" & Ema2 & ")"
                ' vsbl comes from XML as the text "True" or "False" and is converted to Boolean
                ' here; it hides or shows both EMA lines together.
                .Profile(1).Visible = vsbl
                .Profile(2).Visible = vsbl
            End With
            'Make the Data Array
            LinkLabel5.Visible = False
            ' The Franklin-only controls are hidden first and re-shown only in the m = 2 branch,
            ' so switching away from that indicator clears them.
            GroupBox1.Visible = False
            With XyChartNETCtl
                If m = 1 Then
                    .NumProfiles = 5
                    ' DataArray holds one (x, y) column pair per profile: profile k uses columns
                    ' 2k for the date and 2k+1 for the value. Five profiles give columns 0 to 9.
                    ' ReDim uses NumSamples as the upper bound, so there is one row more than
                    ' samples.
                    ReDim DataArray(.Profile(1).NumSamples - 0, 2 * (.NumProfiles) - 1)
                    .YAxis(1).Scale.LabelVertical = "WMA-EMA"
                    .Profile(3).Label = "WMA(50)"
                    .Profile(4).Label = "WMAEMA(25)"
                ElseIf m = 2 Then
                    .NumProfiles = 6
                    ' Six profiles give columns 0 to 11, matching the zero line in 8/9 and trend
                    ' reversal points in 10/11 written in the loop.
                    ReDim DataArray(.Profile(1).NumSamples - 0, 2 * (.NumProfiles) - 1)
                    .YAxis(1).Scale.LabelVertical = "Franklin Oscillator"
                    .Profile(3).Label = "Franklin"
                    .Profile(4).Label = "Zero line"
                    .Profile(5).Label = "Trend Reversal"
                    LinkLabel5.Visible = True
                    GroupBox1.Visible = True
                ElseIf m = 3 Then ' stochastic
                    .NumProfiles = 5
                    ReDim DataArray(.Profile(1).NumSamples - 0, 2 * (.NumProfiles) - 1)
                    .YAxis(1).Scale.LabelVertical = "Stochastic"
                    .Profile(3).Label = "%K(14)"
                    .Profile(4).Label = "%S(3)"
                ElseIf m = 4 Then
                    .NumProfiles = 4
                    ReDim DataArray(.Profile(1).NumSamples - 0, 2 * (.NumProfiles) - 1)
                    .YAxis(1).Scale.LabelVertical = "RSI"
                    .Profile(3).Label = "RSI(14)"
                ElseIf m = 5 Then
                    .NumProfiles = 4
                    ReDim DataArray(.Profile(1).NumSamples - 0, 2 * (.NumProfiles) - 1)
                    .YAxis(1).Scale.LabelVertical = "Aroon Oscillator"
                    .Profile(3).Label = "Aroon(25)"
                ElseIf m = 6 Then
                    .NumProfiles = 5
                    ReDim DataArray(.Profile(1).NumSamples - 0, 2 * (.NumProfiles) - 1)
                    .YAxis(1).Scale.LabelVertical = "MACD"
                    .Profile(3).Label = "MACD(12,26)"
                    .Profile(4).Label = "EMA(9)"
                ElseIf m = 7 Then
                    .NumProfiles = 4
                    ReDim DataArray(.Profile(1).NumSamples - 0, 2 * (.NumProfiles) - 1)
                    .YAxis(1).Scale.LabelVertical = "Money Flow Index"
                    .Profile(3).Label = "MFI(14)"
                ElseIf m = 8 Then
                    .NumProfiles = 4
                    ReDim DataArray(.Profile(1).NumSamples - 0, 2 * (.NumProfiles) - 1)
                    .YAxis(1).Scale.LabelVertical = "Price Rate of Change (ROC)"
                    .Profile(3).Label = "ROC(12)"
                ElseIf m = 9 Then
                    .NumProfiles = 4
                    ReDim DataArray(.Profile(1).NumSamples - 0, 2 * (.NumProfiles) - 1)
                    .YAxis(1).Scale.LabelVertical = "Chaikin Money Flow (CMF)"
                    .Profile(3).Label = "CMF(21)"
                End If
            End With

            ' Dates come from the same emax offset and count as the samples, so the loop fills
            ' exactly the rows sized above.
            For Each element As Object In ichart.datelists(emax, ichart.countlist(0) - emax)
                ' d is the OLE Automation day number, the same x value shared by every profile in
                ' the row.
                d = CDate(element).ToOADate
                DataArray(j, 0) = d
                DataArray(j, 1) = ichart.closelst(e + emax)
                DataArray(j, 2) = d
                ' The EMA list is chosen by the first argument: 0 feeds the first EMA profile and
                ' countlist(0) feeds the second, matching the Ema1 and Ema2 labels.
                DataArray(j, 3) = MovingAverage.GetEmaListValue(0, e + emax)
                DataArray(j, 4) = d
                DataArray(j, 5) = MovingAverage.GetEmaListValue(ichart.countlist(0), e + emax)

                If m = 1 Then
                    DataArray(j, 6) = d
                    DataArray(j, 7) = TradingSimulator.wmadata(e + emax)
                    DataArray(j, 8) = d
                    DataArray(j, 9) = TradingSimulator.wmaemadata(e + emax)
                    ' A value of 1.79E+308 counts as missing here: setting missingdata to m makes the "Some
                    ' data for this chart is missing" label appear further down.
                    If TradingSimulator.wmadata(e + emax) = 1.79E+308 Then missingdata = m
                ElseIf m = 2 Then
                    DataArray(j, 6) = d
                    DataArray(j, 7) = TradingSimulator.franklin(e + emax)
                    DataArray(j, 8) = d
                    ' A constant 0 in every row draws the zero reference line.
                    DataArray(j, 9) = 0
                    DataArray(j, 10) = d
                    ' Only points within the last 40 days get reversal values. For example, with
                    ' today at day 45000, a date at 44970 keeps its value and one at 44950 gets
                    ' 1.79E+308, the same value the missing-data checks compare against.
                    If d > Now.ToOADate - 40 Then
                        DataArray(j, 11) = TradingSimulator.trendreversal(e + emax)
                    Else
                        DataArray(j, 11) = 1.79E+308
                    End If

                    ' As in each branch, only the main indicator series is checked; the second
                    ' series (zero line, signal, slow line) does not set missingdata.
                    If TradingSimulator.franklin(e + emax) = 1.79E+308 Then missingdata = m
                ElseIf m = 3 Then
                    DataArray(j, 6) = d
                    DataArray(j, 7) = stochastic.fastdata(e + emax)
                    DataArray(j, 8) = d
                    DataArray(j, 9) = stochastic.slowdata(e + emax)
                    If stochastic.fastdata(e + emax) = 1.79E+308 Then missingdata = m
                ElseIf m = 4 Then
                    DataArray(j, 6) = d
                    DataArray(j, 7) = RsiCalculator.rsidata(e + emax)
                    If RsiCalculator.rsidata(e + emax) = 1.79E+308 Then missingdata = m
                ElseIf m = 5 Then
                    DataArray(j, 6) = d
                    DataArray(j, 7) = aroon.oscillator(e + emax)
                    If aroon.oscillator(e + emax) = 1.79E+308 Then missingdata = m
                ElseIf m = 6 Then
                    DataArray(j, 6) = d
                    DataArray(j, 7) = MacdIndicator.macddata(e + emax)
                    DataArray(j, 8) = d
                    DataArray(j, 9) = MacdIndicator.signaldata(e + emax)
                    If MacdIndicator.macddata(e + emax) = 1.79E+308 Then missingdata = m
                ElseIf m = 7 Then
                    DataArray(j, 6) = d
                    DataArray(j, 7) = MoneyFlowIndex.mfidata(e + emax)
                    If MoneyFlowIndex.mfidata(e + emax) = 1.79E+308 Then missingdata = m
                ElseIf m = 8 Then
                    DataArray(j, 6) = d
                    DataArray(j, 7) = RocCalculator.rocdata(e + emax)
                    If RocCalculator.rocdata(e + emax) = 1.79E+308 Then missingdata = m
                ElseIf m = 9 Then
                    DataArray(j, 6) = d
                    DataArray(j, 7) = chaikin.GetMoneyFlowValue(e + emax)
                    If chaikin.GetMoneyFlowValue(e + emax) = 1.79E+308 Then missingdata = m
                End If


                ' Advancing both counters together keeps row j aligned with list index e + emax.
                e += 1
                j += 1
            Next

            Dim dd1 As Date = ichart.datelst(ichart.countlist(0) - 1)
            Dim dd2 As Date = ichart.datelst(ichart.countlist(0) - 2)
            ' A gap of more than 7 days between the last two dates also counts as missing. For
            ' example, a last close 10 days after the one before shows the warning.
            If dd1.ToOADate - dd2.ToOADate > 7 Then missingdata = m


            ' The label font scales with form width over screen width, e.g. 960 / 1920 gives
            ' Int(7) = 7 pt. A form narrower than 1/14 of the screen would give 0 pt, which Font
            ' rejects, so the size is kept at 1 or more.
            Dim newpt As Integer = Math.Max(1, Int(14 * (Me.Width / Screen.PrimaryScreen.Bounds.Width)))
            Dim newfont As Font = New Font("Microsoft Sans Serif", newpt, FontStyle.Bold)

            ' missingdata holds m once any check fires, so any value above 0 shows the warning for
            ' this chart.
            If missingdata > 0 Then
                ' The warning is placed three quarters of the way down the chart, inside the
                ' indicator pane for typical pane heights.
                Label3.Top = XyChartNETCtl.Top + (XyChartNETCtl.Height * 0.75)
                Label3.Text = "Some data for this chart is missing"
                Label3.Font = newfont
                Label3.Visible = True
                Label3.BringToFront()
            End If
            ' nplot records which indicator is on screen so other code on the form can tell what
            ' was last drawn.
            nplot = m

            ' The data is assigned only after every row is filled and NumProfiles is final, so the
            ' control reads the array with matching column pairs.
            XyChartNETCtl.ChartData = DataArray
            XyChartNETCtl.Refresh()
            Dim newfont2 As Font = New Font("Microsoft Sans Serif", 8, FontStyle.Bold)
            LinkLabel1.Visible = True
            LinkLabel2.Visible = True
            LinkLabel3.Visible = True
            ' LinkLabel3 is kept 65 pixels above ListBox2 on each redraw.
            LinkLabel3.Top = ListBox2.Top - 65
            LinkLabel4.Visible = False
            LinkLabel1.Font = newfont2
            LinkLabel1.Text = "Intraday charts"
            LinkLabel1.BringToFront()
            LinkLabel2.BringToFront()
            LinkLabel3.BringToFront()
            Panel1.BringToFront()
            chartlabel(0)
            XyChartNETCtl.Focus()


            ' The worker starts only for the Franklin chart with simulate enabled. The IsBusy test
            ' avoids calling RunWorkerAsync while a run is in progress, which BackgroundWorker
            ' rejects with an exception.
            If BackgroundWorker2.IsBusy = False And m = 2 And simu = True Then
                BackgroundWorker2.RunWorkerAsync()

            End If

        Catch ex As Exception
            ' Failure path: the links are hidden and the chart is disabled, so the user cannot
            ' interact with a half-built chart until a later call succeeds.
            XyChartNETCtl.BringToFront()
            LinkLabel1.Visible = False
            LinkLabel2.Visible = False
            LinkLabel3.Visible = False
            MsgBox("Unable to download data for this stock. Please try after some time")
            XyChartNETCtl.Enabled = False

        End Try

    End Function

#End Region

End Class
