''' <summary>
''' Stock screener for Form4 (MetaStock folders). Real-time data (Form4.scantype 0) takes a single
''' cutoff from 0 to -10, end-of-day data (scantype 1) a range "a,b" from -10 to 10; a rising trend
''' starts scannersetup(2, 0). The type and value are kept in Form4.filter1/filter2 for the
''' automatic re-scan of Timer6 every scaninterval minutes.
''' </summary>
Public Class Form6
    Public realdir, eoddir As Object
    Public eodscan As Boolean

    Private Sub Form6_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' A data type is offered only when Form4 has a folder for it.
        RadioButton1.Enabled = realdir <> ""
        RadioButton2.Enabled = eoddir <> ""
        RadioButton2.Checked = RadioButton2.Enabled And (eodscan Or Not RadioButton1.Enabled)
        RadioButton1.Checked = Not RadioButton2.Checked
        Button1.Enabled = RadioButton1.Enabled Or RadioButton2.Enabled
    End Sub

    Private Sub RadioButton2_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton2.CheckedChanged
        If RadioButton2.Checked Then
            RadioButton3.Text = "Franklin value between (a,b from -10 to 10)"
            TextBox1.Text = "-2,2"
        Else
            RadioButton3.Text = "Franklin value near (0 to -10)"
            TextBox1.Text = "-2"
        End If
        ' The real-time trend scan uses fixed steps (3 days above 3%).
        NumericUpDown1.Enabled = RadioButton2.Checked
        NumericUpDown2.Enabled = RadioButton2.Checked
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Form4.scantype = If(RadioButton2.Checked, 1, 0)
        checkme.trend = If(RadioButton4.Checked, 1, 0)
        checkme.strength = NumericUpDown1.Value
        checkme.ndays = NumericUpDown2.Value
        Form4.filter1 = If(RadioButton4.Checked, 2, 1)
        Form4.filter2 = TextBox1.Text
        Form4.rankstocks = CheckBox1.Checked
        Form4.autoscan = CheckBox2.Checked
        Form4.scaninterval = NumericUpDown3.Value
        If Form4.scannersetup(Form4.filter1, Form4.filter2) = 1 Then Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Close()
    End Sub
End Class
