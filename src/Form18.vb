''' <summary>
''' Stock screener for Form13. It sets what Form13.stocker reads (stock or watch list, daily or
''' intraday data and its period, the rank order of checkme.ranklist) and starts
''' Form13.scannersetup(2, 0); filter1 and filter2 keep that call for the automatic re-scan of
''' Timer6 every scaninterval minutes. The signals follow the type chosen in Form13 (tradetype).
''' </summary>
Public Class Form18

    Private Sub Form18_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RadioButton3_CheckedChanged(Me, e)
        ComboBox2.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' The period index is Form13.scanperiod: daily 0 and 1, intraday 0, 1 and 2.
    ''' </summary>
    Private Sub RadioButton3_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton3.CheckedChanged
        ComboBox1.Items.Clear()
        If RadioButton3.Checked Then
            ComboBox1.Items.AddRange(New Object() {"Daily, 3 years", "Weekly, 12 years"})
        Else
            ComboBox1.Items.AddRange(New Object() {"1 minute, 3 days", "2 minutes, 6 days", "5 minutes, 7 days"})
        End If
        ComboBox1.SelectedIndex = 0
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Form13.scanlist = If(RadioButton2.Checked, 1, 0)
        Form13.scantype = If(RadioButton3.Checked, 1, 0)
        Form13.scanperiod = ComboBox1.SelectedIndex
        checkme.rankby = ComboBox2.SelectedIndex
        Form13.rankstocks = CheckBox1.Checked
        Form13.autoscan = CheckBox2.Checked
        Form13.scaninterval = NumericUpDown1.Value
        Form13.filter1 = 2
        Form13.filter2 = 0
        If Form13.scannersetup(Form13.filter1, Form13.filter2) = 1 Then Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Close()
    End Sub
End Class
