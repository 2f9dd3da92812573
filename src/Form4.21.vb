' Draws the intraday chart for the latest trading day held in ichart, with price and two moving
' averages in an upper panel and the indicator chosen by ti in a lower panel. plotintraday reads
' per-database settings from settings.xml, builds the averages through MovingAverage2, scans
' ichart backwards for today's bars and picks a visible window starting at nodintra. It takes
' manual axis ranges from value-sorted copies of the data, fills DataArray with one x,y column
' pair per profile read straight from ichart and the indicator arrays, then hands DataArray to the
' XYChart control. Form fields such as nodintra, intra, intradata, hbar and nplot carry state to
' the rest of the form. When fewer than 80 bars exist it hands over to plotlive instead.
Imports System.Net.Sockets
Imports System.IO
Imports System.Data.OleDb
Imports System.IO.File
Imports XYChartNet
Imports System.Drawing.Printing
Imports System.ComponentModel.ByteConverter
Imports System.Math
Imports System.Xml
Imports System.Timers

Imports MetaLib
Imports Newtonsoft.Json

Partial Public Class Form4
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' ti selects the lower-panel indicator, matched against the branches 1 to 9 below. nmin is the
    ''' first of today's bars to show. entry changes the window and the follow-up work: 1 jumps to
    ''' the last 100 bars when more than 150 exist, and 2 leaves the scroll bar position, chartlabel
    ''' and the simulation worker untouched. No Return statement sets a value, so results reach the
    ''' rest of the form only through fields and controls.
    ''' </summary>
    Function plotintraday(ByVal ti As Integer, Optional ByVal nmin As Integer = 0, Optional ByVal entry As Integer = 0)
        Dim chart1 As New ArrayList
        Dim dtlist1 As New ArrayList
        Dim dtlist2 As New ArrayList
        Dim sma1, sma2, height1, visible As Object
        Dim simulate As Object
        Dim missingdata As Integer = 0
        Dim e As Integer = 0
        Dim n As Integer = 0
        Dim dt, nsamples As Object


        Try
            ' nodintra is the index into today's bars where the visible window starts; the nstart,
            ' entry and clamping rules below may still change it.
            news = 0
            nodintra = nmin

            Call plotsetup()

            ' All five timers stop while the chart is rebuilt. This function turns only Timer5
            ' back on, after a successful plot, so Timer1 to Timer4 stay off after it returns.
            Timer1.Enabled = False
            Timer2.Enabled = False
            Timer3.Enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False

            Call splitTimeroff()
            SplitContainer1.SendToBack()

            ToolStripProgressBar2.Minimum = 0
            ToolStripProgressBar2.Maximum = 100
            ToolStripProgressBar2.Value = 0
            ToolStripProgressBar2.Visible = True
            ToolStripProgressBar2.Value = 20

            XyChartNETCtl.Enabled = True
            XyChartNETCtl.BringToFront()
            Panel1.BringToFront()
            FlowLayoutPanel1.BringToFront()
            FlowLayoutPanel2.BringToFront()
            LinkLabel1.BringToFront()
            LinkLabel2.BringToFront()
            LinkLabel3.BringToFront()
            LinkLabel4.BringToFront()

            chart1.Clear()
            dtlist1.Clear()
            dtlist2.Clear()

            Dim count As Object

            count = 200

            ToolStripProgressBar2.Value = 30

            If count = 200 Then
                ' intra marks intraday mode; the error path below sets it back to 0.
                intra = 1
                intradata.Clear()

                Dim dtstart As Date
                Dim dtnum As Double
                Dim dtend, dtk, dtinc As Object


                Try
                    ' Settings come from the realcharts node under the current database's element.
                    ' If there is not exactly one such node, the defaults apply: SMA periods 5 and
                    ' 10, a 70 percent price panel, visible averages and simulation on.
                    _xmlDocument.Load("settings.xml")

                    'prepare smalist
                    Dim sNodes As XmlNodeList = _xmlDocument.SelectNodes("settings/" & database(numbase) & "/realcharts")
                    Dim iCount As Integer = sNodes.Count

                    If iCount = 1 Then
                        Dim xNode As XmlNode = sNodes(0)

                        MovingAverage2.smalist.Clear()
                        ' These stay XML text; later arithmetic on height1 and tests such as
                        ' visible = True rely on VB late-bound conversion of the strings.
                        sma1 = xNode.Item("sma1").InnerText
                        sma2 = xNode.Item("sma2").InnerText
                        height1 = xNode.Item("height").InnerText
                        visible = xNode.Item("visible").InnerText
                        simulate = xNode.Item("simulate").InnerText

                        ' Every settings path clears smalist and then calls createall for sma1 and
                        ' then sma2, in that order.
                        MovingAverage2.createall(sma1)
                        MovingAverage2.createall(sma2)
                    Else
                        MovingAverage2.smalist.Clear()
                        sma1 = 5
                        sma2 = 10
                        height1 = 70
                        visible = True
                        simulate = True
                        MovingAverage2.createall(sma1)
                        MovingAverage2.createall(sma2)
                    End If

                Catch ex As Exception
                    MovingAverage2.smalist.Clear()
                    sma1 = 5
                    sma2 = 10
                    height1 = 70
                    visible = True
                    simulate = True
                    MovingAverage2.createall(sma1)
                    MovingAverage2.createall(sma2)
                End Try

                hiloc = height1
                ' Puts the scroll bar near the border between the two stacked panels. With height
                ' 70 and a 500-pixel chart, Top = 500 * 0.70 + (10 + 50 - 70) = 340.
                HScrollBar1.Top = (XyChartNETCtl.Height * (hiloc / 100)) + (10 + (50 - hiloc))


                ' The last entry of ichart fixes the trading day. The loop walks backwards from it
                ' and collects the close, date and time of each bar on or after that date, newest
                ' first.
                dtstart = ichart.datelst(ichart.countlist(0) - 1)
                dtnum = dtstart.ToOADate
                dtend = ichart.countlist(0) - 1
                dtk = ichart.countlist(0) - 1
                While dtend > 0
                    Dim dtcur As Date = ichart.datelst(dtend)
                    Dim dto As Object = ichart.timelst(dtend)
                    ' The dates are compared as OLE Automation values. A bar with time 0 or an
                    ' earlier date ends the scan.
                    If (dtcur.ToOADate >= dtnum And dto > 0) Then
                        chart1.Add(ichart.closelst(dtend))
                        dtlist1.Add(ichart.datelst(dtend))
                        dtlist2.Add(ichart.timelst(dtend))

                        ' intradata gets the same closes as chart1 but is never sorted or reversed
                        ' here, so it stays newest first.
                        intradata.Add(ichart.closelst(dtend))
                        dtend = dtend - 1
                    Else
                        ' Stepping forward one leaves dtend on the oldest collected bar. Position
                        ' e in the oldest-first lists then matches ichart index e + dtend, the
                        ' mapping used by every lookup below.
                        dtend = dtend + 1
                        Exit While
                    End If
                End While
                ' dtinc counts the bars before today plus today's bars. With fewer than 80, ichart
                ' and intradata are cleared and plotlive draws instead of this chart.
                dtinc = dtend + chart1.Count

                If (dtinc < 80) Then
                    ichart.clear()
                    intradata.Clear()
                    Call plotlive()
                    Exit Function
                End If

                Dim nstart As Integer = 0
                ' When fewer than 76 bars come before today, the first nstart bars of today become
                ' warm-up rows, so indicator lookups start at ichart index 80. For example, dtend
                ' = 50 gives nstart = 30; those 30 rows show only the close, and the view starts
                ' at bar 30 unless nmin was 25 or more.
                If dtend < 76 And dtinc >= 80 Then
                    nstart = 80 - dtend
                    If nodintra < 25 Then
                        nodintra = nstart
                    End If
                End If

                If entry = 1 Then
                    ' With entry 1 and more than 150 bars today, the view moves to the last 100
                    ' bars; 180 bars gives nodintra = 80.
                    If chart1.Count - 100 > 50 Then
                        nodintra = chart1.Count - 100
                    End If
                End If
                ' nodintra is clamped to the last bar. The plot is abandoned, with the progress
                ' bar hidden and nothing drawn, when fewer than two bars remain from nodintra
                ' onward: 10 bars with nodintra 9 gives 10 - 9 - 1 = 0.
                If nodintra > chart1.Count Then
                    nodintra = chart1.Count - 1
                End If
                If (chart1.Count - nodintra - 1 <= 0) Then
                    ToolStripProgressBar2.Value = 0
                    ToolStripProgressBar2.Visible = False
                    Exit Function
                End If

                Dim k As Integer
                k = nstart

                Dim arrfran, arrmacd, arrroc, arrall As New ArrayList

                ' Only Franklin (2), MACD (6) and ROC (8) need their values collected for the
                ' lower-panel range. Each list holds today's bars from nstart onward, read at
                ' ichart index k + dtend.
                While k < chart1.Count
                    If (ti = 2) Then
                        arrfran.Add(TradingSimulator.franklin(k + dtend))
                    End If
                    If (ti = 6) Then
                        arrmacd.Add(MacdIndicator.macddata(k + dtend))
                    End If
                    If (ti = 8) Then
                        arrroc.Add(RocCalculator.rocdata(k + dtend))
                    End If
                    k = k + 1
                End While


                Try
                    ' With timeinterval 1 the range covers only the visible window. List position
                    ' 0 is bar nstart, so the slice starts at nodintra - nstart and takes the
                    ' chart1.Count - nodintra bars up to the end. If GetRange throws, for example
                    ' because nodintra is below nstart, the whole lists are used.
                    If (timeinterval = 1) Then
                        If (ti = 2) Then
                            arrall.AddRange(arrfran.GetRange(nodintra - nstart, chart1.Count - nodintra))
                        End If
                        If (ti = 6) Then
                            arrall.AddRange(arrmacd.GetRange(nodintra - nstart, chart1.Count - nodintra))
                        End If
                        If (ti = 8) Then
                            arrall.AddRange(arrroc.GetRange(nodintra - nstart, chart1.Count - nodintra))
                        End If
                    Else
                        If (ti = 2) Then
                            arrall.AddRange(arrfran)
                        End If
                        If (ti = 6) Then
                            arrall.AddRange(arrmacd)
                        End If
                        If (ti = 8) Then
                            arrall.AddRange(arrroc)
                        End If
                    End If
                Catch ex As Exception
                    If (ti = 2) Then
                        arrall.AddRange(arrfran)
                    End If
                    If (ti = 6) Then
                        arrall.AddRange(arrmacd)
                    End If
                    If (ti = 8) Then
                        arrall.AddRange(arrroc)
                    End If
                End Try

                ' arrall and chart1 are sorted by value, not time, so element 0 and the last
                ' element give the minimum and maximum for the manual axis ranges. The plotted
                ' points are read from ichart directly, so the sorting never reaches the drawn
                ' lines.
                arrall.Sort()


                ' These lists were filled newest first. Reversing them makes index e the e-th bar
                ' of the day in time order, matching ichart index e + dtend.
                dtlist1.Reverse()
                dtlist2.Reverse()

                chart1.Sort()
                ToolStripStatusLabel2.Text = ""

                ToolStripProgressBar2.Value = 60

                Dim j As Integer = 0

                Call plotsetup()
                Label3.Visible = False
                With XyChartNETCtl
                    ' Profiles 0 to 2 (close and the two SMAs) share Y scale 0 in the upper stack,
                    ' and profiles 3 and 4 (the indicator) use Y scale 1 in the lower stack.
                    ' height1 splits the stacks, so 70 gives 70 and 30 percent.
                    .NumProfiles = 5
                    .NumXScales = 1
                    .NumYScales = 2

                    .Title.Label = currentname
                    .YStacking = True
                    .NumYStacks = 2

                    .YStack(0).HeightPercentage = height1
                    .YStack(1).HeightPercentage = 100 - height1
                    .YStack(0).NumYScales = 1
                    .YStack(1).NumYScales = 1

                    '*** X Axis (m_Scale Properties)
                    With .XAxis(0).Scale
                        .LabelColor = Color.Black
                        .TicksColor = Color.Black
                        .FormatStyle = XYChartNet.XYChartNETCtl.FormatStyles.dtfHours
                        .DateTimeFormat = "h:mm"
                        .ScaleMode = XYChartNet.XYChartNETCtl.ScaleModes.smManual

                        Dim ddate, ttime, ttime2 As String
                        ddate = ichart.datelst(ichart.countlist(0) - 1)
                        ttime = ichart.timelst(ichart.countlist(0) - 1)
                        Dim ntimestamp1, nenddate, nstartdate, noffset As Object
                        ' Times are stored as hmmss or hhmmss digits, and the length decides where
                        ' the hour ends. ntimestamp1 is the last bar's seconds after 09:00; for
                        ' example 143000 gives 5 * 3600 + 30 * 60 = 19800.
                        If ttime.Length = 6 Then
                            ntimestamp1 = ((CDbl(ttime.Substring(0, 2)) - 9) * 3600) + (CDbl(ttime.Substring(2, 2)) * 60)
                        Else
                            ntimestamp1 = ((CDbl(ttime.Substring(0, 1)) - 9) * 3600) + (CDbl(ttime.Substring(1, 2)) * 60)
                        End If
                        ' The date text is cut at fixed positions (year 0-3, month 5-6, day 8-9)
                        ' and the time is zero-padded to six digits to build the last bar's
                        ' timestamp for the axis label.
                        Dim unixTimestamp As Long = DateTimeToUnixTimestamp(CDate(New DateTime(ddate.Substring(0, 4), ddate.Substring(5, 2), ddate.Substring(8, 2), ttime.PadLeft(6, "0"c).Substring(0, 2), ttime.PadLeft(6, "0"c).Substring(2, 2), ttime.PadLeft(6, "0"c).Substring(4, 2)).ToString()))
                        .Label = "Intraday [" + UnixTimestampToDateTime(unixTimestamp) + "]"

                        ' With no offset the axis starts at 09:15 and spans 23700 seconds, ending
                        ' at 15:50. If the last bar lies more than 23700 seconds after 09:00, the
                        ' span becomes that figure plus 1000 seconds.
                        If nodintra = 0 Then
                            nstartdate = DateTimeToUnixTimestamp(CDate(New DateTime(ddate.Substring(0, 4), ddate.Substring(5, 2), ddate.Substring(8, 2), "09", "15", "00").ToString()))
                            nenddate = 23700
                            If ntimestamp1 > nenddate Then
                                nenddate = ntimestamp1 + 1000
                            End If
                            .ScaleManualMin = UnixTimestampToDateTime(nstartdate).ToOADate
                            .ScaleManualMax = UnixTimestampToDateTime((nstartdate + nenddate)).ToOADate
                        Else
                            ' Otherwise the axis starts at the first visible bar, ichart index
                            ' nodintra + dtend. noffset is that bar's distance from 09:15, so the
                            ' end stays at 15:50: a bar at 10:30 gives noffset 3600 + 900 = 4500
                            ' and a span of 19200 seconds.
                            ddate = ichart.datelst(nodintra + dtend)
                            ttime2 = ichart.timelst(nodintra + dtend)
                            Dim ntimestamp, nhr, nminute As Object
                            If ttime2.Length = 6 Then
                                ntimestamp = (CDbl(ttime2.Substring(0, 2)) * 3600) + (CDbl(ttime2.Substring(2, 2)) * 30)
                                nhr = ttime2.Substring(0, 2)
                                nminute = ttime2.Substring(2, 2)
                                noffset = ((nhr - 9) * 3600) + ((nminute - 15) * 60)
                            Else
                                ntimestamp = (CDbl(ttime2.Substring(0, 1)) * 3600) + (CDbl(ttime2.Substring(1, 2)) * 30)
                                nhr = ttime2.Substring(0, 1)
                                nminute = ttime2.Substring(1, 2)
                                noffset = ((nhr - 9) * 3600) + ((nminute - 15) * 60)
                            End If

                            nstartdate = DateTimeToUnixTimestamp(CDate(New DateTime(ddate.Substring(0, 4), ddate.Substring(5, 2), ddate.Substring(8, 2), nhr, nminute, "00").ToString()))
                            nenddate = 23700 - noffset
                            ' A last bar beyond 23700 seconds after 09:00 stretches the end to
                            ' that bar plus 1000 seconds, minus the same offset.
                            If ntimestamp1 > 23700 Then
                                nenddate = ntimestamp1 + 1000 - noffset
                            End If
                            .ScaleManualMin = UnixTimestampToDateTime(nstartdate).ToOADate
                            .ScaleManualMax = UnixTimestampToDateTime((nstartdate + nenddate)).ToOADate
                        End If
                    End With

                    '*** Y1 Axis (m_Scale Properties)
                    With .YAxis(0).Scale
                        .Visible = True
                        .LabelVertical = "Closing Value"
                        .LabelColor = Color.Black
                        .TicksColor = Color.Black
                        .ScaleMode = XYChartNet.XYChartNETCtl.ScaleModes.smManual
                        ' The price axis bounds come from the sorted closes of the whole day, not
                        ' just the visible window.
                        .ScaleManualMax = chart1(chart1.Count - 1)
                        .ScaleManualMin = chart1(0)
                    End With

                    '*** Grid Lines
                    With .YAxis(1)
                        With .Grid
                            .LineOption = XYChartNet.XYChartNETCtl.LineOptions.lSolid
                            .LineColor = Color.Green
                        End With

                        '*** Y1 Axis (m_Scale Properties)
                        With .Scale
                            .Visible = True
                            .LabelColor = Color.Black
                            .TicksColor = Color.Black
                            If ti = 2 Then
                                .ScaleMode = XYChartNet.XYChartNETCtl.ScaleModes.smManual
                                ' Franklin range: 10 percent headroom over the maximum, and the
                                ' range is forced to straddle zero so the zero line in profile 4
                                ' shows. Values from 0.2 to 0.5 give a range of -0.01 to 0.55.
                                .ScaleManualMax = 1.1 * arrall(arrall.Count - 1)
                                .ScaleManualMin = arrall(0)
                                If arrall(0) > 0 Then
                                    .ScaleManualMin = -0.01
                                End If
                                If arrall(arrall.Count - 1) < 0 Then
                                    .ScaleManualMax = 0.01
                                End If
                            ElseIf (ti = 6 Or ti = 8) Then
                                .ScaleMode = XYChartNet.XYChartNETCtl.ScaleModes.smManual
                                ' MACD and ROC add 10 percent of the maximum's magnitude, which
                                ' raises the top whether it is positive or negative; a maximum of
                                ' -2 gives -1.8. Other indicators autoscale, so arrall, which is
                                ' empty for them, is never indexed.
                                .ScaleManualMax = arrall(arrall.Count - 1) + 0.1 * Abs(arrall(arrall.Count - 1))
                                .ScaleManualMin = arrall(0)
                            Else
                                .ScaleMode = XYChartNet.XYChartNETCtl.ScaleModes.smAuto
                            End If
                        End With
                    End With

                    '*** Profiles
                    With .Profile(0)
                        .XScale = 0
                        .YScale = 0
                        .LineOption = XYChartNet.XYChartNETCtl.LineOptions.lSolid
                        .LineWidth = XYChartNet.XYChartNETCtl.WidthOptions.wThick
                        .LineStyle = XYChartNet.XYChartNETCtl.StyleOptions.stSolid
                        .MarkerOption = XYChartNet.XYChartNETCtl.LineOptions.lNone
                        .LineColor = Color.Blue
                    End With

                    With .Profile(1)
                        .XScale = 0
                        .YScale = 0
                        .LineOption = XYChartNet.XYChartNETCtl.LineOptions.lSolid
                        .LineWidth = XYChartNet.XYChartNETCtl.WidthOptions.wNormal
                        .LineStyle = XYChartNet.XYChartNETCtl.StyleOptions.stSolid
                        .MarkerOption = XYChartNet.XYChartNETCtl.LineOptions.lNone
                        .LineColor = Color.Green
                    End With

                    With .Profile(2)
                        .XScale = 0
                        .YScale = 0
                        .LineOption = XYChartNet.XYChartNETCtl.LineOptions.lSolid
                        .LineWidth = XYChartNet.XYChartNETCtl.WidthOptions.wNormal
                        .LineStyle = XYChartNet.XYChartNETCtl.StyleOptions.stSolid
                        .MarkerOption = XYChartNet.XYChartNETCtl.LineOptions.lNone
                        .LineColor = Color.Red
                    End With

                    With .Profile(3)
                        .XScale = 0
                        .YScale = 1
                        .LineOption = XYChartNet.XYChartNETCtl.LineOptions.lSolid
                        .LineWidth = XYChartNet.XYChartNETCtl.WidthOptions.wThick
                        .LineStyle = XYChartNet.XYChartNETCtl.StyleOptions.stSolid
                        .MarkerOption = XYChartNet.XYChartNETCtl.LineOptions.lNone
                        .LineColor = Color.Blue
                    End With

                    With .Profile(4)
                        .XScale = 0
                        .YScale = 1
                        .LineOption = XYChartNet.XYChartNETCtl.LineOptions.lSolid
                        .LineWidth = XYChartNet.XYChartNETCtl.WidthOptions.wNormal
                        .LineStyle = XYChartNet.XYChartNETCtl.StyleOptions.stSolid
                        .MarkerOption = XYChartNet.XYChartNETCtl.LineOptions.lNone
                        .LineColor = Color.Red
                    End With

                    .Profile(0).Label = "close value"
                    ' The visible flag decides both these legend labels and whether the data loop
                    ' fills the SMA columns.
                    If (visible = True) Then
                        .Profile(1).Label = "SMA(" & sma1 & ")"
                        .Profile(2).Label = "SMA(" & sma2 & ")"
                    End If
                End With
                GroupBox1.Visible = False

                With XyChartNETCtl
                    ' Every profile gets one sample per bar of today, warm-up rows included.
                    nsamples = chart1.Count
                    .Profile(0).NumSamples = nsamples
                    .Profile(1).NumSamples = nsamples
                    .Profile(2).NumSamples = nsamples
                    .Profile(3).NumSamples = nsamples
                    .Profile(4).NumSamples = nsamples

                    If ti = 1 Then
                        .NumProfiles = 5
                        ' DataArray holds one x,y column pair per profile: columns 0-1 for the
                        ' close, 2-3 and 4-5 for the SMAs, 6-7 and 8-9 for the indicator lines.
                        ' ReDim takes upper bounds, so 5 profiles give columns 0 to 9 and
                        ' NumSamples + 1 rows. Single-line indicators (4, 5, 7, 8, 9) set
                        ' NumProfiles to 4 and leave out columns 8-9.
                        ReDim DataArray(.Profile(1).NumSamples, (2 * .NumProfiles) - 1)
                        .YAxis(1).Scale.LabelVertical = "WMA-EMA"

                        'What each profile plots
                        .Profile(3).Label = "WMA(50)"
                        .Profile(4).Label = "WMAEMA(25)"
                    ElseIf ti = 2 Then
                        .NumProfiles = 5
                        ReDim DataArray(.Profile(1).NumSamples, (2 * .NumProfiles) - 1)
                        .YAxis(1).Scale.LabelVertical = "Franklin Oscillator"

                        'What each profile plots
                        .Profile(3).Label = "Franklin"
                        ' Profile 4 carries the constant 0.0 that the data loop writes for each
                        ' Franklin row.
                        .Profile(4).Label = "Zero line"
                        If simulate = True Then
                            GroupBox1.Visible = True
                            GroupBox1.BringToFront()
                        End If
                    ElseIf ti = 3 Then
                        'Stochastic
                        .NumProfiles = 5
                        ReDim DataArray(.Profile(1).NumSamples, (2 * .NumProfiles) - 1)
                        .YAxis(1).Scale.LabelVertical = "Stochastic"
                        'What each profile plots
                        .Profile(3).Label = "%K(14)"
                        .Profile(4).Label = "%S(3)"
                    ElseIf ti = 4 Then
                        'RSI
                        .NumProfiles = 4
                        ReDim DataArray(.Profile(1).NumSamples, (2 * .NumProfiles) - 1)
                        .YAxis(1).Scale.LabelVertical = "RSI"
                        'What each profile plots
                        .Profile(3).Label = "RSI(14)"
                    ElseIf ti = 5 Then
                        'Aroon
                        .NumProfiles = 4
                        ReDim DataArray(.Profile(1).NumSamples, (2 * .NumProfiles) - 1)
                        .YAxis(1).Scale.LabelVertical = "Aroon Oscillator"
                        'What each profile plots
                        .Profile(3).Label = "Aroon(25)"
                    ElseIf ti = 6 Then
                        'MACD
                        .NumProfiles = 5
                        ReDim DataArray(.Profile(1).NumSamples, (2 * .NumProfiles) - 1)
                        .YAxis(1).Scale.LabelVertical = "MACD"
                        'What each profile plots
                        .Profile(3).Label = "MACD(12,26)"
                        .Profile(4).Label = "EMA(9)"
                    ElseIf ti = 7 Then
                        'MFI
                        .NumProfiles = 4
                        ReDim DataArray(.Profile(1).NumSamples, (2 * .NumProfiles) - 1)
                        .YAxis(1).Scale.LabelVertical = "Money Flow Index"
                        'What each profile plots
                        .Profile(3).Label = "MFI(14)"
                    ElseIf ti = 8 Then
                        'ROC
                        .NumProfiles = 4
                        ReDim DataArray(.Profile(1).NumSamples, (2 * .NumProfiles) - 1)
                        .YAxis(1).Scale.LabelVertical = "Price Rate of Change (ROC)"
                        'What each profile plots
                        .Profile(3).Label = "ROC(12)"
                    ElseIf ti = 9 Then
                        .NumProfiles = 4
                        ReDim DataArray(.Profile(1).NumSamples, (2 * .NumProfiles) - 1)
                        .YAxis(1).Scale.LabelVertical = "Chaikin Money Flow (CMF)"
                        'What each profile plots
                        .Profile(3).Label = "CMF(21)"
                    End If
                End With
                ToolStripProgressBar2.Value = 70
                ' Warm-up rows before nstart carry the close and put 1.79E+308, the same value the
                ' indicator arrays use for missing data, in every SMA and indicator y column.
                While e < nstart
                    Dim datein As String = dtlist1(e)
                    Dim datetq As String = dtlist2(e)
                    ' The time text becomes hh:mm:ss with a leading space so it can be joined to
                    ' the date text and converted to a Date. For example, 93000 becomes 093000,
                    ' then 09:3000, then 09:30:00.
                    If datetq.Length = 5 Then
                        datetq = datetq.Insert(0, "0")
                    End If
                    datetq = datetq.Insert(2, ":")
                    datetq = datetq.Insert(5, ":")
                    datetq = datetq.Insert(0, " ")

                    Dim ddate As Date
                    ddate = datein + datetq
                    dt = ddate.ToOADate
                    DataArray(j, 0) = dt
                    DataArray(j, 1) = ichart.closelst(e + dtend)
                    DataArray(j, 2) = dt
                    DataArray(j, 3) = 1.79E+308
                    DataArray(j, 4) = dt
                    DataArray(j, 5) = 1.79E+308

                    If ti = 1 Then
                        DataArray(j, 6) = dt
                        DataArray(j, 7) = 1.79E+308
                        DataArray(j, 8) = dt
                        DataArray(j, 9) = 1.79E+308

                    ElseIf ti = 2 Then
                        DataArray(j, 6) = dt
                        DataArray(j, 7) = 1.79E+308
                        DataArray(j, 8) = dt
                        DataArray(j, 9) = 1.79E+308
                    ElseIf ti = 3 Then
                        DataArray(j, 6) = dt
                        DataArray(j, 7) = 1.79E+308
                        DataArray(j, 8) = dt
                        DataArray(j, 9) = 1.79E+308
                    ElseIf ti = 4 Then
                        DataArray(j, 6) = dt
                        DataArray(j, 7) = 1.79E+308
                    ElseIf ti = 5 Then
                        DataArray(j, 6) = dt
                        DataArray(j, 7) = 1.79E+308
                    ElseIf ti = 6 Then
                        DataArray(j, 6) = dt
                        DataArray(j, 7) = 1.79E+308
                        DataArray(j, 8) = dt
                        DataArray(j, 9) = 1.79E+308
                    ElseIf ti = 7 Then
                        DataArray(j, 6) = dt
                        DataArray(j, 7) = 1.79E+308
                    ElseIf ti = 8 Then
                        DataArray(j, 6) = dt
                        DataArray(j, 7) = 1.79E+308
                    ElseIf ti = 9 Then
                        DataArray(j, 6) = dt
                        DataArray(j, 7) = 1.79E+308
                    End If

                    e = e + 1
                    j = j + 1
                End While

                ' e carries on from nstart, and e and j rise together. Each row j is bar e of
                ' today, read at ichart index e + dtend.
                While e < chart1.Count
                    Dim datein As String = dtlist1(e)
                    Dim datetq As String = dtlist2(e)
                    If datetq.Length = 5 Then
                        datetq = datetq.Insert(0, "0")
                    End If
                    datetq = datetq.Insert(2, ":")
                    datetq = datetq.Insert(5, ":")
                    datetq = datetq.Insert(0, " ")

                    Dim ddate As Date
                    ddate = datein + datetq
                    dt = ddate.ToOADate
                    DataArray(j, 0) = dt
                    DataArray(j, 1) = ichart.closelst(e + dtend)
                    If visible = True Then
                        DataArray(j, 2) = dt
                        DataArray(j, 3) = MovingAverage2.GetAverage(0, e + dtend)
                        DataArray(j, 4) = dt
                        DataArray(j, 5) = MovingAverage2.GetAverage(ichart.countlist(0), e + dtend)
                    End If

                    If ti = 1 Then
                        DataArray(j, 6) = dt
                        DataArray(j, 7) = TradingSimulator.wmadata(e + dtend)
                        DataArray(j, 8) = dt
                        DataArray(j, 9) = TradingSimulator.wmaemadata(e + dtend)
                        ' Any 1.79E+308 in the indicator data sets missingdata, which shows the
                        ' missing-data notice below.
                        If TradingSimulator.wmadata(e + emax) = 1.79E+308 Then
                            missingdata = ti
                        End If

                    ElseIf ti = 2 Then
                        DataArray(j, 6) = dt
                        DataArray(j, 7) = TradingSimulator.franklin(e + dtend)
                        DataArray(j, 8) = dt
                        DataArray(j, 9) = 0.0
                        If TradingSimulator.franklin(e + emax) = 1.79E+308 Then
                            missingdata = ti
                        End If

                    ElseIf ti = 3 Then
                        DataArray(j, 6) = dt
                        DataArray(j, 7) = stochastic.fastdata(e + dtend)
                        DataArray(j, 8) = dt
                        DataArray(j, 9) = stochastic.slowdata(e + dtend)
                        If stochastic.fastdata(e + emax) = 1.79E+308 Then
                            missingdata = ti
                        End If


                    ElseIf ti = 4 Then
                        DataArray(j, 6) = dt
                        DataArray(j, 7) = RsiCalculator.rsidata(e + dtend)
                        If RsiCalculator.rsidata(e + emax) = 1.79E+308 Then
                            missingdata = ti
                        End If
                    ElseIf ti = 5 Then
                        DataArray(j, 6) = dt
                        DataArray(j, 7) = aroon.oscillator(e + dtend)
                        If aroon.oscillator(e + emax) = 1.79E+308 Then
                            missingdata = ti
                        End If
                    ElseIf ti = 6 Then
                        DataArray(j, 6) = dt
                        DataArray(j, 7) = MacdIndicator.macddata(e + dtend)
                        DataArray(j, 8) = dt
                        DataArray(j, 9) = MacdIndicator.signaldata(e + dtend)
                        If MacdIndicator.macddata(e + emax) = 1.79E+308 Then
                            missingdata = ti
                        End If
                    ElseIf ti = 7 Then
                        DataArray(j, 6) = dt
                        DataArray(j, 7) = MoneyFlowIndex.mfidata(e + dtend)
                        If MoneyFlowIndex.mfidata(e + emax) = 1.79E+308 Then
                            missingdata = ti
                        End If
                    ElseIf ti = 8 Then
                        DataArray(j, 6) = dt
                        DataArray(j, 7) = RocCalculator.rocdata(e + dtend)
                        If RocCalculator.rocdata(e + emax) = 1.79E+308 Then
                            missingdata = ti
                        End If
                    ElseIf ti = 9 Then
                        DataArray(j, 6) = dt
                        DataArray(j, 7) = chaikin.GetMoneyFlowValue(e + dtend)
                        If chaikin.GetMoneyFlowValue(e + emax) = 1.79E+308 Then
                            missingdata = ti
                        End If
                    End If


                    e = e + 1
                    j = j + 1
                End While

                ' hbar keeps today's bar count. The scroll bar value is nodintra as a rounded
                ' percentage of it: 80 of 180 gives 0.44, so the value is 44. entry 2 leaves the
                ' scroll bar where it is.
                hbar = chart1.Count
                If entry <> 2 Then
                    HScrollBar1.Value = Math.Round(nodintra / hbar, 2) * 100
                End If

                ''''''''''''''''''''''''''''''''''''''''
                Dim fontsize As Integer = Int(14 * (Me.Width / Screen.PrimaryScreen.Bounds.Width))

                ' The font size above scales 14 points by form width over screen width, so a
                ' 960-pixel form on a 1920-pixel screen gets 7. The missing-data notice sits at
                ' three quarters of the chart height.
                If missingdata > 0 Then
                    Label3.Top = XyChartNETCtl.Top + (XyChartNETCtl.Height * 0.75)
                    Label3.Text = "Some data for this chart is missing"
                    SetBoldFont(Label3, fontsize)
                    Label3.Visible = True
                    Label3.BringToFront()
                End If

                ' This check runs after the missing-data one, so when both apply its text and
                ' position replace that notice.
                If chart1.Count < 2 Then
                    Label3.Top = XyChartNETCtl.Top + (XyChartNETCtl.Height / 2)
                    Label3.Text = "Not enough data to plot this chart"
                    SetBoldFont(Label3, fontsize)
                    Label3.Visible = True
                    Label3.BringToFront()
                End If

                ' Plot the data
                ''''''''''''''''''''''''''''''''''''''''

                XyChartNETCtl.ChartData = DataArray

                XyChartNETCtl.Refresh()

                LinkLabel1.Visible = True
                LinkLabel2.Visible = True
                LinkLabel3.Visible = True
                LinkLabel3.Top = ListBox2.Top - 85
                LinkLabel4.Visible = True
                HScrollBar1.Visible = True

                SetBoldFont(LinkLabel1, 8)
                LinkLabel1.Text = "Endofday charts"
                LinkLabel1.BringToFront()
                LinkLabel2.BringToFront()
                LinkLabel3.BringToFront()
                LinkLabel4.BringToFront()


                ' nplot records which indicator is now on screen.
                nplot = ti

                ' chartlabel runs only for entry 0 and 1.
                If entry < 2 Then
                    chartlabel(0)
                End If

                ToolStripProgressBar2.Value = 100
                ToolStripProgressBar2.Visible = False
                ToolStripStatusLabel2.Text = "Last update " & Now.ToLocalTime

                Call showstrip(2)
                XyChartNETCtl.Focus()
                Timer5.Enabled = True
                ' The simulation worker starts only for Franklin with simulate true, entry below 2
                ' and the worker idle; in every other case cancelsimulation is set instead. And is
                ' not short-circuiting, so all four conditions are evaluated.
                If BackgroundWorker2.IsBusy = False And entry < 2 And ti = 2 And simulate = True Then
                    BackgroundWorker2.RunWorkerAsync()
                Else
                    TradingSimulator.cancelsimulation = True
                End If
            Else
                XyChartNETCtl.BringToFront()
                intra = 0
                Timer5.Enabled = False
                ToolStripProgressBar2.Value = 0
                ToolStripProgressBar2.Visible = False
                HScrollBar1.Visible = True
                MsgBox("Unable to plot intraday charts. Check if this stock is present in the real-time data directory.", MsgBoxStyle.Information)
            End If

        Catch ex As Exception
            ' Any exception in the steps above lands here. Intraday mode and Timer5 are switched
            ' off, the progress bar is hidden and the chart control is disabled until the next
            ' call sets Enabled again near its start.
            intra = 0
            Timer5.Enabled = False
            MsgBox("Error downloading intraday quotes")
            ToolStripProgressBar2.Value = 0
            ToolStripProgressBar2.Visible = False
            XyChartNETCtl.Enabled = False
        End Try

    End Function

End Class
