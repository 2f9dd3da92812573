Public Class Form16
    ''' <summary>
    ''' Licence information. It shows the state that verify holds and sends a serial number and
    ''' password to verify.register. A registration that the server accepts is written to config.dat
    ''' by register itself, and the splash checks it when the program starts again.
    ''' </summary>
    Private Sub Form16_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If verify.active = 1 Then
            Label1.Text = "Licensed version."
        ElseIf verify.trialremaining > 0 Then
            Label1.Text = "Trial version: " & CStr(verify.trialremaining) & " days remaining."
        Else
            Label1.Text = "The trial could not be verified or has ended. Please activate a license."
        End If
        Label2.Text = verify.message
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' As with the licence check in the splash, a refused first call is tried again with
        ' test 1, and the answer of the last call is shown.
        Dim rowPair As KeyValuePair(Of Integer, String) = verify.register(TextBox1.Text, TextBox2.Text, 0)
        If rowPair.Key = 0 Then
            rowPair = verify.register(TextBox1.Text, TextBox2.Text, 1)
        End If
        Label5.Text = rowPair.Value
        If rowPair.Key = 1 Then
            MsgBox(rowPair.Value, vbInformation)
            Application.Restart()
        End If
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Try
            Process.Start(verify.purchaseurl)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Package.Show()
    End Sub
End Class
