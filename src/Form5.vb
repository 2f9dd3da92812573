Imports System.Xml
''' <summary>
''' Opens a local (MetaStock) database in Form4. Form1 and Form4 set dbase and ndbase and show
''' this window; the database's folders are the eod and intraday children of its element under
''' database in database.xml.
''' </summary>
Public Class Form5
    Dim xd As New XmlDocument
    Public dbase As String
    Public ndbase As Integer

    Private Sub Form5_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Label1.Text = "Open database " & dbase
            xd.Load("database.xml")
            Dim db As XmlNode = xd.GetElementsByTagName("database").Item(0).Item(dbase)
            TextBox1.Text = db.Item("eod").InnerText
            TextBox2.Text = db.Item("intraday").InnerText
        Catch ex As Exception
            ' A database without stored folders leaves the boxes empty; Form4 then reports the
            ' folders as not valid.
        End Try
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
