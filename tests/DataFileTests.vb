Public Class DataFileTests

    Public Sub New()
        ' The program reads its data files from the working folder; the build copies them beside it.
        Directory.SetCurrentDirectory(AppDomain.CurrentDomain.BaseDirectory)
    End Sub

    <Fact>
    Public Sub ShippedConfigIsATrialRecordWithAnEmptySerial()
        Dim fields As String() = LorveRio.verify.ReadfromConfig().Split(";"c)
        Assert.Equal("", fields(Array.IndexOf(fields, "serial") + 1))
    End Sub

    <Fact>
    Public Sub Form16ShowsWhyAnEmptySerialIsRefused()
        Dim form As New LorveRio.Form16
        form.Show()
        form.TextBox1.Text = ""
        form.Button1.PerformClick()
        Assert.Equal("Unable to complete activation on this computer.", form.Label5.Text)
        form.Close()
    End Sub

End Class
