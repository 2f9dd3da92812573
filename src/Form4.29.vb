' Drives a four-pane chart view and a price-level simulator on this form. Each pane is backed by a
' splitchart object. LinkLabel4_Click and Timer8_Tick reload all four panes in order through
' metaday, and a pane is plotted only when that call returns 200. SplitSearch fills a single pane
' from a symbol typed into that pane's text box, after finding the symbol in the securities
' directory at realdir. Expand buttons and plot double-clicks pass a pane's currentsymbol to
' expandchart. A background worker runs runsimulation or runintradaysimulation according to intra,
' and its completion handler writes the zeroclose, lossclose and holdclose values left in
' TradingSimulator into GroupBox1.
Imports System.ComponentModel
Imports MetaLib
Imports TradingTools
Imports System.Runtime
Imports XYChartNet
Imports System.IO
Imports System.IO.IsolatedStorage
Imports System.Security.Cryptography
Partial Public Class Form4
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Switches to the four-pane view and reloads every pane in a fixed order. Each pane is handled
    ''' on its own: a return other than 200 blanks only that pane and disables its expand button,
    ''' and the remaining panes still load.
    ''' </summary>
    Private Sub LinkLabel4_Click(sender As Object, e As EventArgs) Handles LinkLabel4.Click
        Dim return1 As Integer = 0
        Dim return2 As Integer = 0
        Dim return3 As Integer = 0
        Dim return4 As Integer = 0
        Try
            ' Timers 1 to 5 are switched off here and this handler never re-enables them; Timer8
            ' is the only timer it turns on when the reload finishes.
            Timer1.Enabled = False
            Timer2.Enabled = False
            Timer3.Enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False
            ToolStripStatusLabel2.Text = ""
            ' The bar steps to 25, 50, 75 and 90 after panes 1 to 4, then reaches 100 and is
            ' hidden; the catch forces the same end state if a pane throws part way.
            ToolStripProgressBar2.Minimum = 0
            ToolStripProgressBar2.Maximum = 100
            ToolStripProgressBar2.Value = 0
            ToolStripProgressBar2.Visible = True
            ' Pane 1 is loaded from the form-level currentsymbol and currentname, while panes 2 to
            ' 4 reuse the symbol each splitchart already holds.
            return1 = splitchart1.metaday(currentsymbol, currentname, realdir)
            ToolStripProgressBar2.Value = 25
            ' Every successful load in this file calls PlotMetasetup before PlotMetachart; keep
            ' that order when adding a pane.
            If return1 = 200 Then
                ToolStripButton7.Enabled = True
                splitchart1.PlotMetasetup()
                splitchart1.PlotMetachart()
            Else
                ' The title is cleared as well as the data, so a failed pane does not keep the
                ' previous symbol's label over an empty chart.
                XyChartNETCtl1.Title.Label = ""
                XyChartNETCtl1.ClearChartData()
                XyChartNETCtl1.Refresh()
                ToolStripButton7.Enabled = False
            End If
            return2 = splitchart2.metaday(splitchart2.currentsymbol, splitchart2.currentname, realdir)
            ToolStripProgressBar2.Value = 50
            If return2 = 200 Then
                ToolStripButton21.Enabled = True
                splitchart2.PlotMetasetup()
                splitchart2.PlotMetachart()

            Else
                XyChartNETCtl2.Title.Label = ""
                XyChartNETCtl2.ClearChartData()
                XyChartNETCtl2.Refresh()
                ToolStripButton21.Enabled = False
            End If
            return3 = splitchart3.metaday(splitchart3.currentsymbol, splitchart3.currentname, realdir)
            ToolStripProgressBar2.Value = 75
            If return3 = 200 Then
                ToolStripButton49.Enabled = True
                splitchart3.PlotMetasetup()
                splitchart3.PlotMetachart()

            Else
                XyChartNETCtl3.Title.Label = ""
                XyChartNETCtl3.ClearChartData()
                XyChartNETCtl3.Refresh()
                ToolStripButton49.Enabled = False
            End If
            return4 = splitchart4.metaday(splitchart4.currentsymbol, splitchart4.currentname, realdir)
            ToolStripProgressBar2.Value = 90
            If return4 = 200 Then
                ToolStripButton50.Enabled = True
                splitchart4.PlotMetasetup()
                splitchart4.PlotMetachart()

            Else
                XyChartNETCtl4.Title.Label = ""
                XyChartNETCtl4.ClearChartData()
                XyChartNETCtl4.Refresh()
                ToolStripButton50.Enabled = False
            End If
            ToolStripProgressBar2.Value = 100
            ToolStripProgressBar2.Visible = False
            ToolStripStatusLabel2.Text = "Last update " & Now.ToLocalTime
            ' The layout steps below run only when all four loads finish without an exception. On
            ' the catch path, tabletop, the strip, the selection, Timer8 and the container order
            ' are all left as they were.
            tabletop = 0
            Call showstrip(3)
            Call clearselect()
            Timer8.Enabled = True
            SplitContainer3.BringToFront()
        Catch ex As Exception
            ToolStripProgressBar2.Value = 100
            ToolStripProgressBar2.Visible = False
            MsgBox("Unable to load multiple chart control.", MsgBoxStyle.Exclamation)
        End Try

    End Sub
    ''' <summary>
    ''' Fills one pane from a typed symbol, where x picks the pane from 1 to 4. The first security
    ''' whose Symbol equals search supplies the name. If no security matches, or x is outside 1 to
    ''' 4, no pane changes and no message appears, but the status timestamp is still updated. Any
    ''' exception is swallowed silently.
    ''' </summary>
    Public Function SplitSearch(ByVal search As String, ByVal x As Integer)
        Dim name As Object = Nothing
        Dim found As Integer = 0
        Dim return2 As Integer = 0
        Try
            ' The directory is open only while the securities are scanned and is closed before any
            ' chart is loaded.
            _metaLib.OpenDirectory(realdir, IO.FileAccess.ReadWrite)
            For Each element As Security In _metaLib.Securities
                If element.Symbol = search Then
                    name = element.Name
                    found = 1
                    Exit For
                End If
            Next
            _metaLib.CloseDirectory()
            ' For example, searching a symbol that is absent from the directory leaves found at 0,
            ' so the pane keeps its old chart.
            If found = 1 Then
                Select Case x
                    Case 1
                        ' The pane's text box is emptied before the load, whether or not the load
                        ' succeeds.
                        ToolStripTextBox2.Text = ""
                        Dim return4 As Object = splitchart1.metaday(search, name, realdir)
                        If return4 = 200 Then
                            splitchart1.PlotMetasetup()
                            splitchart1.PlotMetachart()
                            ' Timer8 is enabled only after a successful load, so periodic
                            ' refreshing resumes once at least one pane has been loaded this way.
                            Timer8.Enabled = True
                            ToolStripButton7.Enabled = True
                        Else
                            ToolStripButton7.Enabled = False
                            MsgBox("Unable to load price chart for this stock.", MsgBoxStyle.Exclamation)
                        End If
                    Case 2
                        ToolStripTextBox3.Text = ""
                        Dim return4 As Object = splitchart2.metaday(search, name, realdir)
                        If return4 = 200 Then
                            splitchart2.PlotMetasetup()
                            splitchart2.PlotMetachart()
                            Timer8.Enabled = True
                            ToolStripButton21.Enabled = True
                        Else
                            ToolStripButton21.Enabled = False
                            MsgBox("Unable to load price chart for this stock.", MsgBoxStyle.Exclamation)
                        End If
                    Case 3
                        ToolStripTextBox4.Text = ""
                        Dim return4 As Object = splitchart3.metaday(search, name, realdir)
                        If return4 = 200 Then
                            splitchart3.PlotMetasetup()
                            splitchart3.PlotMetachart()
                            Timer8.Enabled = True
                            ToolStripButton49.Enabled = True
                        Else
                            ToolStripButton49.Enabled = False
                            MsgBox("Unable to load price chart for this stock.", MsgBoxStyle.Exclamation)
                        End If
                    Case 4
                        ToolStripTextBox5.Text = ""
                        Dim return4 As Object = splitchart4.metaday(search, name, realdir)
                        If return4 = 200 Then
                            splitchart4.PlotMetasetup()
                            splitchart4.PlotMetachart()
                            Timer8.Enabled = True
                            ToolStripButton50.Enabled = True
                        Else
                            ToolStripButton50.Enabled = False
                            MsgBox("Unable to load price chart for this stock.", MsgBoxStyle.Exclamation)
                        End If
                End Select
            End If
            ToolStripStatusLabel2.Text = "Last update " & Now.ToLocalTime
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Each time the box gets focus, any text left in it is discarded and the colour is reset to
    ''' black for typing.
    ''' </summary>
    Private Sub ToolStripTextBox2_GotFocus(sender As Object, e As EventArgs) Handles ToolStripTextBox2.GotFocus
        ToolStripTextBox2.ForeColor = Color.Black
        ToolStripTextBox2.Text = Nothing
    End Sub

    ''' <summary>
    ''' Only Enter starts a search, for pane 1; every other key is left to the text box's own
    ''' handling.
    ''' </summary>
    Private Sub ToolStripTextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ToolStripTextBox2.KeyDown
        If e.KeyCode = Keys.Enter Then
            SplitSearch(ToolStripTextBox2.Text, 1)
        Else
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Same focus behaviour for the pane 2 box.
    ''' </summary>
    Private Sub ToolStripTextBox3_GotFocus(sender As Object, e As EventArgs) Handles ToolStripTextBox3.GotFocus
        ToolStripTextBox3.ForeColor = Color.Black
        ToolStripTextBox3.Text = Nothing
    End Sub

    ''' <summary>
    ''' Enter searches into pane 2.
    ''' </summary>
    Private Sub ToolStripTextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ToolStripTextBox3.KeyDown
        If e.KeyCode = Keys.Enter Then
            SplitSearch(ToolStripTextBox3.Text, 2)
        Else
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Same focus behaviour for the pane 3 box.
    ''' </summary>
    Private Sub ToolStripTextBox4_GotFocus(sender As Object, e As EventArgs) Handles ToolStripTextBox4.GotFocus
        ToolStripTextBox4.ForeColor = Color.Black
        ToolStripTextBox4.Text = Nothing
    End Sub

    ''' <summary>
    ''' Enter searches into pane 3.
    ''' </summary>
    Private Sub ToolStripTextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ToolStripTextBox4.KeyDown
        If e.KeyCode = Keys.Enter Then
            SplitSearch(ToolStripTextBox4.Text, 3)
        Else
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Same focus behaviour for the pane 4 box.
    ''' </summary>
    Private Sub ToolStripTextBox5_GotFocus(sender As Object, e As EventArgs) Handles ToolStripTextBox5.GotFocus
        ToolStripTextBox5.ForeColor = Color.Black
        ToolStripTextBox5.Text = Nothing
    End Sub

    ''' <summary>
    ''' Enter searches into pane 4.
    ''' </summary>
    Private Sub ToolStripTextBox5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ToolStripTextBox5.KeyDown
        If e.KeyCode = Keys.Enter Then
            SplitSearch(ToolStripTextBox5.Text, 4)
        Else
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Reloads all four panes from each splitchart's own current symbol. Unlike LinkLabel4_Click, a
    ''' failed load leaves that pane's previous chart and expand button untouched.
    ''' </summary>
    Private Sub Timer8_Tick(sender As Object, e As EventArgs)
        Dim return1 As Integer = 0
        Dim return2 As Integer = 0
        Dim return3 As Integer = 0
        Dim return4 As Integer = 0
        Try
            ' The refresh runs only while pane 1's chart is visible and before 22:00 local time.
            ' For example, at 21:59 Now.Hour is 21 and the panes reload, while at 22:00 it is 22
            ' and nothing happens until the next day.
            If XyChartNETCtl1.Visible = True And Now.Hour < 22 Then
                ToolStripStatusLabel2.Text = ""
                ToolStripProgressBar2.Minimum = 0
                ToolStripProgressBar2.Maximum = 100
                ToolStripProgressBar2.Value = 0
                ToolStripProgressBar2.Visible = True
                return1 = splitchart1.metaday(splitchart1.currentsymbol, splitchart1.currentname, realdir)
                ToolStripProgressBar2.Value = 25
                If return1 = 200 Then
                    splitchart1.PlotMetasetup()
                    splitchart1.PlotMetachart()
                End If
                return2 = splitchart2.metaday(splitchart2.currentsymbol, splitchart2.currentname, realdir)
                ToolStripProgressBar2.Value = 50
                If return2 = 200 Then
                    splitchart2.PlotMetasetup()
                    splitchart2.PlotMetachart()
                End If
                return3 = splitchart3.metaday(splitchart3.currentsymbol, splitchart3.currentname, realdir)
                ToolStripProgressBar2.Value = 75
                If return3 = 200 Then
                    splitchart3.PlotMetasetup()
                    splitchart3.PlotMetachart()
                End If
                return4 = splitchart4.metaday(splitchart4.currentsymbol, splitchart4.currentname, realdir)
                ToolStripProgressBar2.Value = 90
                If return4 = 200 Then
                    splitchart4.PlotMetasetup()
                    splitchart4.PlotMetachart()
                End If
                ToolStripProgressBar2.Value = 100
                ToolStripProgressBar2.Visible = False
                ToolStripStatusLabel2.Text = "Last update " & Now.ToLocalTime
            End If
        Catch ex As Exception
            ' On an exception, the remaining panes are skipped and the status label keeps the
            ' empty text set above, so no update time is shown.
            ToolStripProgressBar2.Value = 100
            ToolStripProgressBar2.Visible = False
        End Try
    End Sub
    ''' <summary>
    ''' Only turns Timer8 off; the panes keep their last charts and the function returns nothing.
    ''' </summary>
    Public Function splitTimeroff()

        Timer8.Enabled = False

    End Function

    ''' <summary>
    ''' Hands a pane's symbol over by making it ListBox1's selected item. The name argument is not
    ''' read, and an empty symbol leaves the current selection unchanged.
    ''' </summary>
    Public Function expandchart(ByVal symbol As String, ByVal name As String)

        Try
            If symbol = "" Then
                Exit Function
            Else
                ListBox1.SelectedItem = symbol
            End If
        Catch ex As Exception

        End Try


    End Function
    ''' <summary>
    ''' Buttons 7, 21, 49 and 50 belong to panes 1 to 4 and are enabled only after that pane's last
    ''' load returned 200.
    ''' </summary>
    Private Sub ToolStripButton7_Click(sender As Object, e As EventArgs)
        Try
            expandchart(splitchart1.currentsymbol, splitchart1.currentname)
        Catch
        End Try
    End Sub
    Private Sub ToolStripButton21_Click(sender As Object, e As EventArgs)
        Try
            expandchart(splitchart2.currentsymbol, splitchart2.currentname)
        Catch
        End Try
    End Sub
    Private Sub ToolStripButton49_Click(sender As Object, e As EventArgs)
        Try
            expandchart(splitchart3.currentsymbol, splitchart3.currentname)
        Catch
        End Try
    End Sub
    Private Sub ToolStripButton50_Click(sender As Object, e As EventArgs)
        Try
            expandchart(splitchart4.currentsymbol, splitchart4.currentname)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' A double-click on a pane's plot does the same as that pane's expand button; the index and
    ''' the coordinates are ignored.
    ''' </summary>
    Private Sub XyChartNETCtl1_PlotDoubleClick(ByVal Index As Integer, ByVal xPos As Integer, ByVal yPos As Integer)
        Try
            expandchart(splitchart1.currentsymbol, splitchart1.currentname)
        Catch
        End Try
    End Sub
    Private Sub XyChartNETCtl2_PlotDoubleClick(ByVal Index As Integer, ByVal xPos As Integer, ByVal yPos As Integer)
        Try
            expandchart(splitchart2.currentsymbol, splitchart2.currentname)
        Catch
        End Try
    End Sub
    Private Sub XyChartNETCtl3_PlotDoubleClick(ByVal Index As Integer, ByVal xPos As Integer, ByVal yPos As Integer)
        Try
            expandchart(splitchart3.currentsymbol, splitchart3.currentname)
        Catch
        End Try
    End Sub
    Private Sub XyChartNETCtl4_PlotDoubleClick(ByVal Index As Integer, ByVal xPos As Integer, ByVal yPos As Integer)
        Try
            expandchart(splitchart4.currentsymbol, splitchart4.currentname)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Opens a fixed web address with the system's default handler, and any failure to start it is
    ''' ignored.
    ''' </summary>
    Private Sub ToolStripMenuItem41_Click(sender As Object, e As EventArgs)
        Try
            System.Diagnostics.Process.Start("https://youtu.be/VXuXPQx0zpc")
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Same action as the other help item.
    ''' </summary>
    Private Sub ToolStripMenuItem42_Click(sender As Object, e As EventArgs)
        Try
            System.Diagnostics.Process.Start("https://youtu.be/VXuXPQx0zpc")
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Computes the end-of-day buy, stop-loss and hold levels from the latest franklin value. Every
    ''' exception is swallowed, leaving whatever levels were already set.
    ''' </summary>
    Public Function runsimulation()
        Try
            ' The latest value sits at index countlist(0) - 1; any exception from this lookup ends
            ' the method silently.
            Dim lastfranklin As Object = TradingSimulator.franklin((ichart.countlist(0) - 1))
            If lastfranklin < -8 Then
                ' For example, lastfranklin = -9 is below -8, so all three levels become 0.01 and
                ' no simulation runs; avgclose and zlist6 to zlist10 keep their old contents.
                TradingSimulator.holdclose = 0.01
                TradingSimulator.zeroclose = 0.01
                TradingSimulator.lossclose = 0.01
                Exit Function
            Else
                ' The levels and lists are reset before branching, so results from an earlier run
                ' cannot mix into this one.
                TradingSimulator.avgclose.Clear()
                TradingSimulator.holdclose = 0
                TradingSimulator.zeroclose = 0
                TradingSimulator.lossclose = 0
                TradingSimulator.zlist6.Clear()
                TradingSimulator.zlist7.Clear()
                TradingSimulator.zlist8.Clear()
                TradingSimulator.zlist9.Clear()
                TradingSimulator.zlist10.Clear()
                ' Below 0, only the simulation runs. From 0 up to 2.5, the zero-line close is
                ' found first. At 2.5 or above, the hold close at 2.5 is also found, and the
                ' simulation runs with -0.1 and 3. For example, lastfranklin = 1.2 calls findzeroclose and
                ' then startsimulation(2.5, 11, 0).
                If lastfranklin < 0 Then
                    TradingSimulator.startsimulation(2.5, 11, 0)
                ElseIf (lastfranklin >= 0) And (lastfranklin < 2.5) Then
                    TradingSimulator.findzeroclose()
                    TradingSimulator.startsimulation(2.5, 11, 0)
                ElseIf lastfranklin >= 2.5 Then
                    TradingSimulator.findzeroclose()
                    TradingSimulator.findholdclose(2.5)
                    TradingSimulator.startsimulation(-0.1, 3, 0)
                End If
            End If
        Catch
        End Try
    End Function
    ''' <summary>
    ''' Follows the same pattern as runsimulation, but the cutoff is -0.7 and it clears zlist1 to
    ''' zlist5 instead, so intraday and end-of-day runs keep separate lists.
    ''' </summary>
    Public Function runintradaysimulation()
        Try
            Dim lastfranklin As Object = TradingSimulator.franklin((ichart.countlist(0) - 1))
            ' For example, lastfranklin = -0.5 is above -0.7, so it runs and takes the first
            ' branch, calling startintradaysimulation(0.25, 1, 0).
            If lastfranklin < -0.7 Then
                TradingSimulator.holdclose = 0.01
                TradingSimulator.zeroclose = 0.01
                TradingSimulator.lossclose = 0.01
                Exit Function
            Else
                TradingSimulator.avgclose.Clear()
                TradingSimulator.holdclose = 0
                TradingSimulator.zeroclose = 0
                TradingSimulator.lossclose = 0
                TradingSimulator.zlist1.Clear()
                TradingSimulator.zlist2.Clear()
                TradingSimulator.zlist3.Clear()
                TradingSimulator.zlist4.Clear()
                TradingSimulator.zlist5.Clear()
                ' The thresholds are one tenth of the end-of-day ones. For example, lastfranklin = 1.2 is
                ' at or above 0.25, so it calls findzeroclose, then findholdclose(0.25), then
                ' startintradaysimulation(-0.01, 0, 0).
                If lastfranklin < 0 Then
                    TradingSimulator.startintradaysimulation(0.25, 1, 0)
                ElseIf (lastfranklin >= 0) And (lastfranklin < 0.25) Then
                    TradingSimulator.findzeroclose()
                    TradingSimulator.startintradaysimulation(0.25, 1, 0)
                ElseIf lastfranklin >= 0.25 Then
                    TradingSimulator.findzeroclose()
                    TradingSimulator.findholdclose(0.25)
                    TradingSimulator.startintradaysimulation(-0.01, 0, 0)
                End If
            End If
        Catch
        End Try
    End Function

    Private Sub ExplainBuyStopLossAndHoldToolStripMenuItem_Click(sender As Object, e As EventArgs)
        ' Shows fixed explanatory text only; no level is calculated here.
        MsgBox("These values are calculated by simulating future stock prices and estimating the corresponding value of Franklin Oscillator." & vbNewLine & vbNewLine & "Buy call is an estimation of the value of the stock when Franklin oscillator hits the zero line in upward direction." & vbNewLine & vbNewLine & "Stop loss is an estimation of the value of the stock when Franklin oscillator will hit the zero line in downward direction." & vbNewLine & vbNewLine & "Hold call is an estimation of the value of the stock when Franklin oscillator crosses +2.5 in upward direction in EOD" & vbNewLine & "and +0.25 in intraday. A small percentage variation can be expected between the simulated and actual results.", MsgBoxStyle.Information, "Explanation of buy, stop loss and hold levels")
    End Sub

    Private Sub ContextMenuStrip1_Opened(sender As Object, e As EventArgs) Handles ContextMenuStrip1.Opened
        ' The same six menu items are relabelled on every opening. When intra is above 0 they read
        ' as minute intervals with an end-of-day switch; otherwise they read as day-based
        ' intervals with an intraday switch.
        If intra > 0 Then
            ToolStripMenuItem3.Text = "1 minute"
            MonthToolStripMenuItem.Text = "2 minute"
            MonthsToolStripMenuItem1.Text = "5 minute"
            MonthsToolStripMenuItem.Text = "10 minute"
            YearToolStripMenuItem.Text = "15 minute"
            YearsToolStripMenuItem.Text = "End-of-Day"
        Else
            ToolStripMenuItem3.Text = "Daily"
            MonthToolStripMenuItem.Text = "Two days"
            MonthsToolStripMenuItem1.Text = "Weekly"
            MonthsToolStripMenuItem.Text = "Bi-weekly"
            YearToolStripMenuItem.Text = "Monthly"
            YearsToolStripMenuItem.Text = "Intraday"
        End If

    End Sub

    ''' <summary>
    ''' Runs on the worker thread. cancelsimulation is cleared first, so a cancel left over from an
    ''' earlier run does not stop this one.
    ''' </summary>
    Private Sub BackgroundWorker2_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker2.DoWork
        Try
            TradingSimulator.cancelsimulation = False
            ' An intra of 0 runs the end-of-day simulation and 1 runs the intraday one; any other
            ' value runs nothing.
            If intra = 0 Then
                runsimulation()
            ElseIf intra = 1 Then
                runintradaysimulation()
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Shows whatever levels TradingSimulator holds once the worker ends; if no simulation ran,
    ''' those are the earlier values.
    ''' </summary>
    Private Sub BackgroundWorker2_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker2.RunWorkerCompleted
        Try
            GroupBox1.Visible = True
            GroupBox1.BringToFront()
            ' Only intra = 0 gets the short-term title; every other value, including ones for
            ' which no simulation ran, is titled as intraday.
            If intra = 0 Then
                GroupBox1.Text = "Stort Term Call"
            Else
                GroupBox1.Text = "Intraday Call"
            End If
            Dim lastfranklin As Object = TradingSimulator.franklin((ichart.countlist(0) - 1))
            ' A latest value of exactly 0 counts as not yet bought. For example, 0 shows "Buy at",
            ' while 0.3 shows "Bought at".
            If lastfranklin > 0 Then
                Label15.Text = "Bought at: " & TradingSimulator.zeroclose
            Else
                Label15.Text = "Buy at: " & TradingSimulator.zeroclose
            End If
            Label16.Text = "Stop Loss " & TradingSimulator.lossclose
            Label17.Text = "Hold above " & TradingSimulator.holdclose
            ' With the OPTIONS database in intraday mode, the hold label is blanked while buy and
            ' stop loss are still shown.
            If database(numbase) = "OPTIONS" And intra = 1 Then
                Label17.Text = "  "
            End If
        Catch
        End Try
    End Sub

End Class
