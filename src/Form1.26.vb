' Runs a price-level simulation for the current chart on a background worker and shows its buy,
' stop-loss and hold results. It also sets the chart-interval menu labels and provides a button
' that stops refresh timers. The DoWork handler picks the end-of-day or intraday routine from
' intra. Each routine reads the franklin value at index countlist(0) - 1, resets or presets the
' shared TradingSimulator fields zeroclose, lossclose and holdclose, then calls its simulation.
' The completion handler reads those same shared fields back into Label15 to Label17.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Its DoWork handler runs one simulation, and its RunWorkerCompleted handler displays the
    ''' levels that the run left in TradingSimulator's shared fields.
    ''' </summary>
    Friend WithEvents BackgroundWorker2 As System.ComponentModel.BackgroundWorker

    Public Function runsimulation()
        Try
            ' All the thresholds below compare this one value. Below -8 no simulation runs and all
            ' three levels are preset to 0.01; for example, a = -10 leads the completion handler
            ' to show "Buy at: 0.01".
            Dim a = TradingSimulator.franklin(ichart.countlist(0) - 1)
            If a < -8 Then
                TradingSimulator.holdclose = 0.01
                TradingSimulator.zeroclose = 0.01
                TradingSimulator.lossclose = 0.01

            Else
                ' Only this branch clears avgclose and zlist6 to zlist10, so after the below -8
                ' branch they keep whatever the previous run left in them.
                TradingSimulator.avgclose.Clear()
                TradingSimulator.holdclose = 0
                TradingSimulator.zeroclose = 0
                TradingSimulator.lossclose = 0
                TradingSimulator.zlist6.Clear()
                TradingSimulator.zlist7.Clear()
                TradingSimulator.zlist8.Clear()
                TradingSimulator.zlist9.Clear()
                TradingSimulator.zlist10.Clear()
                ' Example: a = 1.2 falls in the middle band, so findzeroclose runs before
                ' startsimulation(2.5, 11, 0). A value of a = 3 also runs findholdclose(2.5) and
                ' then starts with -0.1 and 3 instead. A negative a calls startsimulation directly
                ' without findzeroclose.
                If a < 0 Then
                    TradingSimulator.startsimulation(2.5, 11, 0)
                ElseIf a >= 0 And a < 2.5 Then
                    TradingSimulator.findzeroclose()
                    TradingSimulator.startsimulation(2.5, 11, 0)
                ElseIf a >= 2.5 Then
                    TradingSimulator.findzeroclose()
                    TradingSimulator.findholdclose(2.5)
                    TradingSimulator.startsimulation(-0.1, 3, 0)
                End If
            End If
        Catch x As Exception
        End Try
    End Function

    ''' <summary>
    ''' Intraday counterpart of runsimulation, with the same flow but different values. The cutoffs
    ''' are -0.7 and 0.25 instead of -8 and 2.5. It clears zlist1 to zlist5 instead of zlist6 to
    ''' zlist10, and it calls startintradaysimulation.
    ''' </summary>
    Public Function runintradaysimulation()
        Try
            Dim a = TradingSimulator.franklin(ichart.countlist(0) - 1)
            If a < -0.7 Then
                TradingSimulator.holdclose = 0.01
                TradingSimulator.zeroclose = 0.01
                TradingSimulator.lossclose = 0.01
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
                If a < 0 Then
                    TradingSimulator.startintradaysimulation(0.25, 1, 0)

                ElseIf a >= 0 And a < 0.25 Then
                    TradingSimulator.findzeroclose()
                    TradingSimulator.startintradaysimulation(0.25, 1, 0)

                ElseIf a >= 0.25 Then
                    TradingSimulator.findzeroclose()
                    TradingSimulator.findholdclose(0.25)
                    TradingSimulator.startintradaysimulation(-0.01, 0, 0)
                End If
            End If
        Catch x As Exception

        End Try
    End Function

    Private Sub ExplainBuyStopLossAndHoldValuesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExplainBuyStopLossAndHoldValuesToolStripMenuItem.Click
        ' The +2.5 and +0.25 figures in this text match the hold thresholds passed to
        ' findholdclose in the two simulation methods.
        MsgBox("These values are calculated by simulating future stock prices and estimating the corresponding value of Franklin Oscillator." & vbCrLf & vbCrLf &
               "Buy call is an estimation of the value of the stock when Franklin oscillator hits the zero line in upward direction." & vbCrLf & vbCrLf &
               "Stop loss is an estimation of the value of the stock when Franklin oscillator will hit the zero line in downward direction." & vbCrLf & vbCrLf &
               "Hold call is an estimation of the value of the stock when Franklin oscillator crosses +2.5 in upward direction in EOD" & vbCrLf &
               "and +0.25 in intraday. A small percentage variation can be expected between the simulated and actual results.", MsgBoxStyle.Information, "Explanation of buy, stop loss and hold levels")

    End Sub

    Private Sub ContextMenuStrip1_Opened(sender As Object, e As EventArgs) Handles ContextMenuStrip1.Opened


        ' Any positive intra gives the intraday interval labels, while zero or a negative value
        ' gives the end-of-day ones; the last item's text names the other mode.
        If intra > 0 Then
            With ToolStripMenuItem3
                .Text = "1 minute"
            End With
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


    Private Sub BackgroundWorker2_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker2.DoWork

        Try
            ' Set before the mode check, so it is reset even when intra is neither 0 nor 1 and no
            ' simulation runs.
            TradingSimulator.cancelsimulation = False


            ' Only 0 and 1 start a simulation; any other value of intra leaves the shared levels
            ' as they were.
            If intra = 0 Then
                runsimulation()
            ElseIf intra = 1 Then
                runintradaysimulation()
            End If

        Catch x As Exception

        End Try

    End Sub


    Private Sub BackgroundWorker2_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker2.RunWorkerCompleted
        Try
            ' When a cancellation was requested, no results are shown and GroupBox1 keeps its
            ' previous state.
            If BackgroundWorker2.CancellationPending Then
                Exit Sub
            End If

            GroupBox1.Visible = True
            GroupBox1.BringToFront()

            If intra = 0 Then
                GroupBox1.Text = "Stort Term Call"
            Else
                GroupBox1.Text = "Intraday Call"
            End If

            ' The value is read again here rather than passed on from DoWork. A positive value
            ' labels the zero-cross level as already bought, while zero or below labels it as a
            ' level to buy at.
            Dim a = TradingSimulator.franklin(ichart.countlist(0) - 1)
            If a > 0 Then
                Label15.Text = "Bought at: " & TradingSimulator.zeroclose
            Else
                Label15.Text = "Buy at: " & TradingSimulator.zeroclose
            End If
            Label16.Text = "Stop Loss " & TradingSimulator.lossclose
            Label17.Text = "Hold above " & TradingSimulator.holdclose
        Catch x As Exception

        End Try
    End Sub


    Private Sub ToolStripButton51_Click(sender As Object, e As EventArgs) Handles ToolStripButton51.Click

        Try

            ' Each active timer is switched off, and its matching view is redrawn once by calling
            ' the handler or routine directly, so the display keeps its last state without further
            ' refreshes.
            If Timer1.Enabled = True Then
                Timer1.Enabled = False
                GraphToolStripMenuItem_Click(Me, e)
            End If
            If Timer2.Enabled = True Then
                Timer2.Enabled = False
                GraphToolStripMenuItem1_Click(Me, e)
            End If
            If Timer3.Enabled = True Then
                Timer3.Enabled = False
                ' Which table is redrawn depends on the loaded file name; any other name only
                ' stops the timer.
                If filename = "portfolio.xml" Then
                    TableToolStripMenuItem_Click(Me, e)
                ElseIf filename = "watchlist.xml" Then
                    TableToolStripMenuItem1_Click(Me, e)
                End If

            End If

            If Timer4.Enabled = True Then
                Timer4.Enabled = False
                createcharts(currentsymbol, currentname)
            End If

            If Timer5.Enabled = True Then
                Timer5.Enabled = False
                plotintraday(nplot, 0, 0, 0)
            End If
        Catch ex As Exception

        End Try

    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The base Dispose in the Finally block runs even if disposing the components throws.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
