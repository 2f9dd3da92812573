Imports System.Xml
''' <summary>
''' "Add to tradebook" for Form1, Form4 and Form13: appends one finished trade to tradebook.xml as an
''' element named by dbase under the document root, in the layout the tradebook views read, then
''' refreshes the lists of the window that opened it.
''' </summary>
Public Class Form9
    Dim xd As New XmlDocument
    Public dbase As String
    Public currentname, currentsymbol

    Private Sub Form9_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Label1.Text = "Add " & currentname & " to Tradebook"
        ' As in Form14, the chart's latest bar prefills the dates, its low the buy price and its
        ' high the sell price. Without a chart the boxes stay empty.
        Try
            Dim last As Integer = ichart.countlist(0) - 1
            TextBox1.Text = Decimal.Round(CDec(ichart.lowlst(last)), 2)
            TextBox2.Text = Decimal.Round(CDec(ichart.highlst(last)), 2)
            DateTimePicker1.Value = CDate(ichart.datelst(last))
            DateTimePicker2.Value = DateTimePicker1.Value
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Not IsNumeric(TextBox1.Text) Or Not IsNumeric(TextBox2.Text) Then
            MsgBox("Invalid input. The price should be a number.", vbExclamation)
            Exit Sub
        End If
        If Not IsNumeric(TextBox3.Text) Then
            MsgBox("Invalid input. The quantity should be an Integer.", vbExclamation)
            Exit Sub
        End If
        Try
            ' Month/day/year with no zero padding, which the tradebook views split on "/".
            Dim dt1 As String = DateTimePicker1.Value.Month & "/" & DateTimePicker1.Value.Day & "/" & DateTimePicker1.Value.Year
            Dim dt2 As String = DateTimePicker2.Value.Month & "/" & DateTimePicker2.Value.Day & "/" & DateTimePicker2.Value.Year
            ' The whole quantity bought is sold, so it goes to both quantities.
            Dim quantity As Integer = CInt(TextBox3.Text)
            ' InnerXml parses the text as markup, so a bare & would fail to parse.
            Dim writeout As Object = "<" & dbase & ">" & vbNewLine & vbTab & "<symbol>" & currentsymbol.Replace("&", "&amp;") & "</symbol>" & vbNewLine & vbTab & _
                "<name>" & currentname.Replace("&", "&amp;") & "</name>" & vbNewLine & vbTab & _
                "<buydate>" & dt1 & "</buydate>" & vbNewLine & vbTab & _
                "<buyprice>" & CDec(TextBox1.Text) & "</buyprice>" & vbNewLine & vbTab & _
                "<buyquantity>" & quantity & "</buyquantity>" & vbNewLine & vbTab & _
                "<selldate>" & dt2 & "</selldate>" & vbNewLine & vbTab & _
                "<sellprice>" & CDec(TextBox2.Text) & "</sellprice>" & vbNewLine & vbTab & _
                "<sellquantity>" & quantity & "</sellquantity>" & vbNewLine & _
                "  </" & dbase & ">"
            xd.Load("tradebook.xml")
            Dim descriptions As XmlDocumentFragment = xd.CreateDocumentFragment()
            descriptions.InnerXml = writeout
            xd.DocumentElement.AppendChild(descriptions)
            xd.Save("tradebook.xml")
            ' Form4 keeps Form1 visible but disabled while it is open, and Form1 and Form13 are
            ' never open together, so this finds the window that opened the dialog.
            If Form1.Visible And Form1.Enabled Then
                Form1.refreshlist()
            ElseIf Form4.Visible Then
                Form4.refreshlist()
            ElseIf Form13.Visible Then
                Form13.refreshlist()
            End If
            Me.Close()
        Catch ex As Exception
            MsgBox("Unable to add " & currentname & " to tradebook.", MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub
End Class
