''' <summary>
''' Form13's backtest: takes the chart back the chosen number of bars and starts Timer10, whose
''' ticks walk it forward one bar at a time. Form13 also calls Button1_Click without showing the
''' form for the tutorial run (backtips = 1); the designer's 100 bars then cover the tutorial's 88
''' messages, one a tick.
''' </summary>
Public Class Form17

    Public Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            ' Form13 draws from bar 80 on and its signals need 80 bars before that, so a chart of
            ' 500 bars can go back at most 340.
            Dim bars As Integer = Math.Min(CInt(NumericUpDown1.Value), ichart.countlist(0) - 160)
            If bars > 0 Then
                ' offsetrecords hides the last bars from the chart and stepback moves the signals
                ' back as far; each Timer10 tick takes one off both until they reach 0.
                Form13.stepback = bars
                Form13.offsetrecords = bars
                Form13.Button13.Image = My.Resources.pause
                Form13.Timer10.Enabled = True
            End If
            Me.Close()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub
End Class
