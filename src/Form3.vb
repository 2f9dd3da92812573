''' <summary>
''' Stock screener for Form1 (Yahoo). A Franklin value range starts Form1.scannersetup(1, "a,b")
''' with checkme.trend 0; a rising trend starts scannersetup(2, 0) with checkme.trend 1 and the
''' strength (% per day) and number of days that checkme.result reads.
''' </summary>
Public Class Form3

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim started As Object
        Form1.rankstocks = CheckBox1.Checked
        If RadioButton1.Checked Then
            checkme.trend = 0
            started = Form1.scannersetup(1, TextBox1.Text)
        Else
            checkme.trend = 1
            checkme.strength = NumericUpDown1.Value
            checkme.ndays = NumericUpDown2.Value
            started = Form1.scannersetup(2, 0)
        End If
        If started = 1 Then Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Close()
    End Sub
End Class
