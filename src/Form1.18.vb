' Draws an intraday chart on XyChartNETCtl for the current symbol. The upper pane shows the closes
' of the newest trading day and two simple moving averages; the lower pane shows one indicator
' chosen by ti. Quotes come from ichart, either freshly downloaded or, with mouse = 1, reused as
' loaded along with the indicator series from the previous pass. Settings.xml supplies the average
' periods, pane height and display switches, with fixed defaults as a fallback. Intervals of 10 or
' more, and data with too little history, are passed to plotlive instead. The result is written to
' the shared DataArray and to form-level fields (intra, nodintra, hiloc, nplot) that persist after
' the call.
Imports MetaLib
Imports System.IO
Imports System.Timers
Imports System.Drawing.Bitmap
Imports System.Collections
Imports System.Data.OleDb
Imports System.Security.Permissions
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient
Imports System.Math
Imports System.DirectoryServices
Imports System.Xml
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' ti picks the lower-pane indicator (1 to 9). nmin is how many kept samples to skip before the
    ''' visible X range starts. mouse = 1 reuses loaded data instead of downloading. entry = 1 sets
    ''' a default window of the last 100 samples, and entry of 2 or more suppresses chartlabel and
    ''' the simulation run.
    ''' </summary>
    Function plotintraday(ByVal ti As Integer, Optional ByVal nmin As Integer = 0, Optional ByVal mouse As Integer = 0, Optional ByVal entry As Integer = 0)
        Dim nn As Integer
        Dim yy, zz As Object
        Dim nsl As Object
        Dim cc As Integer
        Dim dat As Object
        Dim be As Integer = 0
        Dim datetext, timetext As String
        Dim sampletime As Date
        Dim ss As Integer = 0
        Dim ee As Integer = 0
        Dim cn As Integer = 0

        Dim clslst As New ArrayList
        Dim datelst1 As New ArrayList
        Dim timelst1 As New ArrayList

        Try
            news = 0
            ' All five timers and the split timer are stopped while the chart is rebuilt. After a
            ' successful plot only Timer5 is turned back on, and the failure paths leave it off.
            Timer1.Enabled = False
            Timer2.Enabled = False
            Timer3.Enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False
            splitTimeroff()
            SplitContainer1.SendToBack()
            ' The progress bar steps through 10, 20, 40, 60, 70 and 100 as the stages complete,
            ' and is hidden when plotting ends or fails.
            ToolStripProgressBar2.Minimum = 0
            ToolStripProgressBar2.Maximum = 100
            ToolStripProgressBar2.Value = 0
            ToolStripProgressBar2.Visible = True
            ToolStripProgressBar2.Value = 10
            XyChartNETCtl.Enabled = True
            LinkLabel5.Visible = True
            LinkLabel5.BringToFront()
            clslst.Clear()
            datelst1.Clear()
            timelst1.Clear()

            ' The period menu items are relabelled with minute intervals for the intraday view,
            ' and the last item switches back to end-of-day.
            ToolStripMenuItem2.Text = "1 minute"
            MonthToolStripMenuItem1.Text = "2 minute"
            MonthsToolStripMenuItem2.Text = "5 minute"
            MonthsToolStripMenuItem3.Text = "10 minute"
            YearToolStripMenuItem1.Text = "15 minute"
            YearsToolStripMenuItem1.Text = "End-of-Day"

            ' With mouse = 0 the quotes are fetched again, unless the interval is 10 or more, in
            ' which case plotlive draws instead. With mouse = 1 the status is forced to 200, so
            ' the existing ichart lists and indicator series are replotted as they are.
            If mouse = 0 Then
                If timeinterval >= 10 Then
                    plotlive()
                    Exit Function
                Else
                    dat = ichart.intraday(currentsymbol, timeinterval)

                End If
            ElseIf mouse = 1 Then
                dat = 200
            End If
            ToolStripProgressBar2.Value = 20

            ' Only a status of 200 leads to plotting; any other value falls through to the message
            ' box at the end of this If.
            If dat = 200 Then
                nodintra = nmin
                ' intra = 1 marks intraday mode; both failure paths reset it to 0.
                intra = 1
                Dim sma1 As Object = 5
                Dim sma2 As Object = 10
                Dim hi, vc, sm As Object
                ' Exactly one realcharts node is required. Zero or several nodes, a missing file,
                ' or a missing child element (its InnerText read throws) all give the same
                ' defaults: periods 5 and 10, a 70 percent price pane, visible averages and
                ' simulation on.
                Try
                    _xmlDocument.Load("settings.xml")
                    Dim n0 As XmlNodeList = _xmlDocument.SelectNodes("settings/YAHOO/realcharts")
                    Dim c As Integer = n0.Count
                    If c = 1 Then
                        Dim n2 As XmlNode = n0.Item(0)

                        ' smalist is emptied before the two createall calls. GetAverage further
                        ' down reads the first series at offset 0 and the second at offset
                        ' ichart.countlist(0).
                        MovingAverage2.smalist.Clear()
                        sma1 = n2.Item("sma1").InnerText
                        sma2 = n2.Item("sma2").InnerText
                        hi = n2.Item("height").InnerText
                        vc = n2.Item("visible").InnerText
                        sm = n2.Item("simulate").InnerText

                        MovingAverage2.createall(sma1)
                        MovingAverage2.createall(sma2)
                    Else

                        MovingAverage2.smalist.Clear()
                        sma1 = 5
                        sma2 = 10
                        hi = 70
                        vc = True
                        sm = True
                        MovingAverage2.createall(sma1)
                        MovingAverage2.createall(sma2)
                    End If
                Catch ex As Exception

                    MovingAverage2.smalist.Clear()
                    sma1 = 5
                    sma2 = 10
                    hi = 70
                    vc = True
                    sm = True
                    MovingAverage2.createall(sma1)
                    MovingAverage2.createall(sma2)
                End Try
                ' HScrollBar1 is placed relative to the pane split. Example: a chart height of 500
                ' and hi = 70 give 500 * 0.7 + (10 + (50 - 70)) = 340.
                hiloc = hi
                HScrollBar1.Top = XyChartNETCtl.Height * (hiloc / 100) + (10 + (50 - hiloc))

                ' Indicator series are recomputed only on a fresh download. With mouse = 1 the
                ' series from the previous pass are read unchanged, so they must still match the
                ' ichart lists. intradata is cleared only here, yet the walk below appends the
                ' kept closes to it on every call.
                If mouse = 0 Then
                    intradata.Clear()
                    MovingAverage.Ema12Values.Clear()
                    MovingAverage.create(12)
                    MovingAverage.create(26)
                    TradingSimulator.create(50, 25, 5)
                    MacdIndicator.create()
                    ToolStripProgressBar2.Value = 40
                    stochastic.create(30, 16)
                    RsiCalculator.create(14)
                    aroon.create(25)

                    MoneyFlowIndex.create(14)
                    RocCalculator.create(12)
                    chaikin.create(21)
                End If
                ' The last entry of ichart's lists is taken as the newest sample, and its day
                ' fixes DateToCheck.
                Dim datelast As Date = ichart.datelst(ichart.countlist(0) - 1)
                Dim DateToCheck As Double = datelast.ToOADate
                yy = ichart.countlist(0) - 1
                zz = ichart.countlist(0) - 1
                Dim dtc As Date
                ' Walks back from the newest sample while it has the newest date and a later time
                ' than the sample before it (or that sample is of an earlier day), so only the final
                ' run of today's samples is kept, newest first. After a break, yy points back to the
                ' oldest kept sample.
                While yy > 0
                    dtc = ichart.datelst(yy)
                    Dim tlc = ichart.timelst(yy)

                    If dtc.ToOADate = DateToCheck And (tlc > ichart.timelst(yy - 1) Or ichart.datelst(yy - 1) <> ichart.datelst(yy)) Then
                        clslst.Add(ichart.closelst(yy))
                        datelst1.Add(ichart.datelst(yy))
                        timelst1.Add(ichart.timelst(yy))
                        intradata.Add(ichart.closelst(yy))
                        yy = yy - 1
                    Else
                        yy = yy + 1
                        Exit While
                    End If
                End While
                ' When the walk stops on a break, nsl equals the number of samples ichart holds,
                ' countlist(0); when it runs down to index 0, nsl is one less. Fewer than 80
                ' counts as too little history, so the lists are cleared and plotlive draws
                ' instead.
                nsl = yy + clslst.Count
                If nsl < 80 Then
                    ichart.clear()
                    intradata.Clear()
                    plotlive()
                    Exit Function
                End If
                ' cc counts the leading kept samples whose overall index is below 80; they are
                ' plotted with their close only. Example: yy = 30 gives cc = 50, so kept samples 0
                ' to 49 (overall 30 to 79) get no averages or indicator. When yy is 76 or more, cc
                ' stays 0. A small nmin (under 25) is raised to cc so the X range starts after
                ' these rows.
                cc = 0
                If yy < 76 And nsl >= 80 Then
                    cc = 80 - yy
                    If nodintra < 25 Then nodintra = cc
                End If
                ' entry = 1 narrows the window to the last 100 samples when more than 150 were
                ' kept. Example: 200 kept samples give nodintra = 100.
                If entry = 1 Then
                    If clslst.Count - 100 > 50 Then nodintra = clslst.Count - 100
                End If
                ' An offset past the end is pulled back to the last sample. If that leaves fewer
                ' than two samples from the offset on, the progress bar is hidden and nothing is
                ' drawn.
                If nodintra > clslst.Count Then nodintra = clslst.Count - 1
                If clslst.Count - nodintra - 1 <= 0 Then
                    ToolStripProgressBar2.Value = 0
                    ToolStripProgressBar2.Visible = False
                    Exit Function
                End If

                ' For Franklin (2), MACD (6) and ROC (8), the indicator value of each kept sample
                ' from cc on is gathered at overall index ix + yy. Their range later fixes the
                ' lower pane's scale.
                Dim ix As Integer = cc
                Dim franklinlst As New ArrayList
                Dim macdlst As New ArrayList
                Dim roclst As New ArrayList
                Dim uselist As New ArrayList
                While ix < clslst.Count
                    If ti = 2 Then
                        franklinlst.Add(TradingSimulator.franklin(ix + yy))
                    ElseIf ti = 6 Then
                        macdlst.Add(MacdIndicator.macddata(ix + yy))
                    ElseIf ti = 8 Then
                        roclst.Add(RocCalculator.rocdata(ix + yy))
                    End If
                    ix = ix + 1
                End While
                ' With a 1-minute interval only values from the window start are used for the
                ' range, because list position nodintra - cc matches kept sample nodintra.
                ' Example: 200 kept, cc = 0 and nodintra = 100 give GetRange(100, 100). If
                ' nodintra is below cc the start index is negative, GetRange throws, and the catch
                ' falls back to the whole list. Other intervals use the whole list directly.
                Try
                    If timeinterval = 1 Then
                        If ti = 2 Then
                            uselist.AddRange(franklinlst.GetRange(nodintra - cc, clslst.Count - nodintra))
                        ElseIf ti = 6 Then
                            uselist.AddRange(macdlst.GetRange(nodintra - cc, clslst.Count - nodintra))
                        ElseIf ti = 8 Then
                            uselist.AddRange(roclst.GetRange(nodintra - cc, clslst.Count - nodintra))
                        End If

                    Else
                        If ti = 2 Then
                            uselist.AddRange(franklinlst)
                        ElseIf ti = 6 Then
                            uselist.AddRange(macdlst)
                        ElseIf ti = 8 Then
                            uselist.AddRange(roclst)
                        End If

                    End If
                Catch ex As Exception
                    If ti = 2 Then
                        uselist.AddRange(franklinlst)
                    ElseIf ti = 6 Then
                        uselist.AddRange(macdlst)
                    ElseIf ti = 8 Then
                        uselist.AddRange(roclst)
                    End If
                End Try
                ' Sorting puts the minimum first and the maximum last, which is all the scale code
                ' reads from uselist and clslst. After this clslst is no longer in time order, so
                ' the plotted closes are read from ichart.closelst. The date and time lists were
                ' filled newest first and are reversed to run oldest first, the order in which
                ' rows are written.
                uselist.Sort()
                datelst1.Reverse()
                timelst1.Reverse()
                clslst.Sort()
                ToolStripStatusLabel2.Text = ""
                ToolStripProgressBar2.Value = 60
                plotsetup()
                Label3.Visible = False
                ' Five profiles share one time axis. Two stacked Y panes split the height: hi
                ' percent for prices and the rest for the indicator.
                With XyChartNETCtl

                    .NumProfiles = 5
                    .NumXScales = 1  'x axis scale
                    .NumYScales = 2  'y axis scales
                    .Title.Label = currentname
                    .YStacking = True
                    .NumYStacks = 2  ' the y should be stacked in two
                    .YStack(0).HeightPercentage = hi
                    .YStack(1).HeightPercentage = 100 - hi

                    .YStack(0).NumYScales = 1
                    .YStack(1).NumYScales = 1
                    With .XAxis(0).Scale
                        .LabelColor = System.Drawing.Color.Black ' foreground color of the X scale labels
                        .TicksColor = System.Drawing.Color.Black ' Black fore color for the X ticks
                        .FormatStyle = XyChartNet.XYChartNETCtl.FormatStyles.fsDateTime ' X scale label format style
                        .DateTimeFormat = "h:mm"  ' Date time format Use format chars such as (hh:mm - dd/mm/yyyy)
                        .ScaleMode = XYChartNET.XYChartNETCtl.ScaleModes.smManual

                        ' lastdate is parsed by position, with the year at 0, the month at 5 and
                        ' the day at 8, so a yyyy-MM-dd style string with single-character
                        ' separators is required. ptime pads a five-digit time to six so hours,
                        ' minutes and seconds sit at fixed positions.
                        Dim lastdate As String = ichart.datelst(ichart.countlist(0) - 1)
                        Dim timelast As String = ichart.timelst(ichart.countlist(0) - 1)
                        Dim min2 As Object
                        ' Times are HMMSS or HHMMSS strings. Example: "102500" gives min2 = (10 -
                        ' 9) * 3600 + 25 * 60 = 5100.
                        If timelast.Length = 6 Then
                            min2 = (CDbl(timelast.Substring(0, 2)) - 9) * 3600 + CDbl(timelast.Substring(2, 2)) * 60
                        Else
                            min2 = (CDbl(timelast.Substring(0, 1)) - 9) * 3600 + CDbl(timelast.Substring(1, 2)) * 60
                        End If
                        Dim ptime As String = timelast.PadLeft(6, "0"c)
                        ' stdate turns the newest sample's date and time into a Unix timestamp,
                        ' which is converted back for the axis caption.
                        Dim stdate As Long = DateTimeToUnixTimestamp(New DateTime(CType(lastdate.Substring(0, 4), Integer), CType(lastdate.Substring(5, 2), Integer), CType(lastdate.Substring(8, 2), Integer), CType(ptime.Substring(0, 2), Integer), CType(ptime.Substring(2, 2), Integer), CType(ptime.Substring(4, 2), Integer)).ToString)

                        .Label = "Intraday" & " [" & UnixTimestampToDateTime(stdate) & "]"

                        ' With no offset the axis spans from 9:15 on the last day to 23700 seconds
                        ' later, i.e. 15:50. If the newest sample is more than 23700 seconds after
                        ' 9:00, the end moves to that time plus 1000 seconds. Example: a last
                        ' sample of "160000" gives min2 = 25200, so ma = 26200 and the axis ends
                        ' at 16:31:40.
                        If nodintra = 0 Then

                            Dim mi As Object = DateTimeToUnixTimestamp(New DateTime(CType(lastdate.Substring(0, 4), Integer), CType(lastdate.Substring(5, 2), Integer), CType(lastdate.Substring(8, 2), Integer), 9, 15, 0).ToString)
                            Dim ma As Object = 23700
                            If min2 > ma Then
                                ma = min2 + 1000
                            End If
                            .ScaleManualMin = UnixTimestampToDateTime(mi).ToOADate
                            .ScaleManualMax = UnixTimestampToDateTime(mi + ma).ToOADate

                        Else
                            ' With an offset the axis starts at the first shown sample, index
                            ' nodintra + yy, whose seconds are dropped. ts is its distance in
                            ' seconds from 9:15, and subtracting it keeps the right edge at 15:50,
                            ' or at the late-sample end. Example: "104500" gives ts = 3600 + 1800
                            ' = 5400 and ma = 18300, so the axis runs from 10:45 to 15:50. The
                            ' strings mi and mn are converted by late binding in the arithmetic
                            ' and by CType for the DateTime.
                            lastdate = ichart.datelst(nodintra + yy)
                            timelast = ichart.timelst(nodintra + yy)
                            Dim mi, mn, min0, ts As Object
                            If timelast.Length = 6 Then
                                min0 = CDbl(timelast.Substring(0, 2)) * 3600 + CDbl(timelast.Substring(2, 2)) * 30
                                mi = timelast.Substring(0, 2)
                                mn = timelast.Substring(2, 2)
                                ts = (mi - 9) * 3600 + (mn - 15) * 60
                            Else
                                min0 = CDbl(timelast.Substring(0, 1)) * 3600 + CDbl(timelast.Substring(1, 2)) * 30
                                mi = timelast.Substring(0, 1)
                                mn = timelast.Substring(1, 2)
                                ts = (mi - 9) * 3600 + (mn - 15) * 60
                            End If

                            Dim mina As Object = DateTimeToUnixTimestamp(New DateTime(CType(lastdate.Substring(0, 4), Integer), CType(lastdate.Substring(5, 2), Integer), CType(lastdate.Substring(8, 2), Integer), CType(mi, Integer), CType(mn, Integer), 0).ToString)
                            Dim ma As Object = 23700 - ts
                            If min2 > 23700 Then
                                ma = min2 + 1000 - ts
                            End If
                            .ScaleManualMin = UnixTimestampToDateTime(mina).ToOADate
                            .ScaleManualMax = UnixTimestampToDateTime(mina + ma).ToOADate
                        End If
                    End With
                    ' The price pane runs exactly from the lowest to the highest close of the kept
                    ' day, read from the sorted clslst.
                    With .YAxis(0).Scale
                        .Visible = True
                        .LabelVertical = "Closing Value"
                        .LabelColor = System.Drawing.Color.Black
                        .TicksColor = System.Drawing.Color.Black
                        .ScaleMode = XYChartNet.XYChartNETCtl.ScaleModes.smManual
                        .ScaleManualMax = clslst(clslst.Count - 1)
                        .ScaleManualMin = clslst(0)
                    End With
                    With .YAxis(1)
                        .Grid.LineOption = XYChartNet.XYChartNETCtl.LineOptions.loLine  'draw grid lines
                        .Grid.LineColor = System.Drawing.Color.Green

                        With .Scale
                            .Visible = True
                            .LabelColor = System.Drawing.Color.Black
                            .TicksColor = System.Drawing.Color.Black
                            ' The Franklin range gets 10 percent headroom above a positive maximum
                            ' and is stretched to include zero: a minimum above zero becomes -0.01
                            ' and a maximum below zero becomes 0.01, so the zero line in profile 4
                            ' stays in view. MACD and ROC add 10 percent of the largest value's
                            ' magnitude above it. Other indicators are auto-scaled, since uselist
                            ' is filled only for these three. An empty uselist throws here and
                            ' lands in the outer catch.
                            If ti = 2 Then
                                .ScaleMode = XYChartNet.XYChartNETCtl.ScaleModes.smManual
                                .ScaleManualMax = 1.1 * uselist(uselist.Count - 1)
                                .ScaleManualMin = uselist(0)
                                If uselist(0) > 0 Then
                                    .ScaleManualMin = -0.01
                                End If
                                If uselist(uselist.Count - 1) < 0 Then
                                    .ScaleManualMax = 0.01
                                End If
                            ElseIf ti = 6 Or ti = 8 Then
                                .ScaleMode = XYChartNet.XYChartNETCtl.ScaleModes.smManual
                                .ScaleManualMax = uselist(uselist.Count - 1) + 0.1 * Math.Abs(uselist(uselist.Count - 1))
                                .ScaleManualMin = uselist(0)
                            Else
                                .ScaleMode = XYChartNet.XYChartNETCtl.ScaleModes.smAuto
                            End If

                        End With
                    End With

                    ' Profiles 0 to 2 (the close and the two averages) use the price pane's Y
                    ' scale 0; profiles 3 and 4 use the indicator's Y scale 1.
                    With .Profile(0)
                        .XScale = 0 'belongs to the first x scale
                        .YScale = 0
                        .LineOption = XYChartNet.XYChartNETCtl.LineOptions.loLine
                        .LineWidth = XYChartNet.XYChartNETCtl.WidthOptions.W3
                        .LineStyle = XYChartNet.XYChartNETCtl.StyleOptions.Solid
                        .MarkerOption = XYChartNet.XYChartNETCtl.LineOptions.loNone
                        .LineColor = System.Drawing.Color.Blue
                    End With
                    With .Profile(1)
                        .XScale = 0 'belongs to the first x scale
                        .YScale = 0
                        .LineOption = XYChartNet.XYChartNETCtl.LineOptions.loLine
                        .LineWidth = XYChartNet.XYChartNETCtl.WidthOptions.W2
                        .LineStyle = XYChartNet.XYChartNETCtl.StyleOptions.Solid
                        .MarkerOption = XYChartNet.XYChartNETCtl.LineOptions.loNone
                        .LineColor = System.Drawing.Color.Green
                    End With
                    With .Profile(2)
                        .XScale = 0
                        .YScale = 0
                        .LineOption = XYChartNet.XYChartNETCtl.LineOptions.loLine
                        .LineWidth = XYChartNet.XYChartNETCtl.WidthOptions.W2
                        .LineStyle = XYChartNet.XYChartNETCtl.StyleOptions.Solid
                        .MarkerOption = XYChartNet.XYChartNETCtl.LineOptions.loNone
                        .LineColor = System.Drawing.Color.Red
                    End With

                    With .Profile(3)
                        .XScale = 0 'belongs to the X scale 0
                        .YScale = 1
                        .LineOption = XYChartNet.XYChartNETCtl.LineOptions.loLine
                        .LineWidth = XYChartNet.XYChartNETCtl.WidthOptions.W3
                        .LineStyle = XYChartNet.XYChartNETCtl.StyleOptions.Solid
                        .MarkerOption = XYChartNet.XYChartNETCtl.LineOptions.loNone
                        .LineColor = System.Drawing.Color.Blue
                    End With
                    With .Profile(4)
                        .XScale = 0 'belongs to the X scale 0
                        .YScale = 1
                        .LineOption = XYChartNet.XYChartNETCtl.LineOptions.loLine
                        .LineWidth = XYChartNet.XYChartNETCtl.WidthOptions.W2
                        .LineStyle = XYChartNet.XYChartNETCtl.StyleOptions.Solid
                        .MarkerOption = XYChartNet.XYChartNETCtl.LineOptions.loNone
                        .LineColor = System.Drawing.Color.Red
                    End With

                    ' The average labels are set only when the visible setting is true; their data
                    ' columns are filled under the same condition.
                    .Profile(0).Label = "close value    "
                    If vc = True Then
                        .Profile(1).Label = "SMA(" & sma1 & ")"
                        .Profile(2).Label = "SMA(" & sma2 & ")"
                    End If
                End With

                GroupBox1.Visible = False
                With XyChartNETCtl
                    ' Every profile gets one sample per kept row. NumProfiles drops to 4 for
                    ' single-line indicators. DataArray is sized with rows 0 to NumSamples and two
                    ' columns per profile, so column 2p holds the time and column 2p + 1 the value
                    ' of profile p. For a ti outside 1 to 9 it is not resized here.
                    zz = clslst.Count
                    .Profile(0).NumSamples = zz
                    .Profile(1).NumSamples = zz
                    .Profile(2).NumSamples = zz
                    .Profile(3).NumSamples = zz
                    .Profile(4).NumSamples = zz
                    If ti = 1 Then
                        .NumProfiles = 5
                        ReDim DataArray(0 To .Profile(1).NumSamples, 0 To (2 * .NumProfiles) - 1)
                        .YAxis(1).Scale.LabelVertical = "WMA-EMA"
                        .Profile(3).Label = "WMA(50)"
                        .Profile(4).Label = "WMAEMA(25)"
                    ElseIf ti = 2 Then
                        .NumProfiles = 5
                        ReDim DataArray(0 To .Profile(1).NumSamples, 0 To (2 * .NumProfiles) - 1)
                        .YAxis(1).Scale.LabelVertical = "Franklin Oscillator"
                        .Profile(3).Label = "Franklin"
                        .Profile(4).Label = "Zero line"
                        ' The simulation controls appear only for Franklin with simulate on. This
                        ' is part of the condition that starts BackgroundWorker2 at the end.
                        If sm = True Then
                            GroupBox1.Visible = True
                            GroupBox1.BringToFront()
                        End If
                    ElseIf ti = 3 Then
                        .NumProfiles = 5
                        ReDim DataArray(0 To .Profile(1).NumSamples, 0 To (2 * .NumProfiles) - 1)
                        .YAxis(1).Scale.LabelVertical = "Stochastic"
                        .Profile(3).Label = "%K(14)"
                        .Profile(4).Label = "%S(3)"

                    ElseIf ti = 4 Then
                        .NumProfiles = 4
                        ReDim DataArray(0 To .Profile(1).NumSamples, 0 To (2 * .NumProfiles) - 1)
                        .YAxis(1).Scale.LabelVertical = "RSI"
                        .Profile(3).Label = "RSI(14)"

                    ElseIf ti = 5 Then
                        .NumProfiles = 4
                        ReDim DataArray(0 To .Profile(1).NumSamples, 0 To (2 * .NumProfiles) - 1)
                        .YAxis(1).Scale.LabelVertical = "Aroon Oscillator"
                        .Profile(3).Label = "Aroon(25)"

                    ElseIf ti = 6 Then
                        .NumProfiles = 5
                        ReDim DataArray(0 To .Profile(1).NumSamples, 0 To (2 * .NumProfiles) - 1)
                        .YAxis(1).Scale.LabelVertical = "MACD"
                        .Profile(3).Label = "MACD(12,26)"
                        .Profile(4).Label = "EMA(9)"
                    ElseIf ti = 7 Then
                        .NumProfiles = 4
                        ReDim DataArray(0 To .Profile(1).NumSamples, 0 To (2 * .NumProfiles) - 1)
                        .YAxis(1).Scale.LabelVertical = "Money Flow Index"
                        .Profile(3).Label = "MFI(14)"
                    ElseIf ti = 8 Then
                        .NumProfiles = 4
                        ReDim DataArray(0 To .Profile(1).NumSamples, 0 To (2 * .NumProfiles) - 1)
                        .YAxis(1).Scale.LabelVertical = "Price Rate of Change (ROC)"
                        .Profile(3).Label = "ROC(12)"
                    ElseIf ti = 9 Then
                        .NumProfiles = 4
                        ReDim DataArray(0 To .Profile(1).NumSamples, 0 To (2 * .NumProfiles) - 1)
                        .YAxis(1).Scale.LabelVertical = "Chaikin Money Flow (CMF)"
                        .Profile(3).Label = "CMF(21)"
                    End If
                End With
                ToolStripProgressBar2.Value = 70
                ' nn is the output row and be the kept-sample position; both start at 0 and
                ' advance together. The first cc rows carry the time and the close, with 1.79E+308
                ' in every average and indicator value column. That is the same value the checks
                ' in the next loop treat as missing data.
                While (be < cc)
                    datetext = datelst1(be)
                    timetext = timelst1(be)
                    ' Time strings are normalised to HH:MM:SS and appended to the date text after
                    ' a space, then parsed in the current culture. Example: "93000" becomes
                    ' "093000", then "09:30:00", then " 09:30:00".
                    If timetext.Length = 5 Then
                        timetext = timetext.Insert(0, "0")
                    End If
                    timetext = timetext.Insert(2, ":")
                    timetext = timetext.Insert(5, ":")
                    timetext = timetext.Insert(0, " ")
                    sampletime = CType(datetext & timetext, DateTime)
                    dat = sampletime.ToOADate
                    DataArray(nn, 0) = dat

                    DataArray(nn, 1) = ichart.closelst(be + yy)
                    DataArray(nn, 2) = dat
                    DataArray(nn, 3) = 1.79E+308
                    DataArray(nn, 4) = dat
                    DataArray(nn, 5) = 1.79E+308
                    If ti = 1 Then
                        DataArray(nn, 6) = dat

                        DataArray(nn, 7) = 1.79E+308
                        DataArray(nn, 8) = dat
                        DataArray(nn, 9) = 1.79E+308
                    ElseIf ti = 2 Then
                        DataArray(nn, 6) = dat

                        DataArray(nn, 7) = 1.79E+308
                        DataArray(nn, 8) = dat
                        DataArray(nn, 9) = 1.79E+308
                    ElseIf ti = 3 Then
                        DataArray(nn, 6) = dat

                        DataArray(nn, 7) = 1.79E+308
                        DataArray(nn, 8) = dat
                        DataArray(nn, 9) = 1.79E+308
                    ElseIf ti = 4 Then
                        DataArray(nn, 6) = dat

                        DataArray(nn, 7) = 1.79E+308
                    ElseIf ti = 5 Then
                        DataArray(nn, 6) = dat

                        DataArray(nn, 7) = 1.79E+308
                    ElseIf ti = 6 Then
                        DataArray(nn, 6) = dat

                        DataArray(nn, 7) = 1.79E+308
                        DataArray(nn, 8) = dat
                        DataArray(nn, 9) = 1.79E+308
                    ElseIf ti = 7 Then
                        DataArray(nn, 6) = dat

                        DataArray(nn, 7) = 1.79E+308
                    ElseIf ti = 8 Then
                        DataArray(nn, 6) = dat

                        DataArray(nn, 7) = 1.79E+308
                    ElseIf ti = 9 Then
                        DataArray(nn, 6) = dat

                        DataArray(nn, 7) = 1.79E+308
                    End If
                    be = be + 1
                    nn = nn + 1

                End While
                ' The remaining rows get the averages and the indicator values at overall index be
                ' + yy. When visible is false the average columns keep whatever ReDim left in
                ' them. For Franklin the second line is a constant zero. nodintra never trims
                ' these rows; it only moves the X minimum and the indicator range, so earlier rows
                ' lie left of the visible window.
                While (be < clslst.Count)
                    datetext = datelst1(be)
                    timetext = timelst1(be)
                    If timetext.Length = 5 Then
                        timetext = timetext.Insert(0, "0")
                    End If
                    timetext = timetext.Insert(2, ":")
                    timetext = timetext.Insert(5, ":")
                    timetext = timetext.Insert(0, " ")
                    sampletime = CType(datetext & timetext, DateTime)
                    dat = sampletime.ToOADate
                    DataArray(nn, 0) = dat


                    DataArray(nn, 1) = ichart.closelst(be + yy)
                    If vc = True Then
                        DataArray(nn, 2) = dat
                        DataArray(nn, 3) = MovingAverage2.GetAverage(0, be + yy)
                        DataArray(nn, 4) = dat
                        DataArray(nn, 5) = MovingAverage2.GetAverage(ichart.countlist(0), be + yy)
                    End If
                    If ti = 1 Then
                        DataArray(nn, 6) = dat
                        DataArray(nn, 7) = TradingSimulator.wmadata(be + yy)
                        DataArray(nn, 8) = dat
                        DataArray(nn, 9) = TradingSimulator.wmaemadata(be + yy)
                        ' A 1.79E+308 value at be + emax in the chosen series sets ss, which later
                        ' shows the missing-data note.
                        If TradingSimulator.wmadata(be + emax) = 1.79E+308 Then
                            ss = ti
                        End If

                    ElseIf ti = 2 Then
                        DataArray(nn, 6) = dat
                        DataArray(nn, 7) = TradingSimulator.franklin(be + yy)
                        DataArray(nn, 8) = dat
                        DataArray(nn, 9) = 0
                        If TradingSimulator.franklin(be + emax) = 1.79E+308 Then
                            ss = ti
                        End If
                    ElseIf ti = 3 Then
                        DataArray(nn, 6) = dat
                        DataArray(nn, 7) = stochastic.fastdata(be + yy)
                        DataArray(nn, 8) = dat
                        DataArray(nn, 9) = stochastic.slowdata(be + yy)
                        If stochastic.fastdata(be + emax) = 1.79E+308 Then
                            ss = ti
                        End If
                    ElseIf ti = 4 Then
                        DataArray(nn, 6) = dat
                        DataArray(nn, 7) = RsiCalculator.rsidata(be + yy)
                        If RsiCalculator.rsidata(be + emax) = 1.79E+308 Then
                            ss = ti
                        End If
                    ElseIf ti = 5 Then
                        DataArray(nn, 6) = dat
                        DataArray(nn, 7) = aroon.oscillator(be + yy)
                        If aroon.oscillator(be + emax) = 1.79E+308 Then
                            ss = ti
                        End If
                    ElseIf ti = 6 Then
                        DataArray(nn, 6) = dat
                        DataArray(nn, 7) = MacdIndicator.macddata(be + yy)
                        DataArray(nn, 8) = dat
                        DataArray(nn, 9) = MacdIndicator.signaldata(be + yy)
                        If MacdIndicator.macddata(be + emax) = 1.79E+308 Then
                            ss = ti
                        End If
                    ElseIf ti = 7 Then
                        DataArray(nn, 6) = dat
                        DataArray(nn, 7) = MoneyFlowIndex.mfidata(be + yy)
                        If MoneyFlowIndex.mfidata(be + emax) = 1.79E+308 Then
                            ss = ti
                        End If
                    ElseIf ti = 8 Then
                        DataArray(nn, 6) = dat
                        DataArray(nn, 7) = RocCalculator.rocdata(be + yy)
                        If RocCalculator.rocdata(be + emax) = 1.79E+308 Then
                            ss = ti
                        End If
                    ElseIf ti = 9 Then
                        DataArray(nn, 6) = dat
                        DataArray(nn, 7) = chaikin.GetMoneyFlowValue(be + yy)
                        If chaikin.GetMoneyFlowValue(be + emax) = 1.79E+308 Then
                            ss = ti
                        End If
                    End If
                    be = be + 1
                    nn = nn + 1
                End While

                Dim fs As Integer
                ' The label font scales with the form's share of the screen width, with a floor of
                ' 1. Example: a 960-pixel form on a 1920-pixel screen gives Int(14 * 0.5) = 7.
                fs = Math.Max(1, Int(14 * (Me.Width / Screen.PrimaryScreen.Bounds.Width)))
                Dim fx As New Font("Microsoft Sans Serif", fs, FontStyle.Bold)
                ' The missing-data note sits three quarters of the way down the chart. The
                ' not-enough-data check runs after it and reuses the same label at mid-height, so
                ' that note wins when both apply.
                If ss > 0 Then
                    Label3.Top = XyChartNETCtl.Top + XyChartNETCtl.Height * 0.75
                    Label3.Text = "Some data for this chart is missing"
                    Label3.Font = fx
                    Label3.Visible = True
                    Label3.BringToFront()
                End If
                If clslst.Count < 2 Then
                    Label3.Top = XyChartNETCtl.Top + XyChartNETCtl.Height / 2
                    Label3.Text = "Not enough data to plot this chart"
                    Label3.Font = fx
                    Label3.Visible = True
                    Label3.BringToFront()
                End If
                ' DataArray is handed to the chart only after every row has been written.
                XyChartNETCtl.ChartData = DataArray
                XyChartNETCtl.Refresh()
                Dim fd As New Font("Microsoft Sans Serif", 8, FontStyle.Bold)
                LinkLabel1.Visible = True
                LinkLabel2.Visible = True
                LinkLabel3.Visible = True
                LinkLabel3.Top = ListBox2.Top - 85
                LinkLabel4.Visible = True
                LinkLabel1.Font = fd
                LinkLabel1.Text = "Endofday charts"
                LinkLabel1.BringToFront()
                LinkLabel2.BringToFront()
                LinkLabel3.BringToFront()
                LinkLabel4.BringToFront()
                ' nplot records which indicator is now on screen; chartlabel runs only for entry 0
                ' or 1.
                nplot = ti
                If entry < 2 Then
                    chartlabel(0)
                End If
                ToolStripProgressBar2.Value = 100
                ToolStripProgressBar2.Visible = False
                ToolStripStatusLabel2.Text = "Last update " & Now.ToLocalTime
                showstrip(2)
                XyChartNETCtl.Enabled = True
                XyChartNETCtl.Focus()

                ' Timer5 is the only timer restarted. The Franklin simulation starts in
                ' BackgroundWorker2 only when the worker is idle, entry is below 2, ti is 2 and
                ' simulate is on; in every other case TradingSimulator.cancelsimulation is set.
                Timer5.Enabled = True
                If BackgroundWorker2.IsBusy = False And entry < 2 And ti = 2 And sm = True Then
                    BackgroundWorker2.RunWorkerAsync()
                Else
                    TradingSimulator.cancelsimulation = True

                End If

            Else
                ' A status other than 200 clears intra and stops Timer5 but leaves the chart
                ' control enabled.
                intra = 0
                Timer5.Enabled = False
                ToolStripProgressBar2.Value = 0
                ToolStripProgressBar2.Visible = False
                MsgBox("Unable to plot intraday charts. Please check the stock symbol and internet connection and try again.", MsgBoxStyle.Information)
                XyChartNETCtl.Enabled = True
            End If
        Catch ex As Exception
            ' Any exception in the steps above ends here, including an empty indicator range or an
            ' unparseable date. intra is cleared and Timer5 stopped, and unlike the status
            ' failure, the chart control is disabled.
            intra = 0
            Timer5.Enabled = False
            MsgBox("Error downloading intraday quotes. Please try again.", MsgBoxStyle.OkOnly)
            ToolStripProgressBar2.Value = 0
            ToolStripProgressBar2.Visible = False
            XyChartNETCtl.Enabled = False

            Exit Function
        End Try

    End Function
End Class
