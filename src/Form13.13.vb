' Reacts to ticks in the indicator checklist by turning the ticked entries into the numeric
' indicator slots used by the chart, then redrawing and possibly restarting the trading
' simulation. Positions 13 and 14 are EMA and SMA. Ticking one of them prompts for up to two
' periods, rebuilds the MovingAverage or MovingAverage2 list and redraws at once, and neither
' counts as an indicator. Any other ticked position p becomes indicator number p+1 in indicator1,
' indicator2 or indicator0; numbers 6, 11 and 16 go to indicator0, and ticking two of those
' together is refused with a message. A pass runs only while itemcheck is nonzero, and each pass
' sets the shared fields before it calls showchart(0).
Imports System.Text.RegularExpressions

Partial Public Class Form13
    Inherits System.Windows.Forms.Form

    Private Sub CheckedListBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CheckedListBox1.SelectedIndexChanged
        Dim i, j, k, m, count As Integer
        Try

            ' Every path that redraws or shows a message sets itemcheck back to 0, so a later
            ' selection change is ignored until itemcheck is made nonzero again.
            If itemcheck = 0 Then Exit Sub
            If baddata = 1 Then Exit Sub 'avoid alert before redownload data
            ' While BackgroundWorker3 is running, selection changes are dropped and nothing is
            ' redrawn.
            If BackgroundWorker3.IsBusy Then Exit Sub
            ' Item 3, Custom Indicator, opens Form15 on its third tab and then carries on with the
            ' normal redraw, since there is no Exit Sub here.
            If customindicator = 0 And CheckedListBox1.SelectedIndex = 3 And CheckedListBox1.GetItemChecked(3) Then
                LB4cancel = False
                ' Both values are read before the next line may move ListBox4 to index 1, so
                ' Form15 gets the entry that was selected when the box was ticked.
                Form15.dbase = database.Item(ListBox4.SelectedIndex)
                Form15.ndbase = ListBox4.SelectedIndex
                If numbase = 0 Then ListBox4.SelectedIndex = 1 'avoid missing window
                Form15.Show()
                Form15.TabControl1.SelectTab(2)

            End If

            ToolStripProgressBar2.Minimum = 0
            ToolStripProgressBar2.Maximum = 100
            ' Starts as the number of ticked items; each ticked EMA or SMA entry that is not being
            ' set up here is subtracted below, so count holds only real indicators.
            count = CheckedListBox1.CheckedItems.Count
            If CheckedListBox1.GetItemChecked(13) = True Then
                ' The period prompt appears only when EMA was just selected and SMA is not ticked;
                ' if SMA is also ticked, the SMA block below shows the "either EMA Or SMA" message
                ' instead.
                If CheckedListBox1.SelectedIndex = 13 And CheckedListBox1.GetItemChecked(14) = False Then
                    Dim input As String
                    input = InputBox("Enter the EMA period. To plot more than one EMA, seperate the periods by comma.", "", "12,26")
                    ' A blank entry, which is also what Cancel gives, unticks EMA and leaves the
                    ' chart as it is.
                    If input = "" Then
                        CheckedListBox1.SetItemChecked(13, False)
                        CheckedListBox1.ClearSelected()
                        Exit Sub
                    End If
                    ' The pattern is a single negated character class, so a match means the input
                    ' holds a character other than a digit, comma, space or one of ( ) + ? * $,
                    ' and any such character rejects the input.
                    Dim regex As New Regex("[^(\d+, ?)*\d*$]")
                    Dim match As Match = regex.Match(input, 0)
                    If match.Success Then
                        MsgBox("Invalid input. The EMA period should be an Integer.")
                        ' EMA is still ticked and selected, and itemcheck is unchanged, so this
                        ' re-entry shows the period prompt again.
                        CheckedListBox1_SelectedIndexChanged(Me, e)
                        Exit Sub
                    End If
                    ' For example, "12,26" splits into "12" and "26". "5,10,20" gives three parts,
                    ' but the cap below keeps only the first two.
                    Dim numbers() As String = input.Split(",")
                    emacount = numbers.GetLength(0)
                    If emacount > 2 Then
                        emacount = 2
                    End If
                    Try
                        ' With one period both EMA lines use it, so emap1 and emap2 are equal.
                        ' createall is called once with 0 and once with ichart.countlist(0) as its
                        ' second argument.
                        If emacount = 1 Then
                            MovingAverage.emalist.Clear()
                            MovingAverage.createall(numbers(0), 0)
                            MovingAverage.createall(numbers(0), ichart.countlist(0))
                            emap1 = numbers(0)
                            emap2 = numbers(0)
                        ElseIf emacount = 2 Then
                            MovingAverage.emalist.Clear()
                            MovingAverage.createall(numbers(0), 0)
                            MovingAverage.createall(numbers(1), ichart.countlist(0))
                            emap1 = numbers(0)
                            emap2 = numbers(1)
                        End If
                    Catch ex As Exception
                        MsgBox("Invalid input. The EMA period should be an Integer.")
                        CheckedListBox1_SelectedIndexChanged(Me, e)
                        Exit Sub
                    End Try
                    ' The EMA path redraws and returns here, so the indicator mapping below keeps
                    ' whatever slots were set before.
                    itemcheck = 0
                    firstscroll = 0
                    ' When a dragged trend line exists, chartrefresh is set so that it is drawn
                    ' again with the new chart.
                    If trendline = 1 And functions.dragtrendlinedata <> "" Then
                        chartrefresh = True
                    End If
                    showchart(0)
                    ToolStripProgressBar2.Value = 100
                    ToolStripProgressBar2.Visible = False
                    CheckedListBox1.ClearSelected()
                    Exit Sub
                ElseIf CheckedListBox1.SelectedIndex = 14 Then
                    ' The warning is shown only when itemcheck is below 2; in every case the tick
                    ' is left in place and nothing is redrawn.
                    If itemcheck < 2 Then
                        Label18.Text = "Select either EMA Or SMA"
                        If chartcolor = 1 Then
                            Label18.BackColor = Color.Green
                        Else
                            Label18.ForeColor = Color.Red
                            Label18.BackColor = Color.FromKnownColor(KnownColor.Control)
                        End If
                    End If
                    itemcheck = 0
                    Exit Sub
                Else
                    ' EMA is ticked but not being set up, so it is removed from the indicator
                    ' count.
                    If count > 0 Then count -= 1
                End If
            Else
                ' With EMA unticked, emacount 0 means no EMA line is drawn.
                emacount = 0
            End If
            If CheckedListBox1.GetItemChecked(14) = True Then
                If CheckedListBox1.SelectedIndex = 14 And CheckedListBox1.GetItemChecked(13) = False Then
                    Dim input As String
                    input = InputBox("Enter the SMA period. To plot more than one SMA, seperate the periods by comma.", "", "5,10")
                    If input = "" Then
                        CheckedListBox1.SetItemChecked(14, False)
                        CheckedListBox1.ClearSelected()
                        Exit Sub
                    End If
                    Dim regex As New Regex("[^(\d+, ?)*\d*$]")
                    Dim match As Match = regex.Match(input, 0)
                    If match.Success Then
                        MsgBox("Invalid input. The SMA period should be an Integer.")
                        CheckedListBox1_SelectedIndexChanged(Me, e)
                        Exit Sub
                    End If
                    Dim numbers() As String = input.Split(",")
                    smacount = numbers.GetLength(0)
                    If smacount > 2 Then
                        smacount = 2
                    End If
                    Try
                        ' Unlike the EMA path, createall here takes only the period; one period is
                        ' added twice, so smap1 and smap2 match.
                        If smacount = 1 Then
                            MovingAverage2.smalist.Clear()
                            MovingAverage2.createall(numbers(0))
                            MovingAverage2.createall(numbers(0))
                            smap1 = numbers(0)
                            smap2 = numbers(0)
                        ElseIf smacount = 2 Then
                            MovingAverage2.smalist.Clear()
                            MovingAverage2.createall(numbers(0))
                            MovingAverage2.createall(numbers(1))
                            smap1 = numbers(0)
                            smap2 = numbers(1)
                        End If
                    Catch ex As Exception
                        MsgBox("Invalid input. The SMA period should be an integer.")
                        CheckedListBox1_SelectedIndexChanged(Me, e)
                        Exit Sub
                    End Try
                    ' As with EMA, a successful SMA setup redraws and returns without remapping
                    ' the other indicators.
                    itemcheck = 0
                    firstscroll = 0
                    If trendline = 1 And functions.dragtrendlinedata <> "" Then
                        chartrefresh = True
                    End If
                    showchart(0)
                    ToolStripProgressBar2.Value = 100
                    ToolStripProgressBar2.Visible = False
                    CheckedListBox1.ClearSelected()
                    Exit Sub
                ElseIf CheckedListBox1.SelectedIndex = 13 Then
                    If itemcheck < 2 Then
                        Label18.Text = "Select either EMA Or SMA"
                        If chartcolor = 1 Then
                            Label18.BackColor = Color.Green
                        Else
                            Label18.ForeColor = Color.Red
                            Label18.BackColor = Color.FromKnownColor(KnownColor.Control)
                        End If
                    End If
                    itemcheck = 0
                    Exit Sub
                Else
                    ' SMA is ticked but not being set up, so it is removed from the indicator
                    ' count.
                    If count > 0 Then count -= 1
                End If
            Else
                smacount = 0
            End If

            ' Cleared on each pass; the branches below set it again only when position 5, 10 or 15
            ' is ticked.
            indicator0 = 0
            ' The warning label is reset only when three or fewer indicators remain, so a warning
            ' from an earlier over-selection stays until the count drops.
            If count <= 3 Then
                Label18.Text = "Select indicator below"
                If chartcolor = 1 Then
                    Label18.BackColor = Color.FromArgb(64, 64, 64)
                    Label18.ForeColor = Color.White
                Else
                    Label18.BackColor = Color.FromKnownColor(KnownColor.Control)
                    Label18.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
                End If
            End If
            If ToolStripProgressBar2.Visible = False Then
                ToolStripProgressBar2.Visible = True
                ToolStripProgressBar2.Value = 20
            End If
            ' EMA and SMA (list positions 13 and 14) are not counted, so they are left out of the
            ' ticked items that the branches below map to indicators.
            Dim ticked As New ArrayList
            For Each t In CheckedListBox1.CheckedItems
                If Not Object.Equals(t, indicators(13)) And Not Object.Equals(t, indicators(14)) Then ticked.Add(t)
            Next
            ' With nothing ticked, indicator1 is 0 and indicator2 is -1; a negative indicator2
            ' later keeps the simulator from starting.
            If count = 0 Then
                indicator1 = 0
                indicator2 = -1
                firstscroll = 0
            ElseIf count = 1 Then
                ' Keeps the last ticked position other than 13 and 14. For example, only position
                ' 2 ticked gives indicator1 = 3 and indicator2 = 0.
                k = 0
                For Each item In indicators
                    If CheckedListBox1.CheckedItems.Contains(item) And k <> 13 And k <> 14 Then
                        j = k
                    End If
                    k += 1
                Next
                indicator1 = j + 1
                indicator2 = 0
                ' Indicators 6, 11 and 16 on their own set indicator2 to -1 instead of 0, so the
                ' simulator condition below is not met.
                If indicator1 = 6 Then
                    indicator2 = -1
                End If
                If indicator1 = 11 Then
                    indicator2 = -1
                End If
                If indicator1 = 16 Then
                    indicator2 = -1
                End If
                firstscroll = 0
            ElseIf count = 2 Then
                ' i stops at the list position of the first ticked indicator, so j = i; the second
                ' loop skips that position (m <> i) and takes the other ticked item as k.
                For Each item In indicators
                    If Object.Equals(item, ticked(0)) Then
                        j = i
                        Exit For
                    End If
                    i += 1
                Next
                m = 0
                For Each item In indicators
                    If Object.Equals(item, ticked(1)) And m <> i Then k = m
                    m += 1
                Next
                indicator1 = j + 1
                indicator2 = k + 1

                ' ticked follows list order, so indicator1 < indicator2. A 6 is moved to
                ' indicator0 and the other item moves up to indicator1, unless the other is 11 or
                ' 16, which is refused.
                If indicator1 = 6 Then
                    If indicator2 <> 11 And indicator2 <> 16 Then
                        indicator0 = 6
                        indicator1 = indicator2
                        indicator2 = 0
                    Else
                        indicator1 = 6
                        indicator2 = -1
                        Label18.Text = "Please remove an indicator"
                        If chartcolor = 1 Then
                            Label18.BackColor = Color.Green
                        Else
                            Label18.ForeColor = Color.Red
                            Label18.BackColor = Color.FromKnownColor(KnownColor.Control)
                        End If
                    End If
                ElseIf indicator1 = 11 Then
                    If indicator2 <> 16 Then
                        indicator0 = 11
                        indicator1 = indicator2
                        indicator2 = 0
                    Else
                        indicator1 = 11
                        indicator2 = -1
                        Label18.Text = "Please remove an indicator"
                        If chartcolor = 1 Then
                            Label18.BackColor = Color.Green
                        Else
                            Label18.ForeColor = Color.Red
                            Label18.BackColor = Color.FromKnownColor(KnownColor.Control)
                        End If
                    End If
                ElseIf indicator1 = 16 Then
                    indicator0 = 16
                    indicator1 = indicator2
                    indicator2 = 0
                End If
                ' This covers the case where the special indicator is the second one. For example,
                ' positions 2 and 5 give indicator1 = 3 and indicator2 = 6, which becomes
                ' indicator0 = 6 and indicator2 = 0.
                If indicator2 = 6 Then
                    indicator0 = 6
                    indicator2 = 0
                ElseIf indicator2 = 11 Then
                    indicator0 = 11
                    indicator2 = 0
                ElseIf indicator2 = 16 Then
                    indicator0 = 16
                    indicator2 = 0
                End If
                ' indicator2 = 0 means one main indicator plus the special one in indicator0, and
                ' the scroll position is reset for it.
                If indicator2 = 0 Then
                    firstscroll = 0
                End If
            ElseIf count = 3 Then
                ' Three indicators are accepted only when exactly one of positions 5, 10 and 15 is
                ' among them. If that special item is the one just selected, only indicator0 is
                ' set and indicator1 and indicator2 keep their earlier values.
                If CheckedListBox1.GetItemChecked(5) And CheckedListBox1.GetItemChecked(10) = False And CheckedListBox1.GetItemChecked(15) = False Then
                    If CheckedListBox1.SelectedIndex = 5 Then
                        indicator0 = 6
                    Else
                        ' ticked still holds the position-5 item, so items before position 5 are
                        ' matched against ticked(0) and items after it against ticked(1). For
                        ' example, positions 2, 5 and 8 with 8 selected give j = 2 and k = 8, so
                        ' indicator1 = 3 and indicator2 = 9.
                        For Each item In indicators
                            If i < 5 Then
                                If Object.Equals(item, ticked(0)) Then
                                    j = i
                                    Exit For
                                End If

                            ElseIf i > 5 Then
                                If Object.Equals(item, ticked(1)) Then
                                    j = i
                                    Exit For
                                End If
                            End If
                            i += 1
                        Next
                        m = 0
                        For Each item In indicators
                            If m < 5 Then
                                If Object.Equals(item, ticked(1)) And m <> i Then k = m
                            ElseIf m > 5 Then
                                If Object.Equals(item, ticked(2)) And m <> i Then k = m
                            End If
                            m += 1
                        Next
                        indicator0 = 6
                        indicator1 = j + 1
                        indicator2 = k + 1
                    End If
                ElseIf CheckedListBox1.GetItemChecked(10) And CheckedListBox1.GetItemChecked(5) = False And CheckedListBox1.GetItemChecked(15) = False Then
                    If CheckedListBox1.SelectedIndex = 10 Then
                        indicator0 = 11
                    Else
                        ' Same search as for position 5, with the split at position 10.
                        For Each item In indicators
                            If i < 10 Then
                                If Object.Equals(item, ticked(0)) Then
                                    j = i
                                    Exit For
                                End If

                            ElseIf i > 10 Then
                                If Object.Equals(item, ticked(1)) Then
                                    j = i
                                    Exit For
                                End If
                            End If
                            i += 1
                        Next
                        m = 0
                        For Each item In indicators
                            If m < 10 Then
                                If Object.Equals(item, ticked(1)) And m <> i Then k = m
                            ElseIf m > 10 Then
                                If Object.Equals(item, ticked(2)) And m <> i Then k = m
                            End If
                            m += 1
                        Next
                        indicator0 = 11
                        indicator1 = j + 1
                        indicator2 = k + 1
                    End If
                ElseIf CheckedListBox1.GetItemChecked(15) And CheckedListBox1.GetItemChecked(5) = False And CheckedListBox1.GetItemChecked(10) = False Then
                    If CheckedListBox1.SelectedIndex = 15 Then
                        indicator0 = 16
                    Else
                        ' For position 15 there is no split, and ticked(0) and ticked(1) are
                        ' matched directly.
                        For Each item In indicators
                            If Object.Equals(item, ticked(0)) Then
                                j = i
                                Exit For
                            End If
                            i += 1
                        Next
                        m = 0
                        For Each item In indicators
                            If Object.Equals(item, ticked(1)) And m <> i Then k = m
                            m += 1
                        Next
                        indicator0 = 16
                        indicator1 = j + 1
                        indicator2 = k + 1
                    End If
                Else
                    ' Two or three of positions 5, 10 and 15 are ticked together, so the slots are
                    ' left unchanged and only the warning is shown.
                    Label18.Text = "Please remove an indicator"
                    If chartcolor = 1 Then
                        Label18.BackColor = Color.Green
                    Else
                        Label18.ForeColor = Color.Red
                        Label18.BackColor = Color.FromKnownColor(KnownColor.Control)
                    End If
                End If
            ElseIf count > 3 Then
                Label18.Text = "Please remove an indicator"
                If chartcolor = 1 Then
                    Label18.BackColor = Color.Green
                Else
                    Label18.ForeColor = Color.Red
                    Label18.BackColor = Color.FromKnownColor(KnownColor.Control)
                End If
            End If
            ' All mapping paths end here; itemcheck is cleared so the next selection needs a fresh
            ' nonzero itemcheck.
            itemcheck = 0
            If trendline = 1 And functions.dragtrendlinedata <> "" Then
                chartrefresh = True
            End If
            ' Counts completed indicator selections; the count is only incremented here.
            indicatorselect += 1

            ' A last intraday close below 10 sets baddata, which makes later calls to this handler
            ' return at once.
            If (ichart.closelst(ichart.countlist(0) - 1) < 10 And pdata = "Intraday") Then baddata = 1
            showchart(0)

            ' The simulation restarts only when its worker is idle, runsim is positive, two
            ' indicators are mapped (indicator2 not negative), tradetype is 1 and more than 90
            ' bars are loaded. Targets and result labels are cleared first, so earlier results are
            ' not shown against the new indicators.
            If BackgroundWorker9.IsBusy = False And runsim > 0 And indicator2 >= 0 And tradetype = 1 And ichart.countlist(0) > 90 Then
                simrun = 0
                overclocking = 0
                targets.Clear()
                Panel9.Visible = False
                Panel9.SendToBack()
                Panel10.Visible = False
                PictureBox1.Visible = True
                PictureBox1.BringToFront()
                Label2.Text = ""
                Label4.Text = ""
                Label15.Text = ""
                Label16.Text = ""
                Label17.Text = ""
                Label20.Text = ""

                BackgroundWorker9.RunWorkerAsync()


            Else
                ' In any other case a running simulation is asked to stop and its panels are
                ' hidden.
                TradingSimulator.cancelsimulation = True
                Panel9.Visible = False
                Panel10.Visible = False
            End If
            ' The bar was shown at 20 before mapping; it is filled and hidden once the redraw and
            ' the simulator decision are done.
            ToolStripProgressBar2.Value = 100
            ToolStripProgressBar2.Visible = False
            CheckedListBox1.ClearSelected()
        Catch ex As Exception
            ToolStripProgressBar2.Visible = False
        End Try

    End Sub

End Class
