''' <summary>
''' Opens a local (MetaStock) database in Form4. Form1 and Form4 set dbase and ndbase and show
''' this window; the database's folders are the eod and intraday children of its element under
''' database in database.xml.
''' </summary>
Public Class Form5
    Public dbase As String
    Public ndbase As Integer

    Private Sub Form5_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Label1.Text = "Open database " & dbase
        ' A database without stored folders leaves the boxes empty; Form4 then reports the
        ' folders as not valid.
        TextBox1.Text = Form8.folder(dbase, "eod")
        TextBox2.Text = Form8.folder(dbase, "intraday")
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            Form4.numbase = ndbase
            Form4.eoddir = TextBox1.Text
            Form4.realdir = TextBox2.Text
            If RadioButton2.Checked Then
                Form4.charttype = 2
            Else
                Form4.charttype = 1
            End If
            ' An open Form4 switches to the database; otherwise Form4 opens over Form1, which its
            ' FormClosing enables again.
            If Form4.Visible Then
                Form4.showbase()
            Else
                Form1.Enabled = False
                Form4.Show()
            End If
            Me.Close()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub
End Class
