' Turns the result of a finished background calculation into a trade-signal display on the chart
' form. On completion, the worker handler lays out Panel9 and Panel10 and shows the entry price
' and the support or resistance level. When the step qualifies, it also appends this step's
' next-signal, stop-loss and target values to three running lists, keeps stop and target from
' moving against the position, and labels the last close EXIT, WATCH or HOLD before calling
' showchart. signallist then turns those lists into per-bar series aligned with the chart from
' nextstartID onward. Label4 toggles a backtest driven by Timer10, and the checkbox and textbox
' handlers stamp or clear per-group alert times in alertTime.
Imports System.Net.Mail
Imports MetaLib
Imports Newtonsoft.Json
Imports System.Security.Permissions
Imports System.Management
Imports System.Drawing.Drawing2D
Partial Public Class Form13
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Either bails out and hides the signal panels, or lays them out and refreshes the signal. It
    ''' always ends by advancing steptime when it gets past the early exit.
    ''' </summary>
    Private Sub BackgroundWorker9_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker9.RunWorkerCompleted
        Dim stoplossval1, stoplossval2, targetval1, targetval2 As Double
        Try
            ' Or does not short-circuit, so every flag is read. If the worker was cancelled or any
            ' other view mode is active, the panels and labels are cleared so no stale signal is
            ' drawn over that view.
            If BackgroundWorker9.CancellationPending = True Or splitchart = 1 Or compare = 1 Or fundamental = 1 Or news = 1 Or charttop = 1 Or demo = 1 Or tabletop = 1 Then
                stepback = 0
                Panel9.Visible = False
                Panel9.SendToBack()
                Panel10.Visible = False
                PictureBox1.Visible = False
                Label2.Text = ""
                Label15.Text = ""
                Label16.Text = ""
                Label17.Text = ""
                Label23.Text = ""
                Label20.Text = ""
                Exit Sub
            End If
            ' The layout depends on the room left at the browser's mid-height, Height/2 - 225. For
            ' example, a height of 600 gives 75 and takes the first branch, 700 gives 125 and
            ' takes the middle branch, and 800 gives 175 and takes the last one.
            If WebBrowser2.Height / 2 - 225 < 100 Then
                With Panel9
                    .Top = Panel20.Top - Panel9.Height - 10 - 5
                    .Left = WebBrowser2.Left + 190
                    .Width = Panel7.Width
                End With
                With Panel10
                    .Top = Label22.Top - 15
                End With
            ElseIf WebBrowser2.Height / 2 - 225 < 130 And WebBrowser2.Height / 2 - 225 >= 100 Then
                Panel8.Top = WebBrowser2.Height / 2
                Panel7.Top = Panel8.Top + Panel8.Height + 5
                ComboBox2.Top = Panel8.Top - 10 - ComboBox2.Height
                Panel20.Top = ComboBox2.Top - Panel20.Height - 5
                Panel6.Top = Panel7.Top + Panel7.Height + 10
                CheckedListBox1.Top = Panel6.Top + Panel6.Height + 5
                CheckedListBox1.Height = ListBox7.Height - 20
                Panel9.Top = Panel20.Top - Panel9.Height - 10
                Panel10.Top = Panel9.Top - Panel10.Height - 5
                Panel9.Left = Panel7.Left
            Else
                ' A right pane wider than 143 px lets Panel9 line up with Panel7. Otherwise Panel9
                ' sits 190 px right of the browser's left edge. In both cases Panel10 is a strip
                ' 20 px above Panel9 in the pane's back colour.
                If SplitContainer6.Panel2.Width > 143 Then
                    With Panel9
                        .Top = Panel20.Top - Panel9.Height - 10 - 5
                        .Left = Panel7.Left
                        .Width = Panel7.Width
                    End With
                    With Panel10
                        .Top = Panel9.Top - 20
                        .Left = Panel9.Left - 2
                        .Width = Panel9.Width
                        .BackColor = SplitContainer6.Panel2.BackColor
                    End With
                    Panel10.Visible = True
                Else
                    With Panel9
                        .Top = Panel20.Top - Panel9.Height - 10 - 5
                        .Left = WebBrowser2.Left + 190
                        .Width = Panel7.Width
                    End With
                    With Panel10
                        .Top = Panel9.Top - 20
                        .Left = Panel9.Left - 2
                        .Width = Panel9.Width
                        .BackColor = SplitContainer6.Panel2.BackColor
                    End With
                    Panel10.Visible = True
                End If
            End If
            ' Width floor of 110 px. Label20 later takes half of Panel9's width, so it never gets
            ' narrower than 55 px.
            If Panel9.Width < 110 Then
                Panel9.Width = 110
            End If
            If fundamental = 0 Then
                ' Timer5 is only restarted for intraday data that has not been flagged as bad.
                If baddata = 0 And pdata = "Intraday" Then
                    Timer5.Enabled = True
                End If
                Dim loc1, loc2
                ' An lcall of 3 is handled as the long side, with all comparisons below in that
                ' direction. Any other value is handled as short.
                If lcall = 3 Then
                    loc2 = "Buy at: "
                    loc1 = "Resistance: "

                Else
                    loc2 = "Short at: "
                    loc1 = "Support: "

                End If
                Label15.Text = loc2 & Math.Round(lclose, 2)
                Label2.Text = loc1 & Math.Round(pclose, 2)
                ' The three levels are rounded to two decimals before they enter the lists, so
                ' later comparisons and the displayed values use the same numbers.
                stop_loss = Math.Round(stop_loss, 2)
                nextsignal = Math.Round(nextsignal, 2)
                tarlevel = Math.Round(target, 2)
                If Timer10.Enabled = True Then

                    Label4.Text = "               Pause"

                Else

                    Label4.Text = "            Backtest"
                End If
                ' The close of the last bar in view. With stepback > 0, countlist(stepback) gives
                ' a shorter bar count, so the close comes from the stepped-back bar.
                Dim lastclose = ichart.closelst(ichart.countlist(0) - 1)
                If stepback > 0 Then
                    lastclose = ichart.closelst(ichart.countlist(stepback) - 1)
                End If
                Dim lasttime As Double = ichart.steptimelst(ichart.lasttimestamp.Count - 1)
                ' And binds tighter than Or, so this reads ((Timer5 or Timer10) and steptime <=
                ' lasttime) or Daily. Daily data always updates. Intraday data updates only while
                ' a timer runs and the step has not passed the last bar time.
                If (Timer5.Enabled = True Or Timer10.Enabled = True) And steptime <= lasttime Or pdata = "Daily" Then


                    ' The first stored value fixes nextstartID, the bar time from which signallist
                    ' starts emitting non-zero values.
                    If nextsignalarray.Count = 0 Then
                        If stepback > 0 Then
                            nextstartID = ichart.steptimelst(ichart.countlist(stepback) - 1)
                        Else
                            nextstartID = steptime
                        End If

                    End If
                    nextsignalarray.Add(nextsignal)
                    stoplossarray.Add(stop_loss)
                    targetarray.Add(tarlevel)
                    ' With fewer than two entries, the four val variables keep their initial 0.
                    ' The ratchet tests below then fail, and stop_loss keeps this step's rounded
                    ' value.
                    If stoplossarray.Count > 1 And targetarray.Count > 1 Then
                        stoplossval1 = stoplossarray.Item(stoplossarray.Count - 1)
                        stoplossval2 = stoplossarray.Item(stoplossarray.Count - 2)
                        targetval1 = targetarray.Item(targetarray.Count - 1)
                        targetval2 = targetarray.Item(targetarray.Count - 2)
                        target = targetval1
                        stop_loss = stoplossval1

                    End If
                    Dim outmessage As String = ""
                    If lcall = 3 Then
                        ' On the long side, when both steps have the target above the stop, the
                        ' newest target and stop are never allowed below the previous ones. For
                        ' example, a previous stop of 98.50 and target of 105, followed by a new
                        ' stop of 97.80 and target of 106, restores the stop to 98.50 and keeps
                        ' 106.
                        If targetval2 > stoplossval2 And targetval1 > stoplossval1 Then
                            If targetval1 < targetval2 Then
                                targetarray.RemoveAt(targetarray.Count - 1)
                                targetarray.Add(targetval2)
                                target = targetval2
                            End If
                            If stoplossval1 < stoplossval2 Then
                                stoplossarray.RemoveAt(stoplossarray.Count - 1)
                                stoplossarray.Add(stoplossval2)
                                stop_loss = stoplossval2
                            End If
                        End If
                        ' Long classification: a close at or below the stop is EXIT, a close
                        ' between the stop and the next signal is WATCH, and anything at or above
                        ' the next signal is HOLD. If nextsignal is not above stop_loss, every
                        ' close above the stop lands on HOLD.
                        If lastclose <= stop_loss Then
                            outmessage = "EXIT"
                            ' A chartcolor of 1 selects the lighter colour set. Any other value
                            ' uses the darker set.
                            If chartcolor = 1 Then
                                Label20.ForeColor = Color.Orange
                            Else
                                Label20.ForeColor = Color.OrangeRed
                            End If



                        ElseIf lastclose < nextsignal And lastclose > stop_loss Then
                            outmessage = "WATCH"
                            If chartcolor = 1 Then
                                Label20.ForeColor = Color.GreenYellow
                            Else
                                Label20.ForeColor = Color.Blue
                            End If

                        ElseIf lastclose >= nextsignal Then
                            outmessage = "HOLD"
                            If chartcolor = 1 Then
                                Label20.ForeColor = Color.LightGreen
                            Else
                                Label20.ForeColor = Color.Green
                            End If
                        End If

                    Else
                        ' The short side mirrors the long rule. When both targets lie below the
                        ' stops, the newest target and stop are never allowed to rise above the
                        ' previous ones.
                        If targetval2 < stoplossval2 And targetval1 < stoplossval1 Then
                            If targetval1 > targetval2 Then
                                targetarray.RemoveAt(targetarray.Count - 1)
                                targetarray.Add(targetval2)
                                target = targetval2
                            End If
                            If stoplossval1 > stoplossval2 Then
                                stoplossarray.RemoveAt(stoplossarray.Count - 1)
                                stoplossarray.Add(stoplossval2)
                                stop_loss = stoplossval2
                            End If
                        End If
                        ' Short classification: a close at or above the stop is EXIT, a close
                        ' between the next signal and the stop is WATCH, and a close at or below
                        ' the next signal is HOLD.
                        If lastclose >= stop_loss Then
                            outmessage = "EXIT"

                            If chartcolor = 1 Then
                                Label20.ForeColor = Color.Orange
                            Else
                                Label20.ForeColor = Color.OrangeRed
                            End If

                        ElseIf lastclose < stop_loss And lastclose > nextsignal Then
                            outmessage = "WATCH"
                            If chartcolor = 1 Then

                                Label20.ForeColor = Color.GreenYellow
                            Else
                                Label20.ForeColor = Color.Blue
                            End If


                        ElseIf lastclose <= nextsignal Then

                            outmessage = "HOLD"
                            If chartcolor = 1 Then
                                Label20.ForeColor = Color.LightGreen
                            Else
                                Label20.ForeColor = Color.Green
                            End If
                        End If
                    End If

                    Label20.Width = Panel9.Width / 2

                    Label20.Text = outmessage
                    ' The order of the three label lines swaps with the side, so Label16 shows the
                    ' target when long and the stop loss when short.
                    If lcall = 3 Then
                        Label16.Text = "Target: " & target
                        Label17.Text = "Next signal: " & nextsignal
                        Label23.Text = "Stop loss: " & stop_loss
                    Else
                        Label16.Text = "Stop loss: " & stop_loss
                        Label17.Text = "Next signal: " & nextsignal
                        Label23.Text = "Target: " & target
                    End If
                    ' stplossline is cleared whenever a timer is stepping. Label4_Click sets it
                    ' back to 1 and swaps the Button9 image when a new backtest starts.
                    If Timer10.Enabled = True Or Timer5.Enabled = True Then
                        stplossline = 0
                    End If
                    ' Outside a backtest, stepback returns to 0 so the next pass reads the latest
                    ' bar again.
                    If Timer10.Enabled = False Then
                        stepback = 0
                    End If

                    Panel9.Visible = True
                    Panel9.BringToFront()
                    Panel10.BringToFront()
                    PictureBox1.Visible = False
                    PictureBox1.SendToBack()
                    loader = 0
                    showchart(0)

                End If
                ' Advances by 60 × timeinterval on every pass through this branch, even when the
                ' update block above was skipped. For example, a timeinterval of 5 adds 300.
                steptime += 60 * timeinterval
            End If
        Catch ex As Exception
            ' Any failure hides the panels and resets stepback rather than leaving a half-updated
            ' signal on screen.
            stepback = 0
            Panel9.Visible = False
            Panel10.Visible = False
            PictureBox1.Visible = False

        End Try


    End Sub
    ''' <summary>
    ''' Builds a per-bar series for "next", "stoploss" or "target", from bar n up to the bar count.
    ''' Bars before nextstartID get 0, then the k-th stored value goes to the k-th later bar, and
    ''' bars beyond the stored values get the current level. For example, with 10 bars, a start at
    ''' bar 6 and 2 stored values, the result is six zeros, two stored values and two current
    ''' values. An exception returns Nothing.
    ''' </summary>
    Function signallist(ByVal n As Integer, ByVal m As Integer, ByVal type As String) As Object
        Try
            ' An unrecognised type keeps the next-signal count but adds nothing after nextstartID,
            ' so the series holds only the leading zeros.
            Dim sze As Double = nextsignalarray.Count
            Select Case type
                Case "next"
                    sze = nextsignalarray.Count
                Case "stoploss"
                    sze = stoplossarray.Count
                Case "target"
                    sze = targetarray.Count
            End Select
            Dim prearray As New ArrayList
            Dim newarray As New ArrayList
            Dim k As Integer = 0
            Dim j As Integer = n
            ' The upper bound is the bar count, and it shrinks to countlist(stepback) when stepped
            ' back, matching the bar used for lastclose.
            Dim lasttime = ichart.countlist(0)

            If stepback > 0 Then
                lasttime = ichart.countlist(stepback)
            End If
            Do While j < lasttime

                ' A nextstartID of 0 means no signal has been recorded yet, so every bar gets 0.
                If nextstartID > 0 Then
                    If ichart.steptimelst(j) < nextstartID Then
                        prearray.Add(0)
                    Else
                        If sze > k Then
                            Select Case type
                                Case "next"
                                    prearray.Add(nextsignalarray.Item(k))
                                Case "stoploss"
                                    prearray.Add(stoplossarray.Item(k))
                                Case "target"
                                    prearray.Add(targetarray.Item(k))
                            End Select
                        Else
                            Select Case type
                                Case "next"
                                    newarray.Add(nextsignal)
                                Case "stoploss"
                                    newarray.Add(stop_loss)
                                Case "target"
                                    newarray.Add(tarlevel)
                            End Select

                        End If

                        k += 1
                    End If
                Else
                    prearray.Add(0)
                End If
                j += 1
            Loop

            ' The fill values come after the stored ones anyway, so appending newarray keeps them
            ' in bar order.
            prearray.AddRange(newarray)


            ' Only in live view (stepback 0), with a positive next signal and existing history, is
            ' the current level stored. The stored list grows by exactly one per call, however
            ' many bars were filled.
            If newarray.Count > 0 And sze > 0 And stepback = 0 And nextsignal > 0 Then

                Select Case type
                    Case "next"
                        nextsignalarray.Add(nextsignal)
                    Case "stoploss"
                        stoplossarray.Add(stop_loss)
                    Case "target"
                        targetarray.Add(tarlevel)
                End Select

            End If

            signallist = prearray

        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' The form starts with the signal panels hidden and the signal labels empty until a worker run
    ''' fills them.
    ''' </summary>
    Private Sub Form13_HandleCreated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.HandleCreated
        Try


            Panel9.Visible = False
            Panel9.SendToBack()
            Panel10.Visible = False
            PictureBox1.Visible = False

            Label2.Text = ""
            Label15.Text = ""
            Label16.Text = ""
            Label17.Text = ""
            Label20.Text = ""

        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Label4 acts as a toggle. With Timer10 off, it resets backtest state, hides the signal and
    ''' opens Form17. With Timer10 on, it pauses the backtest and relabels itself.
    ''' </summary>
    Private Sub Label4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label4.Click
        Try


            If Timer10.Enabled = False Then
                stepback = 0
                simrun = 0
                ' Clearing targets and setting simrun to 0 means a new backtest does not inherit
                ' values from the previous run.
                targets.Clear()
                Panel9.Visible = False
                Panel9.SendToBack()
                Panel10.Visible = False

                Label2.Text = ""
                Label15.Text = ""
                Label16.Text = ""
                Label17.Text = ""
                Label20.Text = ""
                Timer5.Enabled = False
                ' Turns the stop-loss line back on and shows the matching Button9 image if
                ' stepping had switched it off.
                If stplossline = 0 Then
                    stplossline = 1
                    Button9.Image = My.Resources.suspstance_outline
                End If
                Form17.Show()
            Else

                Timer10.Enabled = False

                Label4.Text = "            Backtest"
                ' Pausing hands intraday data back to Timer5 so live updates resume.
                If pdata = "Intraday" And Timer5.Enabled = False Then
                    Timer5.Enabled = True
                End If

            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' alertTime slot 0 belongs to GroupBox1's controls. Checking stores the current time as an OLE
    ''' Automation date, and unchecking stores the string "0". The group's text colour is also set
    ''' to Label3's.
    ''' </summary>
    Private Sub CheckBox1_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckStateChanged
        Try

            If CheckBox1.Checked = True Then

                alertTime.SetValue(Now.ToOADate(), 0)
                GroupBox1.ForeColor = Label3.ForeColor
            Else

                alertTime.SetValue("0", 0)

            End If

        Catch ex As Exception

        End Try



    End Sub
    ''' <summary>
    ''' CheckBox2 shares slot 0 with CheckBox1, so whichever of them changed last decides the stored
    ''' value.
    ''' </summary>
    Private Sub CheckBox2_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckStateChanged
        Try

            If CheckBox2.Checked = True Then

                alertTime.SetValue(Now.ToOADate(), 0)
                GroupBox1.ForeColor = Label3.ForeColor
            Else

                alertTime.SetValue("0", 0)

            End If

        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' Any key pressed in TextBox2 restamps slot 0 with the current time if CheckBox3 is checked,
    ''' and resets it otherwise.
    ''' </summary>
    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown

        Try


            If CheckBox3.Checked = True Then

                alertTime.SetValue(Now.ToOADate(), 0)
                GroupBox1.ForeColor = Label3.ForeColor
            Else

                alertTime.SetValue("0", 0)

            End If

        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' Slot 1 belongs to GroupBox2's controls and follows the same stamp-or-reset rule.
    ''' </summary>
    Private Sub CheckBox6_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox6.CheckStateChanged
        Try

            If CheckBox6.Checked = True Then

                alertTime.SetValue(Now.ToOADate(), 1)
                GroupBox2.ForeColor = Label3.ForeColor
            Else

                alertTime.SetValue("0", 1)

            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' CheckBox5 shares slot 1 with CheckBox6, so the last change wins.
    ''' </summary>
    Private Sub CheckBox5_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox5.CheckStateChanged
        Try

            If CheckBox5.Checked = True Then

                alertTime.SetValue(Now.ToOADate(), 1)
                GroupBox2.ForeColor = Label3.ForeColor
            Else

                alertTime.SetValue("0", 1)

            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Any key in TextBox3 restamps slot 1 if CheckBox4 is checked, and resets it otherwise.
    ''' </summary>
    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown

        Try


            If CheckBox4.Checked = True Then

                alertTime.SetValue(Now.ToOADate(), 1)
                GroupBox2.ForeColor = Label3.ForeColor
            Else

                alertTime.SetValue("0", 1)

            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Slot 2 belongs to GroupBox3's controls and uses the same rule.
    ''' </summary>
    Private Sub CheckBox9_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox9.CheckStateChanged
        Try

            If CheckBox9.Checked = True Then

                alertTime.SetValue(Now.ToOADate(), 2)
                GroupBox3.ForeColor = Label3.ForeColor
            Else

                alertTime.SetValue("0", 2)

            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' CheckBox8 shares slot 2 with CheckBox9, so the last change wins.
    ''' </summary>
    Private Sub CheckBox8_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox8.CheckStateChanged
        Try

            If CheckBox8.Checked = True Then

                alertTime.SetValue(Now.ToOADate(), 2)
                GroupBox3.ForeColor = Label3.ForeColor
            Else

                alertTime.SetValue("0", 2)

            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Any key in TextBox4 restamps slot 2 if CheckBox7 is checked, and resets it otherwise.
    ''' </summary>
    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown

        Try


            If CheckBox7.Checked = True Then

                alertTime.SetValue(Now.ToOADate(), 2)
                GroupBox3.ForeColor = Label3.ForeColor
            Else

                alertTime.SetValue("0", 2)

            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Slot 3 belongs to GroupBox4. CheckBox12, CheckBox11 and CheckBox10 all write to it.
    ''' </summary>
    Private Sub CheckBox12_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox12.CheckStateChanged
        Try

            If CheckBox12.Checked = True Then

                alertTime.SetValue(Now.ToOADate(), 3)
                GroupBox4.ForeColor = Label3.ForeColor
            Else

                alertTime.SetValue("0", 3)

            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' CheckBox11 overwrites slot 3 the same way, so the last change among the three wins.
    ''' </summary>
    Private Sub CheckBox11_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox11.CheckStateChanged
        Try

            If CheckBox11.Checked = True Then

                alertTime.SetValue(Now.ToOADate(), 3)
                GroupBox4.ForeColor = Label3.ForeColor
            Else

                alertTime.SetValue("0", 3)

            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' CheckBox10 is the third writer to slot 3, and unchecking it resets the slot even if another
    ''' box in the group is still checked.
    ''' </summary>
    Private Sub CheckBox10_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox10.CheckStateChanged
        Try

            If CheckBox10.Checked = True Then

                alertTime.SetValue(Now.ToOADate(), 3)
                GroupBox4.ForeColor = Label3.ForeColor
            Else

                alertTime.SetValue("0", 3)

            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
