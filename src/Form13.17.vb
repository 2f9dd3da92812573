' Watches four chart panels for user-armed alerts and disarms them again. Each panel has a buy
' box, a sell box and a price-level box, and they are read from a splitchart object and a time
' threshold in alertTime. When an armed condition is met, checkAlerts can play a sound if
' CheckBox13 is set. For buy and sell alerts it can also pass the trade to autotraderfile if
' CheckBox14 is set. It then unchecks the box, tints that panel's group box and moves it to the
' front of FlowLayoutPanel3. clearAlerts disarms every box, empties the level fields and stops two
' timers.
Imports MetaLib.MetaBase
Imports Newtonsoft.Json
Imports MetaLib
Partial Public Class Form13
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Works through the panels in order 1 to 4 and returns how many alert boxes were checked when
    ''' they were examined. A box that fires during this pass is still counted, because each
    ''' increment sits outside the firing test. With all twelve boxes armed the result is 12.
    ''' </summary>
    Public Function checkAlerts()
        Dim armedcount As Integer = 0

        ' The three alert colours depend on chartcolor. A value of 1 gives the softer RGB shades,
        ' and any other value gives the plain named colours.
        Dim buytextcolor As Color
        Dim selltextcolor As Color
        Dim pricelinecolor As Color
        If chartcolor = 1 Then
            buytextcolor = Color.FromArgb(30, 132, 73)
            selltextcolor = Color.FromArgb(255, 77, 77)
            pricelinecolor = Color.FromArgb(56, 129, 255)
        Else
            buytextcolor = Color.Green
            selltextcolor = Color.Red
            pricelinecolor = Color.Blue
        End If
        ' Any exception makes the function return 0, so a failure cannot be told apart from
        ' "nothing armed". Panels handled before the failure keep their changes, such as boxes
        ' already unchecked.
        Try
            If CheckBox1.Checked = True Then
                ' Both times are compared as OLE Automation dates, which are Doubles counting
                ' days. A buy fires only if it came after alertTime(0) and is newer than the last
                ' sell. For example, alertTime(0)=45000.50, buy=45000.60 and sell=45000.55 fires.
                ' If the buy and sell times are equal, it does not fire.
                If (splitchart1.lastbuytime.ToOADate > alertTime(0)) And (splitchart1.lastbuytime.ToOADate > splitchart1.lastselltime.ToOADate) Then
                    If CheckBox13.Checked = True Then
                        My.Computer.Audio.Play(My.Resources.alert1, AudioPlayMode.Background)
                    End If
                    If CheckBox14.Checked = True Then
                        ' The direction is passed as the literal "buy". The signal time is passed
                        ' as text, with the panel's final close. tradetype and timeinterval come
                        ' from form-level state and are shared by all four panels.
                        autotraderfile(splitchart1.lastbuytime.ToString, splitchart1.currentsymbol, splitchart1.currentname, "buy", splitchart1.finalclose, tradetype, timeinterval)
                    End If
                    ' Unchecking the box disarms the alert, so it fires only once. The user must
                    ' check it again to re-arm it.
                    CheckBox1.Checked = False
                    GroupBox1.ForeColor = buytextcolor
                    ' Child index 0 puts this group box first in the flow panel, so the most
                    ' recently fired panel appears at the top. Scrolling then brings it into view.
                    FlowLayoutPanel3.Controls.SetChildIndex(GroupBox1, 0)
                    FlowLayoutPanel3.ScrollControlIntoView(GroupBox1)
                End If
                ' This count happens whether or not the alert fired.
                armedcount += 1
            End If
            If CheckBox2.Checked = True Then
                ' This mirrors the buy test. The newest signal must be a sell, and it must come
                ' after alertTime(0).
                If (splitchart1.lastselltime.ToOADate > alertTime(0)) And (splitchart1.lastselltime.ToOADate > splitchart1.lastbuytime.ToOADate) Then
                    If CheckBox13.Checked = True Then
                        My.Computer.Audio.Play(My.Resources.alert2, AudioPlayMode.Background)
                    End If
                    If CheckBox14.Checked = True Then
                        autotraderfile(splitchart1.lastselltime.ToString, splitchart1.currentsymbol, splitchart1.currentname, "sell", splitchart1.finalclose, tradetype, timeinterval)
                    End If
                    CheckBox2.Checked = False
                    GroupBox1.ForeColor = selltextcolor
                    FlowLayoutPanel3.Controls.SetChildIndex(GroupBox1, 0)
                    FlowLayoutPanel3.ScrollControlIntoView(GroupBox1)
                End If
                armedcount += 1
            End If
            If CheckBox3.Checked = True Then
                ' The level alert is gated on the current clock, not on a signal time. Once
                ' alertTime(0) has passed, it is tested on every call.
                If (Now.ToOADate > alertTime(0)) And (IsNumeric(TextBox2.Text)) And IsNumeric(splitchart1.previousclose) And IsNumeric(splitchart1.finalclose) Then
                    ' The level must lie strictly between the previous and final close. For
                    ' example, with a previous close of 99.50, a final close of 100.20 and a level
                    ' of 100, the alert fires. A close exactly on the level does not. A
                    ' non-numeric close leaves the level unchecked for this pass.
                    If (CDec(splitchart1.previousclose) < CDec(TextBox2.Text)) And (CDec(TextBox2.Text) < CDec(splitchart1.finalclose)) Then
                        If CheckBox13.Checked = True Then
                            My.Computer.Audio.Play(My.Resources.alert3, AudioPlayMode.Background)
                        End If
                        CheckBox3.Checked = False
                        GroupBox1.ForeColor = pricelinecolor
                        FlowLayoutPanel3.Controls.SetChildIndex(GroupBox1, 0)
                        FlowLayoutPanel3.ScrollControlIntoView(GroupBox1)
                    ElseIf (CDec(splitchart1.previousclose) > CDec(TextBox2.Text)) And (CDec(TextBox2.Text) > CDec(splitchart1.finalclose)) Then
                        If CheckBox13.Checked = True Then
                            My.Computer.Audio.Play(My.Resources.alert3, AudioPlayMode.Background)
                        End If
                        CheckBox3.Checked = False
                        GroupBox1.ForeColor = pricelinecolor
                        FlowLayoutPanel3.Controls.SetChildIndex(GroupBox1, 0)
                        FlowLayoutPanel3.ScrollControlIntoView(GroupBox1)
                    End If
                End If
                armedcount += 1
            End If
            ' Each child control is given Label3's colour explicitly. This keeps the children from
            ' taking on the alert colour just set on the group box, so only the caption shows it.
            For Each txtbox As Control In GroupBox1.Controls
                txtbox.ForeColor = Label3.ForeColor
            Next
            ' Panel 2 repeats the same three checks. It uses splitchart2 and alertTime(1), with
            ' CheckBox6 for buy, CheckBox5 for sell and CheckBox4 for the level in TextBox3.
            If CheckBox6.Checked = True Then
                If (splitchart2.lastbuytime.ToOADate > alertTime(1)) And (splitchart2.lastbuytime.ToOADate > splitchart2.lastselltime.ToOADate) Then
                    If CheckBox13.Checked = True Then
                        My.Computer.Audio.Play(My.Resources.alert1, AudioPlayMode.Background)
                    End If
                    If CheckBox14.Checked = True Then
                        autotraderfile(splitchart2.lastbuytime.ToString, splitchart2.currentsymbol, splitchart2.currentname, "buy", splitchart2.finalclose, tradetype, timeinterval)
                    End If
                    CheckBox6.Checked = False
                    GroupBox2.ForeColor = buytextcolor
                    FlowLayoutPanel3.Controls.SetChildIndex(GroupBox2, 0)
                    FlowLayoutPanel3.ScrollControlIntoView(GroupBox2)
                End If
                armedcount += 1
            End If
            If CheckBox5.Checked = True Then
                If (splitchart2.lastselltime.ToOADate > alertTime(1)) And (splitchart2.lastselltime.ToOADate > splitchart2.lastbuytime.ToOADate) Then
                    If CheckBox13.Checked = True Then
                        My.Computer.Audio.Play(My.Resources.alert2, AudioPlayMode.Background)
                    End If
                    If CheckBox14.Checked = True Then
                        autotraderfile(splitchart2.lastselltime.ToString, splitchart2.currentsymbol, splitchart2.currentname, "sell", splitchart2.finalclose, tradetype, timeinterval)
                    End If
                    CheckBox5.Checked = False
                    GroupBox2.ForeColor = selltextcolor
                    FlowLayoutPanel3.Controls.SetChildIndex(GroupBox2, 0)
                    FlowLayoutPanel3.ScrollControlIntoView(GroupBox2)
                End If
                armedcount += 1
            End If
            ' As in panel 1, the level must lie strictly between the two closes in either
            ' direction.
            If CheckBox4.Checked = True Then
                If (Now.ToOADate > alertTime(1)) And (IsNumeric(TextBox3.Text)) And IsNumeric(splitchart2.previousclose) And IsNumeric(splitchart2.finalclose) Then
                    If (CDec(splitchart2.previousclose) < CDec(TextBox3.Text)) And (CDec(TextBox3.Text) < CDec(splitchart2.finalclose)) Then
                        If CheckBox13.Checked = True Then
                            My.Computer.Audio.Play(My.Resources.alert3, AudioPlayMode.Background)
                        End If
                        CheckBox4.Checked = False
                        GroupBox2.ForeColor = pricelinecolor
                        FlowLayoutPanel3.Controls.SetChildIndex(GroupBox2, 0)
                        FlowLayoutPanel3.ScrollControlIntoView(GroupBox2)
                    ElseIf (CDec(splitchart2.previousclose) > CDec(TextBox3.Text)) And (CDec(TextBox3.Text) > CDec(splitchart2.finalclose)) Then
                        If CheckBox13.Checked = True Then
                            My.Computer.Audio.Play(My.Resources.alert3, AudioPlayMode.Background)
                        End If
                        CheckBox4.Checked = False
                        GroupBox2.ForeColor = pricelinecolor
                        FlowLayoutPanel3.Controls.SetChildIndex(GroupBox2, 0)
                        FlowLayoutPanel3.ScrollControlIntoView(GroupBox2)
                    End If
                End If
                armedcount += 1
            End If
            ' This resets panel 2's child colours, leaving only its caption tinted.
            For Each txtbox As Control In GroupBox2.Controls
                txtbox.ForeColor = Label3.ForeColor
            Next
            ' Panel 3 uses splitchart3 and alertTime(2), with CheckBox9 for buy, CheckBox8 for
            ' sell and CheckBox7 for the level in TextBox4.
            If CheckBox9.Checked = True Then
                If (splitchart3.lastbuytime.ToOADate > alertTime(2)) And (splitchart3.lastbuytime.ToOADate > splitchart3.lastselltime.ToOADate) Then
                    If CheckBox13.Checked = True Then
                        My.Computer.Audio.Play(My.Resources.alert1, AudioPlayMode.Background)
                    End If
                    If CheckBox14.Checked = True Then
                        autotraderfile(splitchart3.lastbuytime.ToString, splitchart3.currentsymbol, splitchart3.currentname, "buy", splitchart3.finalclose, tradetype, timeinterval)
                    End If
                    CheckBox9.Checked = False
                    GroupBox3.ForeColor = buytextcolor
                    FlowLayoutPanel3.Controls.SetChildIndex(GroupBox3, 0)
                    FlowLayoutPanel3.ScrollControlIntoView(GroupBox3)
                End If
                armedcount += 1
            End If
            If CheckBox8.Checked = True Then
                If (splitchart3.lastselltime.ToOADate > alertTime(2)) And (splitchart3.lastselltime.ToOADate > splitchart3.lastbuytime.ToOADate) Then
                    If CheckBox13.Checked = True Then
                        My.Computer.Audio.Play(My.Resources.alert2, AudioPlayMode.Background)
                    End If
                    If CheckBox14.Checked = True Then
                        autotraderfile(splitchart3.lastselltime.ToString, splitchart3.currentsymbol, splitchart3.currentname, "sell", splitchart3.finalclose, tradetype, timeinterval)
                    End If
                    CheckBox8.Checked = False
                    GroupBox3.ForeColor = selltextcolor
                    FlowLayoutPanel3.Controls.SetChildIndex(GroupBox3, 0)
                    FlowLayoutPanel3.ScrollControlIntoView(GroupBox3)
                End If
                armedcount += 1
            End If
            If CheckBox7.Checked = True Then
                ' The same strict-between level test is applied here, against splitchart3's
                ' closes.
                If (Now.ToOADate > alertTime(2)) And (IsNumeric(TextBox4.Text)) And IsNumeric(splitchart3.previousclose) And IsNumeric(splitchart3.finalclose) Then
                    If (CDec(splitchart3.previousclose) < CDec(TextBox4.Text)) And (CDec(TextBox4.Text) < CDec(splitchart3.finalclose)) Then
                        If CheckBox13.Checked = True Then
                            My.Computer.Audio.Play(My.Resources.alert3, AudioPlayMode.Background)
                        End If
                        CheckBox7.Checked = False
                        GroupBox3.ForeColor = pricelinecolor
                        FlowLayoutPanel3.Controls.SetChildIndex(GroupBox3, 0)
                        FlowLayoutPanel3.ScrollControlIntoView(GroupBox3)
                    ElseIf (CDec(splitchart3.previousclose) > CDec(TextBox4.Text)) And (CDec(TextBox4.Text) > CDec(splitchart3.finalclose)) Then
                        If CheckBox13.Checked = True Then
                            My.Computer.Audio.Play(My.Resources.alert3, AudioPlayMode.Background)
                        End If
                        CheckBox7.Checked = False
                        GroupBox3.ForeColor = pricelinecolor
                        FlowLayoutPanel3.Controls.SetChildIndex(GroupBox3, 0)
                        FlowLayoutPanel3.ScrollControlIntoView(GroupBox3)
                    End If
                End If
                armedcount += 1
            End If
            ' This resets panel 3's child colours.
            For Each txtbox As Control In GroupBox3.Controls
                txtbox.ForeColor = Label3.ForeColor
            Next
            ' Panel 4 uses splitchart4 and alertTime(3), with CheckBox12 for buy, CheckBox11 for
            ' sell and CheckBox10 for the level in TextBox5. alertTime therefore needs at least
            ' four entries; otherwise the indexing throws and the function returns 0.
            If CheckBox12.Checked = True Then
                If (splitchart4.lastbuytime.ToOADate > alertTime(3)) And (splitchart4.lastbuytime.ToOADate > splitchart4.lastselltime.ToOADate) Then
                    If CheckBox13.Checked = True Then
                        My.Computer.Audio.Play(My.Resources.alert1, AudioPlayMode.Background)
                    End If
                    If CheckBox14.Checked = True Then
                        autotraderfile(splitchart4.lastbuytime.ToString, splitchart4.currentsymbol, splitchart4.currentname, "buy", splitchart4.finalclose, tradetype, timeinterval)
                    End If
                    CheckBox12.Checked = False
                    GroupBox4.ForeColor = buytextcolor
                    FlowLayoutPanel3.Controls.SetChildIndex(GroupBox4, 0)
                    FlowLayoutPanel3.ScrollControlIntoView(GroupBox4)
                End If
                armedcount += 1
            End If
            If CheckBox11.Checked = True Then
                If (splitchart4.lastselltime.ToOADate > alertTime(3)) And (splitchart4.lastselltime.ToOADate > splitchart4.lastbuytime.ToOADate) Then
                    If CheckBox13.Checked = True Then
                        My.Computer.Audio.Play(My.Resources.alert2, AudioPlayMode.Background)
                    End If
                    If CheckBox14.Checked = True Then
                        autotraderfile(splitchart4.lastselltime.ToString, splitchart4.currentsymbol, splitchart4.currentname, "sell", splitchart4.finalclose, tradetype, timeinterval)
                    End If
                    CheckBox11.Checked = False
                    GroupBox4.ForeColor = selltextcolor
                    FlowLayoutPanel3.Controls.SetChildIndex(GroupBox4, 0)
                    FlowLayoutPanel3.ScrollControlIntoView(GroupBox4)
                End If
                armedcount += 1
            End If
            If CheckBox10.Checked = True Then
                ' The same level test is applied here, against splitchart4's closes.
                If (Now.ToOADate > alertTime(3)) And (IsNumeric(TextBox5.Text)) And IsNumeric(splitchart4.previousclose) And IsNumeric(splitchart4.finalclose) Then
                    If (CDec(splitchart4.previousclose) < CDec(TextBox5.Text)) And (CDec(TextBox5.Text) < CDec(splitchart4.finalclose)) Then
                        If CheckBox13.Checked = True Then
                            My.Computer.Audio.Play(My.Resources.alert3, AudioPlayMode.Background)
                        End If
                        CheckBox10.Checked = False
                        GroupBox4.ForeColor = pricelinecolor
                        FlowLayoutPanel3.Controls.SetChildIndex(GroupBox4, 0)
                        FlowLayoutPanel3.ScrollControlIntoView(GroupBox4)
                    ElseIf (CDec(splitchart4.previousclose) > CDec(TextBox5.Text)) And (CDec(TextBox5.Text) > CDec(splitchart4.finalclose)) Then
                        If CheckBox13.Checked = True Then
                            My.Computer.Audio.Play(My.Resources.alert3, AudioPlayMode.Background)
                        End If
                        CheckBox10.Checked = False
                        GroupBox4.ForeColor = pricelinecolor
                        FlowLayoutPanel3.Controls.SetChildIndex(GroupBox4, 0)
                        FlowLayoutPanel3.ScrollControlIntoView(GroupBox4)
                    End If
                End If
                armedcount += 1
            End If

            ' This resets panel 4's child colours after its checks.
            For Each txtbox As Control In GroupBox4.Controls
                txtbox.ForeColor = Label3.ForeColor
            Next
            ' The count runs from 0 to 12. It reflects boxes armed at the start of each check,
            ' including any that fired in this pass.
            Return armedcount
        Catch ex As Exception
            Return 0
        End Try
    End Function


    ''' <summary>
    ''' Disarms everything at once. GroupBox1 stays visible while panels 2 to 4 are hidden. The
    ''' function sets no return value, so it returns Nothing.
    ''' </summary>
    Public Function clearAlerts()
        ' The empty Catch swallows any error. If one step throws, every step after it is skipped
        ' without notice.
        Try
            GroupBox2.Hide()
            GroupBox3.Hide()
            GroupBox4.Hide()

            ' All twelve alert boxes are unchecked, so the next checkAlerts call counts 0 until
            ' some are re-armed.
            CheckBox1.Checked = False
            CheckBox2.Checked = False
            CheckBox3.Checked = False
            CheckBox4.Checked = False
            CheckBox5.Checked = False
            CheckBox6.Checked = False
            CheckBox7.Checked = False
            CheckBox8.Checked = False
            CheckBox9.Checked = False
            CheckBox10.Checked = False
            CheckBox11.Checked = False
            CheckBox12.Checked = False

            ' Empty level fields fail IsNumeric. No level alert can fire until a new number is
            ' entered.
            TextBox2.Text = ""
            TextBox3.Text = ""
            TextBox4.Text = ""
            TextBox5.Text = ""
            ' alertTimercall is reset to 1 and Timer7 and Timer9 are stopped. Nothing in this
            ' method restarts them.
            alertTimercall = 1
            Timer7.Enabled = False
            Timer9.Enabled = False
        Catch ex As Exception

        End Try
    End Function
End Class
