' Handles chart controls on the form. Four radio buttons set a comparison period for daily or
' intraday data and redraw through ToolStripButton62_Click. A combo box sets the trade-mode flags
' and either hides the swing-only controls or starts BackgroundWorker9. Timer10 moves a backtest
' back one record per tick, and during it showmessage passes one tutorial line at a time to
' ChartScriptBuilder.message. The handlers share state such as pdata, tradetype, stepback,
' offsetrecords, MessageNumber and chartcolor. Most of them wrap their work in a Try with an empty
' Catch, so an exception stops the handler partway and keeps any assignments already made.
Partial Public Class Form13
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Event argument that carries one integer in extra, set once by the constructor.
    ''' </summary>
    Private Class myArg
        Inherits EventArgs
        Public extra As Integer
        Public Sub New(ByVal extra As Integer)
            Me.extra = extra
        End Sub
    End Class
    ''' <summary>
    ''' Fields are declared in left, top, right, bottom order, and a VB Structure keeps this
    ''' sequential order in memory.
    ''' </summary>
    Private Structure RECT
        Public wLeft As Integer
        Public wTop As Integer
        Public wRight As Integer
        Public wBottom As Integer
    End Structure

    'Public indicators As Object()

    'flatline

    Private Sub RadioButton7_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton7.Click
        Try
            ' callcount is set to zero before shownormalchart, so the redraw starts its count
            ' fresh.
            normalchart.callcount = 0
            ' compareselect values 1 to 4 match RadioButton7 to RadioButton10 in order.
            compareselect = 1
            shownormalchart(1)

            ' If pdata is neither "Daily" nor "Intraday", compareperiod keeps its previous value,
            ' but the redraw below still runs.
            If pdata = "Daily" Then  'Only FD data will effect this
                compareperiod = "6mo"
            ElseIf pdata = "Intraday" Then
                compareperiod = "1d"
            End If
            ' The redraw runs by calling the toolbar button's handler directly, with the form as
            ' sender.
            ToolStripButton62_Click(Me, e)

        Catch ex As Exception

        End Try
    End Sub

    Private Sub RadioButton8_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton8.Click
        ' Same sequence as RadioButton7, with compareselect 2: Daily gives 1y and Intraday gives
        ' 2d.
        Try
            normalchart.callcount = 0
            compareselect = 2
            shownormalchart(1)

            If pdata = "Daily" Then  'Only FD data will effect this
                compareperiod = "1y"
            ElseIf pdata = "Intraday" Then
                compareperiod = "2d"
            End If
            ToolStripButton62_Click(Me, e)

        Catch ex As Exception

        End Try
    End Sub

    Private Sub RadioButton9_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton9.Click
        ' Same sequence with compareselect 3: Daily gives 2y and Intraday gives 3d.
        Try
            normalchart.callcount = 0
            compareselect = 3
            shownormalchart(1)

            If pdata = "Daily" Then  'Only FD data will effect this
                compareperiod = "2y"
            ElseIf pdata = "Intraday" Then
                compareperiod = "3d"
            End If
            ToolStripButton62_Click(Me, e)

        Catch ex As Exception

        End Try
    End Sub

    Private Sub RadioButton10_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton10.Click
        ' Same sequence with compareselect 4: Daily gives 5y and Intraday gives 4d.
        Try
            normalchart.callcount = 0
            compareselect = 4
            shownormalchart(1)

            If pdata = "Daily" Then  'Only FD data will effect this
                compareperiod = "5y"
            ElseIf pdata = "Intraday" Then
                compareperiod = "4d"
            End If
            ToolStripButton62_Click(Me, e)


        Catch ex As Exception

        End Try
    End Sub
    Private Sub WebBrowser3_HandleCreated(ByVal sender As Object, ByVal e As EventArgs) Handles WebBrowser3.HandleCreated
        Try
            ' When chartcolor is 1, the browser shows an empty dark grey page as soon as its
            ' handle exists, before any chart content is loaded.
            If chartcolor = 1 Then
                WebBrowser3.DocumentText = "<html><body bgcolor='#292929'></body></html>"
            End If

        Catch ex As Exception

        End Try
    End Sub
    Private Sub TextBox2_ForeColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox2.ForeColorChanged
        ' WinForms raises ForeColorChanged only when the value actually changes, so this second
        ' assignment of Black does not loop, and any other colour set on the box is put back to
        ' black.
        TextBox2.ForeColor = Color.Black
    End Sub

    Private Sub TextBox3_ForeColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox3.ForeColorChanged
        TextBox3.ForeColor = Color.Black

    End Sub

    Private Sub TextBox4_ForeColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox4.ForeColorChanged
        TextBox4.ForeColor = Color.Black

    End Sub

    Private Sub TextBox5_ForeColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox5.ForeColorChanged
        TextBox5.ForeColor = Color.Black

    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBox2.SelectedIndexChanged
        Try

            ' SelectedIndex is -1 when nothing is selected, and that value goes through the
            ' non-zero, non-swing branches below.
            tradetype = ComboBox2.SelectedIndex

            ' Only index 0 sets peakdetect to 1, and every other index sets 0.05. buysell and
            ' supportresistance get the same values in both branches.
            If tradetype = 0 Then  'Invest
                peakdetect = 1
                supportresistance = 0
                buysell = 1
            Else
                peakdetect = 0.05
                buysell = 1
                supportresistance = 0
            End If

            ' The stop-loss line is turned on only for index 1.
            If tradetype <> 1 Then  'swing
                stplossline = 0
            Else
                stplossline = 1
            End If

            ' Outside index 1 the swing-only picture, panels and label are hidden and cleared. For
            ' index 1 the worker starts only when idle, because RunWorkerAsync throws while a run
            ' is in progress.
            If tradetype <> 1 Then
                PictureBox1.Visible = False
                PictureBox1.SendToBack()
                Button9.Image = My.Resources.suspstance  'work on buyer seller
                Panel9.Visible = False
                Panel9.SendToBack()
                Panel10.Visible = False
                Panel10.SendToBack()
                Label4.Text = ""

            ElseIf BackgroundWorker9.IsBusy = False Then
                BackgroundWorker9.RunWorkerAsync()

            End If
            ' When the chart is not split and a dragged trendline exists, chartrefresh is set
            ' before showchart(0), so the trendline is drawn again.
            If splitchart = 1 Then
                ToolStripButton62_Click(Me, e)
            Else

                If trendline = 1 And dragtrendlinedata <> "" Then
                    chartrefresh = True
                End If
                showchart(0)
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Each tick steps the backtest one record further back. For example, stepback 3 and
    ''' offsetrecords 0 give offsetrecords -1, -2 and -3 over three ticks, and the fourth tick
    ''' resets all counters and stops the timer.
    ''' </summary>
    Public Sub Timer10_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer10.Tick
        Try
            ' A tick that finds BackgroundWorker9 still running does nothing. The step waits for
            ' the next interval, so two computations never overlap.
            If BackgroundWorker9.IsBusy = True Then
                Exit Sub
            End If
            If Timer5.Enabled = True Then
                Timer5.Enabled = False
            End If

            ' stop_loss, tarlevel and nextsignal are cleared before each step, so they are worked
            ' out again for the earlier position.
            If stepback > 0 Then
                stop_loss = 0
                tarlevel = 0
                nextsignal = 0
                offsetrecords = offsetrecords - 1
                stepback = stepback - 1

                ' In swing mode the visible browser shows a loading state and BackgroundWorker9
                ' does the recalculation. Other modes redraw at once with showchart(0).
                If tradetype = 1 Then
                    If WebBrowser2.Visible = True Then
                        WebBrowser2.Document.InvokeScript("loading")
                    ElseIf WebBrowser4.Visible = True Then
                        WebBrowser4.Document.InvokeScript("loading")
                    End If
                    ' With backtips on, each tick shows the next tutorial line before the step is
                    ' computed.
                    If backtips = 1 Then
                        showmessage(MessageNumber)
                        MessageNumber = MessageNumber + 1
                        Dim tchart As Integer = 0
                        Dim j As Integer = 20
                        tchart = brushend - brushstart

                        ' The span brushend - brushstart sets how often ToolStripButton61 fires. A
                        ' span of 150 gives every 20th message, and a span of 300 gives every
                        ' 10th.
                        If tchart < 200 Then
                            j = 20
                        Else
                            j = 10
                        End If

                        ' MessageNumber has already been incremented, so with j = 20 the button
                        ' fires after messages 19, 39, and so on are shown.
                        If MessageNumber Mod j = 0 Then
                            ToolStripButton61_Click(Me, e)
                        End If
                    End If
                    ' The busy check at the start of the tick makes sure this call starts an idle
                    ' worker.
                    BackgroundWorker9.RunWorkerAsync()
                Else
                    showchart(0)
                End If
            Else
                ' Once stepback reaches zero, the tutorial and offsets are reset, the timer stops,
                ' and BackgroundWorker3 takes over.
                backtips = 0
                MessageNumber = 0
                stepback = 0
                offsetrecords = 0
                Timer10.Enabled = False
                BackgroundWorker3.RunWorkerAsync()
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Declared without a return type, so it returns Nothing. An index past the end of msg throws
    ''' inside the Try, and ChartScriptBuilder.message keeps its last value.
    ''' </summary>
    Public Function showmessage(ByVal msgnumber As Integer)
        Try
            Dim msg() As String
            Dim sline As String
            Dim tline As String
            Dim ploss As String
            Dim signalcolor As String
            Dim stoplosscolor As String
            Dim targetcolor As String

            ' stoplosscolor feeds the stop-loss sentence and targetcolor the target sentence, so
            ' each must match the colour named in ploss and tline: Brown or Red for stop loss,
            ' Violet or Green for target.
            If chartcolor = 1 Then
                sline = "White color line is signal line."
                tline = "Violet line is target line."
                ploss = "Brown line is stop loss line."
                signalcolor = "White"
                stoplosscolor = "Brown"
                targetcolor = "Violet"

            Else
                sline = "Blue color line is signal line."
                tline = "Green line is target line."
                ploss = "Red line is stop loss line."
                signalcolor = "Blue"
                stoplosscolor = "Red"
                targetcolor = "Green"
            End If

            ' Empty entries set an empty message for that tick, so blank ticks separate the
            ' sentences. The array is built again on every call, so chartcolor is read each time.
            msg = {"We will try and do a backtesting of the signals now. Please do not change settings.", "",
                    "Backtesting takes us into a past date and time so that we can test the signals.", "", "",
                    "Run the backtest to find the limits before trading.", "",
                    "Use the backtest button from the righthand menu.", "",
                    "What you are seeing here is our price-leading Flat Line Indicator.", "",
                    "Flat line indicator consists of three lines.", "",
                    "Signal line, stop-loss line and target line.", "",
                    sline, tline, ploss, "", "Please watch it for a few moments..", "", "", "",
                    "First let us look at Franklin Oscillator.", "It is our momentum trend indicator.", "",
                    "What you see BELOW is our Franklin Oscillator Indicator.", "", "",
                    "Franklin Oscillator moves like a wave, above and below the zero line.", "",
                    "When it hits a support or resistance, it turns around.", "",
                    "These levels are shown as up or down arrows on the price chart.", "", "",
                    "These arrows are buy or sell levels also.", "",
                    "They form at the peaks of the Franklin Oscillator curve.", "", "",
                    "But to confirm that Franklin has reached a peak,", "it has to first turn around.", "",
                    "So it takes a few price bars before these signals can appear.", "",
                    "Only a few price-leading indicators exits.",
                    "Flat Line Indicator is a price-leading indicator.", "",
                    "It is called Flat Line Indicator because,",
                    "the " + signalcolor + " signal line forms a horizontal straight line,",
                    "when it detects a turn in trend.", "",
                    signalcolor + " signal line starts to form the flat-line,",
                    "several price bars before the arrow signals", "from the Franklin Oscillator appear.", "",
                    "The target line and stop loss line will crossover",
                    "when a new buy or sell arrow signal appears.", "",
                    "Please take a few moments to check these.", "", "", stoplosscolor + " stop-loss line gives trailing stoploss levels.",
                    "Stoploss has to come very close to the price bars",
                    "before the flat line signal become active.", "",
                    "When price bar closes comfortably above the stop loss line,",
                    "you could EXIT or use it to enter the next cycle.", "",
                    "Please take a few moments to check these.", "", "",
                    targetcolor + " target level formed immediately after the", "crossover will be the first target.", "",
                    "Once that target is acheived, look for the next max target that is created.", "",
                    "If price is between target and signal line, then it is HOLD.", "",
                    "If price is between signal and stoploss, then it is WATCH.", "",
                     "Please take a few moments to check these.", "", "",
                     "To know more about LorveRio,", "please click the demo button down below.", ""}

            ' msgnumber is used directly as a zero-based index into msg.
            ChartScriptBuilder.message = msg(msgnumber)

        Catch ex As Exception

        End Try
    End Function

    Private Sub PictureBox2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBox2.Click
        Try
            ' A click on the picture runs the same code as the explain-values menu item.
            ExplainBuyStopLossAndHoldValuesToolStripMenuItem_Click(Me, e)

        Catch ex As Exception

        End Try
    End Sub
End Class
