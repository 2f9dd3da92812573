' Lets the user find a security in the stock list and draws an intraday chart of the latest
' trading day for the current symbol. The search handler compares typed text, or a security picked
' in a MetaStock directory browser, against stockname and selects the matching position in
' ListBox1. Pressing Enter in the text box runs the same search. plotlive reads every price record
' of currentsymbol from realdir, keeps the records of the newest date, and feeds their times,
' closes and volumes into XyChartNETCtl as two stacked profiles. It shares form state such as
' intra, intradata, DataArray and the timers with the rest of Form4, setting intra to 2 and
' enabling Timer5 once the chart is drawn.
Imports XYChartNet
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports TradingTools
Imports System.Security
Imports System.Data.OleDb
Imports System.IO
Imports System.Math
Imports System.Management
Imports System.Runtime.InteropServices.Marshal
Imports Metalib
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json

Partial Public Class Form4
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Two passes over stockname: first an exact match on the typed text, then, if none, a match on
    ''' the Name of the security chosen in the browser. The loop counter is used directly as the
    ''' ListBox1 index, so the search relies on stockname and ListBox1 holding entries in the same
    ''' order. Any exception is caught and ignored, leaving the selection unchanged.
    ''' </summary>
    Private Sub ToolStripButton22_Click(sender As Object, e As EventArgs) Handles ToolStripButton22.Click
        Dim found As Integer = 0
        Dim secIndex, occurance
        Dim secfound As Integer = 0
        Dim u As Integer = 0
        Dim h As Integer = 0
        Try
            For Each item As Object In stockname
                If Equals(ToolStripTextBox1.Text, item) Then
                    occurance = u
                    found = 1
                    Exit For
                End If
                u += 1
            Next
            If found = 1 Then
                ToolStripTextBox1.Text = ""
                ListBox1.SelectedIndex = occurance
            Else
                Dim secfind As TradingTools.Security
                ' The browser opens on realdir only while intra is 1. Any other value, including
                ' the 2 that plotlive sets, browses eoddir.
                If intra = 1 Then
                    secfind = _metaLib.ShowMetaStockDirectoryBrowser("Search Metastock Files", realdir)
                Else
                    secfind = _metaLib.ShowMetaStockDirectoryBrowser("Search Metastock Files", eoddir)
                End If
                ' When the browser returns Nothing the handler ends without searching or showing a
                ' message.
                If secfind IsNot Nothing Then
                    For Each item As Object In stockname
                        If Equals(secfind.Name, item) Then
                            secIndex = h
                            secfound = 1
                            Exit For
                        End If
                        h += 1
                    Next
                    If secfound = 1 Then
                        ToolStripTextBox1.Text = ""
                        ListBox1.SelectedIndex = secIndex
                    Else
                        MsgBox("This security is not found in this stocklist", MsgBoxStyle.Information)
                    End If
                End If
            End If


        Catch ex As Exception
        End Try
    End Sub

    Private Sub ToolStripTextBox1_GotFocus(sender As Object, e As EventArgs) Handles ToolStripTextBox1.GotFocus
        ' Clearing the text on every focus means each search starts from an empty box, and the
        ' black fore color applies to whatever is typed next.
        ToolStripTextBox1.ForeColor = Color.Black
        ToolStripTextBox1.Text = Nothing
    End Sub


    Private Sub ToolStripTextBox1_KeyDown(sender As Object, e As KeyEventArgs) Handles ToolStripTextBox1.KeyDown
        ' Enter reuses the button handler, passing the key event as its arguments. Other keys
        ' leave normal typing untouched.
        If e.KeyCode = Keys.Enter Then
            ToolStripButton22_Click(Me, e)
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Needs realdir and currentsymbol set beforehand. Reading happens outside the Try, so a symbol
    ''' that cannot be opened is reported with MetaLib's LastError and the function returns before
    ''' any chart or timer state changes.
    ''' </summary>
    Public Function plotlive()


        Dim m As New TradingTools.MetaLib
        Dim mydate As New ArrayList
        Dim mytime As New ArrayList
        Dim mylast As New ArrayList
        Dim mylast1 As New ArrayList
        Dim myvol As New ArrayList

        m.OpenDirectory(realdir, IO.FileAccess.ReadWrite)

        If Not m.OpenSecuritySymbol(currentsymbol) Then
            m.CloseDirectory()
            MsgBox(m.LastError.Message)
            Exit Function
        End If

        While m.PriceRecordsLeft > 0
            Dim pr As PriceRecord = m.ReadPriceRecord()
            ' MLDateInt is sliced as an eight digit yyyymmdd value and rewritten as yyyy-mm-dd
            ' text. That text later converts to Date and is cut again at offsets 0, 5 and 8.
            Dim f0 As String = pr.Date.MLDateInt
            Dim f1 As String() = {f0.Substring(0, 4), f0.Substring(4, 2), f0.Substring(6, 2)}
            Dim f2 = Join(f1, "-")
            mydate.Add(f2)

            ' Time is kept as text in hhmmss or hmmss form. Its length, 6 or 5, decides how it is
            ' sliced when the axis and samples are built.
            mytime.Add(pr.Time)

            mylast.Add(pr.Close)

            myvol.Add(pr.Volume)

        End While

        m.CloseDirectory()
        ' If the symbol has no price records there is nothing to plot, so the function returns
        ' before the last-date lookup.
        intradata.Clear()
        If mydate.Count = 0 Then
            ToolStripProgressBar2.Visible = False
            MsgBox("Not enough data to plot this chart")
            Exit Function
        End If

        ''find last date
        Dim lastdate As Date = mydate.Item(mydate.Count - 1)
        ' Comparing OADate values lets every record dated on the last day pass the >= test in the
        ' walk below.
        Dim msd = lastdate.ToOADate
        Dim i As Integer = mydate.Count - 1

        ' Walks back from the newest record while the date still matches the last trading day, so
        ' mylast1 and intradata receive that day's closes newest first. Index 0 is tested by the
        ' check below, which adds it to both lists when it is from the last day.
        Do While i > 0
            If CType(mydate.Item(i), Date).ToOADate >= msd Then
                mylast1.Add(mylast.Item(i))
                intradata.Add(mylast.Item(i))
            Else
                Exit Do
            End If
            i -= 1
        Loop
        If i = 0 AndAlso CType(mydate.Item(i), Date).ToOADate >= msd Then
            mylast1.Add(mylast.Item(i))
            intradata.Add(mylast.Item(i))
        Else
            i += 1
        End If
        ' Ascending order makes item 0 the day's low and the last item its high, which become the
        ' close axis limits. With a single record both limits take that one close.
        mylast1.Sort()


        ' Plotting starts at index i, the first record of the last day. Example: 10 records with the
        ' last day at indexes 7 to 9 stop the walk at i = 6, which moves i to 7, giving 10 - 7 = 3
        ' samples.
        Dim count As Integer = i
        Dim j As Integer = 0
        Dim k As Integer = 0
        Dim l As Integer = 0
        Dim n As Integer = 0


        Try

            ' Form state changes before drawing: intra becomes 2, news 0, and all timers are
            ' switched off until Timer5 is restarted at the end.
            intra = 2
            news = 0
            SplitContainer1.SendToBack()


            ToolStripProgressBar2.Minimum = 0
            ToolStripProgressBar2.Maximum = 100
            ToolStripProgressBar2.Value = 0
            ToolStripProgressBar2.Visible = True

            ToolStripProgressBar2.Value = 20
            ToolStripStatusLabel2.Text = ""
            ToolStripProgressBar2.Value = 50

            Call plotsetup()


            Timer1.Enabled = False
            Timer2.Enabled = False
            Timer3.Enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False

            Call splitTimeroff()

            Label3.Visible = False

            With XyChartNETCtl


                .NumProfiles = 2
                .NumXScales = 1
                .NumYScales = 2
                .Title.Label = currentname
                .YStacking = True
                .NumYStacks = 2

                .YStack(0).HeightPercentage = 70.0F
                .YStack(1).HeightPercentage = 30.0F
                .YStack(0).NumYScales = 1
                .YStack(1).NumYScales = 1

                With .XAxis(0).Scale
                    .LabelColor = Color.Black
                    .TicksColor = Color.Black
                    .FormatStyle = 1
                    .DateTimeFormat = "h:mm"
                    .ScaleMode = 1
                    Dim tempdate As String = mydate.Item(mydate.Count - 1)
                    Dim temptime As String = mytime.Item(mytime.Count - 1)
                    Dim temp As Object, duration As Integer, unix_timestamp1 As Long
                    ' temp is the seconds after 09:00 of the last record's time. The axis runs
                    ' from 09:15 for 23700 seconds, reaching 15:50, unless the last record lies
                    ' later. Example: 153000 gives 6*3600 + 30*60 = 23400, so 23700 stays. 161000
                    ' gives 25800, widening the span to 26800.
                    If temptime.Length = 6 Then
                        temp = ((CDbl(temptime.Substring(0, 2)) - 9) * 3600) + (CDbl(temptime.Substring(2, 2)) * 60)
                    Else
                        temp = ((CDbl(temptime.Substring(0, 1)) - 9) * 3600) + (CDbl(temptime.Substring(1, 2)) * 60)
                    End If
                    duration = 23700
                    If temp > duration Then
                        duration = temp + 1000
                    End If
                    ' The axis start is the last day's date at 09:15:00, passed as text through
                    ' CDate and then to DateTimeToUnixTimestamp. Minimum and maximum are turned
                    ' back into OADate values for the control.
                    unix_timestamp1 = DateTimeToUnixTimestamp(CDate(New Date(CInt(tempdate.Substring(0, 4)), CInt(tempdate.Substring(5, 2)), CInt(tempdate.Substring(8, 2)), CInt("09"), CInt("15"), CInt("00")).ToString))
                    .ScaleManualMin = UnixTimestampToDateTime(unix_timestamp1).ToOADate()
                    .ScaleManualMax = UnixTimestampToDateTime(unix_timestamp1 + duration).ToOADate()

                    .Label = "Intraday [" & UnixTimestampToDateTime(unix_timestamp1).Date & "]"

                End With


                '  plot yaxis(0)
                With .YAxis(0).Scale
                    .Visible = True
                    .LabelVertical = "Closing Value"
                    .LabelColor = Color.Black
                    .TicksColor = Color.Black
                    .ScaleMode = 1
                    ' Manual limits are the smallest and largest of the last day's closes in the
                    ' sorted mylast1. The volume axis below uses ScaleMode 0 instead of manual
                    ' limits.
                    .ScaleManualMax = mylast1.Item(mylast1.Count - 1)
                    .ScaleManualMin = mylast1.Item(0)

                End With


                '  plot yaxis(1)
                With .YAxis(1)

                    With .Grid
                        .LineOption = 1
                        .LineColor = Color.Green
                    End With

                    With .Scale
                        .Visible = True
                        .LabelColor = Color.Black
                        .LabelVertical = "Volume"
                        .TicksColor = Color.Black
                        .ScaleMode = 0
                    End With
                End With


                '  plot profile 0
                With .Profile(0)
                    ' Profile 0 plots closes against scale 0 in the 70 percent stack. Profile 1
                    ' plots volume against scale 1, the second stack's scale. Both profiles share
                    ' the single time axis.
                    .XScale = 0
                    .YScale = 0
                    .LineOption = 1
                    .LineWidth = 3
                    .LineStyle = 1
                    .MarkerOption = 0
                    .LineColor = Color.Blue
                End With


                ' plot profile 1
                With .Profile(1)
                    .XScale = 0
                    .YScale = 1
                    .LineOption = 1
                    .LineWidth = 2
                    .LineStyle = 1
                    .MarkerOption = 0
                    .LineColor = Color.Red
                End With


                .Profile(0).Label = "close value"
                .Profile(1).Label = "volume"
                .Profile(1).Visible = True


            End With

            'plot data
            With XyChartNETCtl
                .NumProfiles = 2
                ' Both profiles take one sample per record of the last day. DataArray columns come
                ' in x,y pairs: 0 and 1 for the close profile, 2 and 3 for volume, so 2 *
                ' NumProfiles - 1 = 3 is the upper column bound. Rows are filled from 0 by j.
                .Profile(0).NumSamples = mylast.Count - count
                .Profile(1).NumSamples = mylast.Count - count
                ReDim DataArray(.Profile(1).NumSamples, (2 * .NumProfiles) - 1)
            End With

            ToolStripProgressBar2.Value = 70

            ' count starts at i and j at 0, so row j holds record i + j. Each record's date and
            ' time are joined into one moment. A six character time is sliced hh, mm, ss and a
            ' five character one h, mm, ss; for example 93000 gives 9:30:00.
            While count < mylast.Count


                Dim historicDate As String = mydate.Item(count)
                Dim historicTime As String = mytime.Item(count)
                Dim unix_timestamp
                If historicTime.Length = 6 Then


                    unix_timestamp = DateTimeToUnixTimestamp(CDate(New Date(CInt(historicDate.Substring(0, 4)), CInt(historicDate.Substring(5, 2)), CInt(historicDate.Substring(8, 2)), CInt(historicTime.Substring(0, 2)), CInt(historicTime.Substring(2, 2)), CInt(historicTime.Substring(4, 2))).ToString))

                ElseIf historicTime.Length = 5 Then


                    unix_timestamp = DateTimeToUnixTimestamp(CDate(New Date(CInt(historicDate.Substring(0, 4)), CInt(historicDate.Substring(5, 2)), CInt(historicDate.Substring(8, 2)), CInt(historicTime.Substring(0, 1)), CInt(historicTime.Substring(1, 2)), CInt(historicTime.Substring(3, 2))).ToString))

                End If



                ' Both x columns hold the same OADate, so close and volume samples line up on the
                ' time axis.
                DataArray(j, 0) = UnixTimestampToDateTime(unix_timestamp).ToOADate
                DataArray(j, 1) = mylast(count)
                DataArray(j, 2) = UnixTimestampToDateTime(unix_timestamp).ToOADate
                DataArray(j, 3) = myvol(count)


                count += 1
                j += 1


            End While

            XyChartNETCtl.ChartData = DataArray

            XyChartNETCtl.Refresh()
            XyChartNETCtl.BringToFront()
            XyChartNETCtl.Enabled = True

            ' Font sizes scale with the form's share of the screen width. A 960 pixel form on a
            ' 1920 pixel screen gives Int(14 * 0.5) = 7 and Int(10 * 0.5) = 5.
            Dim BoxLabelFontSize As Integer = Int(14 * (Me.Width / Screen.PrimaryScreen.Bounds.Width))
            Dim BoxTextFontSize As Integer = Int(10 * (Me.Width / Screen.PrimaryScreen.Bounds.Width))

            Label3.Top = XyChartNETCtl.Top + ((XyChartNETCtl.Height * 3) / 4)
            ' The technical analysis notice is always shown after an intraday plot. With fewer
            ' than two closes on the last day, it is replaced by the larger not-enough-data
            ' message placed at mid height.
            Label3.Text = "Not enough data to plot technical analysis charts." & vbNewLine & "Requires 100 data points of intraday or EOD data."
            SetBoldFont(Label3, BoxTextFontSize)
            Label3.Visible = True
            Label3.BringToFront()
            If mylast1.Count < 2 Then
                Label3.Top = XyChartNETCtl.Top + (XyChartNETCtl.Height / 2)
                Label3.Text = "Not enough data to plot this chart"
                SetBoldFont(Label3, BoxLabelFontSize)
                Label3.Visible = True
                Label3.BringToFront()
            End If
            LinkLabel1.Visible = True
            LinkLabel2.Visible = True
            LinkLabel3.Visible = True
            LinkLabel3.Top = ListBox2.Top - 65
            ' LinkLabel1 is relabelled to offer the end of day view, while LinkLabel4 stays hidden
            ' as long as the intraday chart is up.
            LinkLabel4.Visible = False

            SetBoldFont(LinkLabel1, 8)
            LinkLabel1.Text = "Endofday charts"
            LinkLabel1.BringToFront()
            LinkLabel2.BringToFront()
            LinkLabel3.BringToFront()

            Call intradaylabel()

            ToolStripProgressBar2.Value = 100
            ToolStripProgressBar2.Visible = False
            ToolStripStatusLabel2.Text = "Last update " & Now.ToLocalTime
            XyChartNETCtl.Focus()
            Call showstrip(2)



            ' Timer5 is enabled only after every step above has run. On any exception, the Catch
            ' turns it off, hides the progress bar and disables the chart instead.
            Timer5.Enabled = True

        Catch ex As Exception
            Timer5.Enabled = False
            MsgBox("Error downloading intraday quotes")
            ToolStripProgressBar2.Value = 0
            ToolStripProgressBar2.Visible = False
            XyChartNETCtl.Enabled = False
            Exit Function
        End Try

    End Function

End Class
