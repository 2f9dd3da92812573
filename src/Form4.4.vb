' Sets up the main chart form's start-up and reset behaviour: a reset routine that stops every
' timer, clears chart and trade state, and re-selects the chart mode, and a Shown handler that can
' overlay a sample-data notice on the chart. A ten-minute timer starts a background license or
' trial check from its third tick, and the check ends the program when both of its verification
' calls fail. A layout routine stacks the side-panel captions one letter per line. Every routine
' swallows its own exceptions, so a failing step silently skips the rest of that routine.
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.IO.Directory
Imports System.IO.Path
Partial Public Class Form4
    Inherits System.Windows.Forms.Form

    Public currentsymbol As String
    Public currentname As String

    ''' <summary>
    ''' Declared WithEvents so that Handles clauses can attach their event handlers.
    ''' </summary>
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Timer4 As System.Windows.Forms.Timer
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Timer5 As System.Windows.Forms.Timer


    ''' <summary>
    ''' Declared without a return type, so it returns Object, and nothing is assigned, so callers
    ''' get Nothing.
    ''' </summary>
    Public Function showbase()
        Try
            ' All six timers stop before any state is cleared, so that no tick reads a half-reset
            ' form.
            Timer1.Enabled = False
            Timer2.Enabled = False
            Timer3.Enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False
            Timer6.Enabled = False
            splitTimeroff()
            ' Blanking the name and symbol on each of the four split charts leaves them showing no
            ' instrument until one is chosen again.
            splitchart1.currentname = ""
            splitchart1.currentsymbol = ""
            splitchart2.currentname = ""
            splitchart2.currentsymbol = ""
            splitchart3.currentname = ""
            splitchart3.currentsymbol = ""
            splitchart4.currentname = ""
            splitchart4.currentsymbol = ""
            createlist()
            ToolStripProgressBar2.Value = 30
            If verify.active = 1 Then
                ' The status text joins the product name directly to major.minor, for example
                ' version 3.2 gives the name followed by "3.2". The text ends in " Trial" whenever
                ' verify.active is anything other than 1.
                ToolStripStatusLabel1.Text = My.Application.Info.ProductName & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor
            Else
                ToolStripStatusLabel1.Text = My.Application.Info.ProductName & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & " Trial"
            End If
            ListBox4.SelectedIndex = numbase

            ' Both list boxes, the buy/sell lists and the buy-side name, date and price records
            ' are emptied together, and buystat returns to 0, so no earlier signal survives the
            ' reset.
            ListBox2.Items.Clear()
            ListBox3.Items.Clear()
            buylist.Clear()
            selllist.Clear()
            buyname.Clear()
            sellname.Clear()
            buydate.Clear()
            buyprice.Clear()
            buystat = 0
            autoscan = False
            ToolStripButton40.Checked = False

            ' When both folders are MetaStock data, charttype picks the button state (only 2
            ' checks it). When only the end-of-day folder is not MetaStock, it is checked. When
            ' the end-of-day folder is MetaStock but the real-time folder is not, it is unchecked.
            If _metaLib.IsMetaStockDirectory(eoddir) And _metaLib.IsMetaStockDirectory(realdir) Then
                If charttype = 1 Then
                    ToolStripButton40.Checked = False
                ElseIf charttype = 2 Then
                    ToolStripButton40.Checked = True
                Else
                    ToolStripButton40.Checked = False
                End If
            ElseIf _metaLib.IsMetaStockDirectory(eoddir) = False Then
                ToolStripButton40.Checked = True
            Else
                ToolStripButton40.Checked = False
            End If
            ' switchcharts runs last, after ToolStripButton40 has been set.
            switchcharts()


        Catch ex As Exception

        End Try
    End Function
    Private Sub Form4_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' The bold font scales 14 points by the form's share of the primary screen width,
        ' truncated by Int: a 960-pixel form on a 1920-pixel screen gives 7.
        Dim fontsize As Integer = Int(14 * (Me.Width / System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width))
        Dim drawFont As New Drawing.Font("Microsoft Sans Serif", fontsize, FontStyle.Bold)
        Try
            Dim ea, eb As Match
            ea = Regex.Match(eoddir, "LorveRio", RegexOptions.IgnoreCase)
            eb = Regex.Match(realdir, "LorveRio", RegexOptions.IgnoreCase)
            ' Both directories must contain "LorveRio", in any case, before the sample-data notice
            ' is shown. The notice sits a third of the way down the chart.
            If ea.Success And eb.Success Then
                Label3.Top = XyChartNETCtl.Top + XyChartNETCtl.Height / 3
                Label3.Text = "This is default data for illustration purpose only" & vbCrLf & " Please visit marketdata.example for latest data"
                Label3.Font = drawFont
                Label3.Visible = True
                Label3.BringToFront()
            End If
            ' The status strip renderer is replaced only when no earlier line in this Try has
            ' thrown.
            StatusStrip1.Renderer = New MyRender
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Timer7_Tick(sender As Object, e As EventArgs) Handles Timer7.Tick
        Try
            ' Every tick resets the interval to 600000 ms (ten minutes), so only the first tick
            ' follows the designer interval.
            Timer7.Interval = 600000
            _clientId += 1
            ' _clientId counts ticks, so the check first starts on the third tick and then on
            ' every later one. IsBusy prevents a second run from overlapping one still in
            ' progress.
            If _clientId > 2 Then
                If Not BackgroundWorker3.IsBusy Then
                    BackgroundWorker3.RunWorkerAsync()
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub BackgroundWorker3_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs)
        Try
            Dim strPath As String
            ' A missing license file is treated as missing program files and ends the program.
            strPath = verify.licfile
            If File.Exists(strPath) Then
                Dim config = verify.ReadfromConfig()
                Dim i = 0
                Dim vars As String()
                ' The configuration is split on ";" and the element after the token "serial"
                ' becomes the serial: "a;b;serial;XYZ" gives "XYZ". If "serial" is the final
                ' element, vars(i + 1) throws and the catch below ends the program.
                vars = config.Split(";")
                Dim var As String
                Dim razor As String
                For Each var In vars
                    If var = "serial" Then
                        razor = vars(i + 1)
                    End If
                    i = i + 1
                Next
                If razor = "" Then
                    Dim vf As Object
                    ' A trial check follows only when no serial was found. A Nothing result
                    ' becomes a default pair with Key 0, which counts as a failure.
                    vf = verify.trial(verify.trialperiod, 10, 0, 0)
                    Dim result2 As KeyValuePair(Of Integer, Integer) = If(Not vf Is Nothing, DirectCast(vf, KeyValuePair(Of Integer, Integer)), Nothing)
                    If result2.Key = 0 Then
                        ' The second call, differing only in its last argument, runs only when the
                        ' first returns Key 0. The program exits only when both return Key 0.
                        vf = verify.trial(verify.trialperiod, 10, 0, 1)
                        Dim result3 As KeyValuePair(Of Integer, Integer) = If(Not vf Is Nothing, DirectCast(vf, KeyValuePair(Of Integer, Integer)), Nothing)
                        If result3.Key = 0 Then
                            Timer1.Enabled = False
                            Timer2.Enabled = False
                            Timer3.Enabled = False
                            Timer4.Enabled = False
                            Timer5.Enabled = False
                            Timer6.Enabled = False
                            Timer7.Enabled = False
                            ' The message shows the key, the value and verify.trialID separated by
                            ' "x". End then terminates the process at once, without further form
                            ' events.
                            MsgBox("Trial period has expired. Please purchase license to continue." & vbCrLf & vbCrLf & _
                                   "Trial message: " & result3.Key & "x" & result3.Value & "x" & verify.trialID & vbCrLf & vbCrLf & _
                                   "Please provide the message above for any support regarding the same.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
                            End
                        End If
                    End If
                Else
                    Dim v As Object
                    ' The same two-step pattern applies to the license check: exit only when both
                    ' calls return Key 0, and the second call's Value becomes the message text.
                    v = verify.license(razor, 0, 10, 0)
                    Dim result As KeyValuePair(Of Integer, String) = If(Not v Is Nothing, DirectCast(v, KeyValuePair(Of Integer, String)), Nothing)
                    If result.Key = 0 Then
                        v = verify.license(razor, 0, 10, 1)
                        Dim result1 As KeyValuePair(Of Integer, String) = If(Not v Is Nothing, DirectCast(v, KeyValuePair(Of Integer, String)), Nothing)
                        If result1.Key = 0 Then
                            Timer1.Enabled = False
                            Timer2.Enabled = False
                            Timer3.Enabled = False
                            Timer4.Enabled = False
                            Timer5.Enabled = False
                            Timer6.Enabled = False
                            Timer7.Enabled = False
                            MsgBox(result1.Value, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
                            End
                        End If
                    End If
                End If
            Else
                MsgBox("Some files are missing. This program needs to close.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
                End
            End If
        Catch ex As Exception
            ' Any exception during the check is treated as a failed verification and ends the
            ' program.
            MsgBox("Unable to verify license. This program needs to close.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
            End
        End Try
    End Sub

    Public Function listlabels()
        Try

            Dim drawFont As New System.Drawing.Font("Microsoft Sans Serif", 6.5, FontStyle.Regular)
            Dim drawFont2 As New System.Drawing.Font("Microsoft Sans Serif", 6, FontStyle.Regular)
            Label8.Font = drawFont
            Label9.Font = drawFont
            Label10.Font = drawFont
            Label11.Font = drawFont
            Label12.Font = drawFont
            Label13.Font = drawFont
            Label14.Font = drawFont
            ' All seven captions show or hide together. They are shown only when ListBox2 is at
            ' least 120 pixels tall.
            If ListBox2.Height < 120 Then
                Label8.Visible = False
                Label9.Visible = False
                Label10.Visible = False
                Label11.Visible = False
                Label12.Visible = False
                Label13.Visible = False
                Label14.Visible = False
            Else
                Label8.Visible = True
                Label9.Visible = True
                Label10.Visible = True
                Label11.Visible = True
                Label12.Visible = True
                Label13.Visible = True
                Label14.Visible = True
            End If
            ListBox5.Visible = True
            ListBox6.Visible = True
            Label8.Text = "stock list"
            Label9.Text = "buy list"
            Label10.Text = "sell list"
            Label11.Text = "data"
            Label12.Text = "watch list"
            Label13.Text = "portfolio"
            Label14.Text = "trade book"
            ' These tops centre the captions beside their lists: a 300-pixel ListBox2 puts Label9
            ' 100 pixels below the list's top.
            Label9.Top = ListBox2.Top + (ListBox2.Height - 100) / 2
            Label10.Top = ListBox3.Top + (ListBox3.Height - 110) / 2
            ' Each caption is rebuilt with a newline between its characters, so it reads
            ' vertically: "data" becomes d, a, t, a on four lines. The plain text must be assigned
            ' first, because this works on the current Text.
            Label8.Text = String.Join(Environment.NewLine, Array.ConvertAll(Label8.Text.ToCharArray, Function(c As Char) c.ToString()))
            Label9.Text = String.Join(Environment.NewLine, Array.ConvertAll(Label9.Text.ToCharArray, Function(c As Char) c.ToString()))
            Label10.Text = String.Join(Environment.NewLine, Array.ConvertAll(Label10.Text.ToCharArray, Function(c As Char) c.ToString()))
            Label11.Text = String.Join(Environment.NewLine, Array.ConvertAll(Label11.Text.ToCharArray, Function(c As Char) c.ToString()))
            Label12.Text = String.Join(Environment.NewLine, Array.ConvertAll(Label12.Text.ToCharArray, Function(c As Char) c.ToString()))
            Label13.Text = String.Join(Environment.NewLine, Array.ConvertAll(Label13.Text.ToCharArray, Function(c As Char) c.ToString()))
            Label14.Text = String.Join(Environment.NewLine, Array.ConvertAll(Label14.Text.ToCharArray, Function(c As Char) c.ToString()))
        Catch ex As Exception

        End Try
    End Function

End Class
