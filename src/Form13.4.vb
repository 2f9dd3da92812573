' On first display, the form loads index.xml and picks a first timer delay: 60 s, opening Form2 on
' its fifth tab when no DEFAULT element exists, otherwise 30 s while starting BackgroundWorker3.
' ChartId starts at 1, so the first Timer1 tick raises it to 2 and may offer tutorial prompts.
' Every later tick starts BackgroundWorker6, which checks the serial or trial and ends the program
' on failure. _xmlDocument is shared, so each Load replaces what was loaded before.
Imports System.ComponentModel
Imports System.IO
Imports System.Xml

Partial Public Class Form13
    Inherits System.Windows.Forms.Form

    Private Sub Form13_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Any exception is swallowed, so setup can stop partway with the timer never enabled.
        Try
            ichart.clear()
            ComboBox2.SelectionLength = 0
            ComboBox2.Visible = True
            runsim = 1
            _xmlDocument.Load("index.xml")
            Dim xn As XmlNodeList = _xmlDocument.GetElementsByTagName("DEFAULT")
            If xn.Count = 0 Then
                WebBrowser2.Visible = False
                WebBrowser4.Visible = False
                If chartcolor = 1 Then WebBrowser2.DocumentText = "<html><body bgcolor='#292929'></body></html>"
                Timer1.Interval = 60000
                Form2.Show()
                Form2.TabControl1.SelectTab(4)
            Else
                If chartcolor = 1 Then WebBrowser3.DocumentText = "<html><body bgcolor='#292929'></body></html>"
                If chartcolor = 1 Then WebBrowser1.DocumentText = "<html><body bgcolor='#CCC'></body></html>"
                WebBrowser2.Visible = False
                WebBrowser4.Visible = False
                Timer1.Interval = 30000
                BackgroundWorker3.RunWorkerAsync()
                Button1.Image = My.Resources.candlestick_outline
                Button5.Image = My.Resources.percent_outline
                Button10.Image = My.Resources.buysell_outline
            End If
            ' Set to 1 so the first tick makes it 2 and runs the tutorial branch exactly once.
            ChartId = 1
            Timer1.Enabled = True
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' End stops the whole program, not just this form.
    ''' </summary>
    Private Sub Form13_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        End
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Try
            ' After the first tick, later ticks come every 600,000 ms; with the 30 s start, the
            ' second tick comes at 10 min 30 s.
            Timer1.Interval = 600000
            ChartId += 1
            If ChartId = 2 And numbase = 0 And verify.active = 0 Then
                Dim c = verify.trialremaining
                Dim tutorial1 As Integer = 0
                _xmlDocument.Load("settings.xml")
                Dim xn As XmlNodeList = _xmlDocument.SelectNodes("settings/Tutorial1")
                ' deny is read only when exactly one Tutorial1 node exists; otherwise tutorial1
                ' stays 0, and non-numeric text throws into the empty Catch.
                If xn.Count = 1 Then
                    For Each xn1 As XmlNode In xn
                        tutorial1 = xn1("deny").InnerText
                        Exit For
                    Next
                End If
                ' Declining bumps the stored count, so two refusals (0, 1, then 2) stop this
                ' prompt for good.
                If c < 30 And tutorial1 < 2 Then
                    Dim ans = MsgBox("Would you like to learn how to use our buy/sell signals?", vbYesNo, "Back Testing")
                    If ans = vbNo Then
                        If xn.Count = 1 Then
                            For Each xn1 As XmlNode In xn
                                xn1("deny").InnerText = tutorial1 + 1
                                _xmlDocument.Save("settings.xml")
                                Exit For
                            Next
                        End If
                        ' Exit Try leaves the block, skipping the remaining steps of this tick.
                        Exit Try
                    ElseIf ans = vbYes Then
                        backtips = 1
                        If Not tradetype = 1 Then MsgBox("Please select Day Trading from the signal box on right side.", vbInformation)
                        If Not CheckedListBox1.GetItemChecked(0) Then MsgBox("Please select Franklin Oscillator from the indicator list box.", vbInformation)
                        Form17.Button1_Click(Me, e)
                    End If
                ElseIf c = 30 Then
                    Dim ans = MsgBox("Would you like to watch a 1 minute tutorial of LorveRio?", vbYesNo, "Slide Demo")
                    If ans = vbNo Then Exit Try
                    If ans = vbYes Then tabControl(6, 0, 0)
                End If
            ElseIf ChartId > 2 Then
                ' The IsBusy check keeps RunWorkerAsync from being called while a previous check
                ' is still running, which would throw.
                If Not BackgroundWorker6.IsBusy Then BackgroundWorker6.RunWorkerAsync()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub BackgroundWorker6_DoWork(sender As Object, e As DoWorkEventArgs) Handles BackgroundWorker6.DoWork
        Try
            Dim licfile = verify.licfile
            If Not File.Exists(licfile) Then
                MsgBox("Some files are missing. This program needs to close.", vbCritical)
                End
            End If
            Dim json = verify.ReadfromConfig()
            ' The config text is treated as alternating key;value items, and the item after
            ' "serial" is the serial; if "serial" is last, the index overruns and the Catch ends
            ' the program.
            Dim output As String() = json.Split(";")
            Dim c = 0
            Dim text As String
            For Each item As String In output
                If item = "serial" Then
                    text = output(c + 1)
                End If
                c += 1
            Next
            ' text is Nothing when no serial was found, and VB compares Nothing equal to "", so
            ' that case takes the trial path.
            If text = "" Then
                ' A Key of 0 counts as failure; the check retries once with the last argument 1
                ' before giving up.
                Dim rs = verify.trial(verify.trialperiod, 10, 0, 0)
                Dim nresult As KeyValuePair(Of Integer, Integer) = New KeyValuePair(Of Integer, Integer)
                ' A Nothing result becomes a default pair whose Key is 0, so it counts as a
                ' failure.
                If rs Is Nothing Then
                    nresult = New KeyValuePair(Of Integer, Integer)
                Else
                    nresult = rs
                End If
                If nresult.Key = 0 Then
                    rs = verify.trial(verify.trialperiod, 10, 0, 1)
                    If rs Is Nothing Then
                        nresult = New KeyValuePair(Of Integer, Integer)
                    Else
                        nresult = rs
                    End If
                    If nresult.Key = 0 Then
                        Call TimersOff()
                        ' Key, Value and trialID are shown so the user can quote them for support.
                        MsgBox("Trial period has expired. Please purchase license to continue." & vbCrLf & vbCrLf & "Trial message: " & nresult.Key & "x" & nresult.Value & "x" & verify.trialID & vbCrLf & vbCrLf & "Please provide the message above for any support regarding the same.", vbCritical)
                        End
                    End If
                End If
            Else
                ' Same two-step check as the trial path, but validating the serial; on final
                ' failure, Value holds the message shown.
                Dim rs = verify.license(text, 0, 10, 0)
                Dim nresult As KeyValuePair(Of Integer, String) = New KeyValuePair(Of Integer, String)
                If rs Is Nothing Then
                    nresult = New KeyValuePair(Of Integer, String)
                Else
                    nresult = rs
                End If
                If nresult.Key = 0 Then
                    rs = verify.license(text, 0, 10, 1)
                    If rs Is Nothing Then
                        nresult = New KeyValuePair(Of Integer, String)
                    Else
                        nresult = rs
                    End If
                    If nresult.Key = 0 Then
                        Call TimersOff()
                        ' Disabling the form before the message blocks further input until End
                        ' runs.
                        Enabled = False
                        MsgBox(nresult.Value, vbExclamation)
                        End
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any unexpected error during verification closes the program rather than letting it
            ' continue.
            MsgBox("Unable to verify license. This program needs to close.", vbCritical)
            End
        End Try
    End Sub
End Class
