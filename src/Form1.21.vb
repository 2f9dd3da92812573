' Builds the buylist table. It reads the stock entries stored under the database(numbase) tag in
' buylist.xml, gets a recent quote for each symbol through ichart, and binds one Stringvalue6 row
' per stock to DataGridView1, padded with blank rows down the screen. The file is read twice:
' first to count entries and seed the shared buylist and buyname lists, then to build rows while
' ToolStripProgressBar2 advances. Timers are stopped during the refresh and only Timer3 is turned
' back on. After binding, rows are coloured by gain or loss and price cells are shortened.
Imports System.Xml
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Any exception outside the inner Try blocks ends in the message at the bottom. This includes
    ''' a missing or malformed buylist.xml, or an entry without a symbol, name, date or price
    ''' element.
    ''' </summary>
    Private Sub TableToolStripMenuItem3_Click(sender As Object, e As EventArgs) Handles TableToolStripMenuItem3.Click
        Dim respcode As [Object]
        Dim daysheld

        Dim rownumber As Integer = 0
        Dim Datalist As New List(Of Stringvalue6)
        Dim buysymbol As New ArrayList
        Dim buynamelist As New ArrayList
        Dim buydatelist As New ArrayList
        Dim buypricelist As New ArrayList
        buysymbol.Clear()
        buynamelist.Clear()
        buydatelist.Clear()
        buypricelist.Clear()
        Try

            ' Timers are switched off so they cannot fire while the grid is rebuilt; the same set
            ' is switched off again at the end, except Timer3.
            Timer1.Enabled = False
            timer2.enabled = False
            Timer3.Enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False
            splitTimeroff()

            ' This first pass only collects the four fields. Its count sets the progress scale and
            ' decides the empty-list branch.
            _xmlDocument.Load("buylist.xml")
            Dim xnNodes As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
            For Each xn As XmlNode In xnNodes
                buysymbol.Add(xn("symbol").InnerText)
                buynamelist.Add(xn("name").InnerText)
                buydatelist.Add(xn("date").InnerText)
                buypricelist.Add(xn("price").InnerText)
            Next xn

            news = 0

            ' With no entries the grid is still bound to blank rows, one per 22 pixels of screen
            ' height plus one. A 1080-pixel screen gives Int(49.09)=49, so the loop adds 50 rows.
            If buysymbol.Count = 0 Then
                XyChartNETCtl.BringToFront()
                DataGridView1.BringToFront()
                ToolStripProgressBar2.Value = 0
                ToolStripProgressBar2.Visible = False
                DataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                For i = 0 To Int(Screen.PrimaryScreen.Bounds.Height / 22)
                    Datalist.Add(New Stringvalue6(" ", " ", " ", " ", " ", " ", " ", " ", " ", " ", ""))
                Next
                DataGridView1.DataSource = Datalist
                filename = "buylist.xml"
                DataGridView1.CurrentCell.Selected = False
                tabletop = 1
                showstrip(3)
                MsgBox("No stocks found in your buylist")
                DataGridView1.Enabled = True
                Exit Sub
            End If

            ' The shared buylist and buyname lists are seeded only while buylist is empty, so a
            ' later call keeps what they already hold even if the file changed.
            If buylist.Count = 0 Then
                buylist.AddRange(buysymbol)
                buyname.AddRange(buynamelist)
            End If

            ' The status label width depends on whether ToolStripProgressBar1 is showing, leaving
            ' room for it when it is.
            With ToolStripStatusLabel1
                If ToolStripProgressBar1.Visible Then
                    .Width = (ClientRectangle.Width - ToolStripProgressBar1.Width) / 2 + 50
                Else
                    .Width = ClientRectangle.Width / 2 + 150
                End If
            End With

            ToolStripStatusLabel2.Text = ""

            ToolStripProgressBar2.Minimum = 0
            ToolStripProgressBar2.Maximum = 100
            ToolStripProgressBar2.Value = 0
            ToolStripProgressBar2.Visible = True
            XyChartNETCtl.Enabled = False
            XyChartNETCtl.BringToFront()
            DataGridView1.BringToFront()
            Dim i1 As Integer = 0
            _xmlDocument.Load("buylist.xml")
            Dim xnNodes2 As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
            For Each xn2 As XmlNode In xnNodes2
                ' Progress is the share of entries already handled: with 4 entries, the third
                ' (i1=2) shows 50.
                ToolStripProgressBar2.Value = (i1 / buysymbol.Count) * 100
                Dim symbol = xn2("symbol").InnerText
                Dim name = xn2("name").InnerText
                ' The stored date is split on "/" and rebuilt as parts 2-0-1 for CDate. Fewer than
                ' three parts or an unparseable result falls back to today.
                Dim dd = xn2("date").InnerText.Split("/")
                Dim date0 As Date
                Try
                    date0 = CDate(dd(2) & "-" & dd(0) & "-" & dd(1))
                Catch ex As Exception
                    date0 = CDate(Date.Today.Year & "-" & Date.Today.Month & "-" & Date.Today.Day)
                End Try

                Dim price = xn2("price").InnerText
                ' Onemonth is used only when yahooresponse is set and buylist holds fewer than six
                ' symbols. Otherwise a "5d"/"1d" request is made. Either result is checked against
                ' 200 below.
                If yahooresponse = True And buylist.Count < 6 Then
                    respcode = Onemonth(symbol)
                Else
                    respcode = ichart.YahooPartner(symbol, "5d", "1d")
                End If


                If respcode = 200 Then
                    '200 is ok and include nodata from yahoo
                    Dim lastindex
                    ' The last index of the fetched lists is used for date, close, high and low
                    ' alike.
                    lastindex = ichart.countlist(0) - 1
                    Dim quotedate As Date = ichart.datelst(lastindex)
                    Dim quotetime As Date
                    Try
                        ' Falls back to the quote date when timelst has no usable value at that
                        ' index.
                        quotetime = timelst(lastindex)
                    Catch
                        quotetime = quotedate
                    End Try


                    Try
                        ' Days held counts both ends: buying on the quote day gives 1, and buying
                        ' three days earlier gives 4.
                        daysheld = quotedate.ToOADate - date0.ToOADate + 1
                    Catch
                        daysheld = 0
                    End Try

                    Dim close As Object = ichart.closelst(lastindex)

                    Dim lastopen As Object = ichart.previousopen()
                    If Object.Equals(lastopen, "N/A") Then lastopen = Nothing

                    Dim high As Object = ichart.highlst(lastindex)
                    Dim low As Object = ichart.lowlst(lastindex)
                    Dim changepercent As Object = ichart.percentchange()
                    Dim change As Object

                    ' On day one, change is measured against previousopen instead of the purchase
                    ' price. For example, open 100 and close 103 gives Round(0.03,3)*100 = 3.
                    ' Without an open, open and percent show N/A and change is 0.
                    If daysheld = 1 Then
                        Try
                            If lastopen IsNot Nothing Then
                                change = Math.Round((close - lastopen) / lastopen, 3) * 100
                            Else
                                lastopen = "N/A"
                                changepercent = "N/A"
                                change = 0
                            End If
                        Catch
                            change = 0
                        End Try
                    Else
                        If lastopen Is Nothing Then
                            lastopen = "N/A"
                            changepercent = "N/A"
                        End If
                        ' Otherwise change is measured against the stored purchase price. Price
                        ' 100 and close 110 gives Round(0.1,3)*100 = 10, which is shown as 10%.
                        change = Math.Round((close - price) / price, 3) * 100

                    End If

                    Datalist.Add(New Stringvalue6(symbol, name, date0, price, daysheld, quotetime, close, high, low, changepercent, change & "%"))
                Else
                    ' A fetch that does not return 200 still lists the stock with its stored
                    ' fields and N/A quote values.
                    Datalist.Add(New Stringvalue6(symbol, name, date0, price, "N/A", "N/A", "N/A", "N/A", "N/A", "0%", "0%"))
                End If

                i1 += 1
            Next xn2


            DataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            Dim fillercount
            ' Filler rows pad the grid at 22 pixels per row. With 10 stocks on a 1080-pixel
            ' screen, Int((1080-220)/22)=39, so the loop adds 40 rows. If the stocks already
            ' exceed the height, 16 rows are added.
            If i1 * 22 <= Screen.PrimaryScreen.Bounds.Height Then
                fillercount = Int((Screen.PrimaryScreen.Bounds.Height - i1 * 22) / 22)
            Else
                fillercount = 15
            End If

            For i = 0 To fillercount
                Datalist.Add(New Stringvalue6(" ", " ", " ", " ", " ", " ", " ", " ", " ", " ", ""))
            Next
            DataGridView1.DataSource = Datalist

            ' All eleven bound columns are locked against in-place editing.
            DataGridView1.Columns(0).ReadOnly = True
            DataGridView1.Columns(1).ReadOnly = True
            DataGridView1.Columns(2).ReadOnly = True
            DataGridView1.Columns(3).ReadOnly = True
            DataGridView1.Columns(4).ReadOnly = True
            DataGridView1.Columns(5).ReadOnly = True
            DataGridView1.Columns(6).ReadOnly = True
            DataGridView1.Columns(7).ReadOnly = True
            DataGridView1.Columns(8).ReadOnly = True
            DataGridView1.Columns(9).ReadOnly = True
            DataGridView1.Columns(10).ReadOnly = True

            DataGridView1.Columns(7).DisplayIndex = 7
            DataGridView1.Columns(8).DisplayIndex = 8
            DataGridView1.Columns(9).DisplayIndex = 9
            DataGridView1.Columns(10).DisplayIndex = 10

            ' Row shading comes from the change column. A stock held one day is green whatever the
            ' sign; otherwise the row is red below zero, green above zero and pale yellow at zero.
            ' Only the first i1 rows hold stocks, and a row whose comparison throws stays
            ' unshaded.
            For i = 0 To i1 - 1
                Dim Rowstring As String = DataGridView1.Rows(i).Cells(10).Value
                Try
                    If Convert.ToString(DataGridView1.Rows(i).Cells(4).Value) = "1" Then

                        DataGridView1.Rows(i).DefaultCellStyle.BackColor = Color.FromArgb(230, 255, 230)
                    ElseIf Rowstring.Replace("%", "") < 0 Then

                        DataGridView1.Rows(i).DefaultCellStyle.BackColor = Color.FromArgb(255, 215, 215)
                    ElseIf Rowstring.Replace("%", "") > 0 Then

                        DataGridView1.Rows(i).DefaultCellStyle.BackColor = Color.FromArgb(230, 255, 230)
                    ElseIf Rowstring.Replace("%", "") = 0 Then

                        DataGridView1.Rows(i).DefaultCellStyle.BackColor = Color.FromArgb(255, 255, 225)

                    End If
                Catch
                End Try
            Next

            ' The percent-change cell is blue at zero or above and red below. N/A text fails the
            ' comparison and keeps the row colour.
            For i = 0 To i1 - 1
                Dim Rowstring As String = DataGridView1.Rows(i).Cells(9).Value
                Try
                    If Rowstring.Replace("%", "") >= 0 Then

                        DataGridView1.Rows(i).Cells(9).Style.BackColor = Color.LightBlue
                    ElseIf Rowstring.Replace("%", "") < 0 Then

                        DataGridView1.Rows(i).Cells(9).Style.BackColor = Color.FromArgb(255, 215, 215)
                    End If

                Catch
                End Try
            Next

            ' Close, high and low text is cut to six characters, so 123.4567 shows as 123.45. This
            ' is a character cut, not rounding.
            For i = 0 To i1 - 1
                Try

                    If DataGridView1.Rows(i).Cells(6).Value.ToString.Length > 6 Then
                        DataGridView1.Rows(i).Cells(6).Value = DataGridView1.Rows(i).Cells(6).Value.ToString.Substring(0, 6)
                    End If

                    If DataGridView1.Rows(i).Cells(7).Value.ToString.Length > 6 Then
                        DataGridView1.Rows(i).Cells(7).Value = DataGridView1.Rows(i).Cells(7).Value.ToString.Substring(0, 6)
                    End If

                    If DataGridView1.Rows(i).Cells(8).Value.ToString.Length > 6 Then
                        DataGridView1.Rows(i).Cells(8).Value = DataGridView1.Rows(i).Cells(8).Value.ToString.Substring(0, 6)
                    End If

                Catch
                End Try
            Next

            ' ListBox2 is refilled from the shared buyname list, not from this file read.
            ListBox2.Items.Clear()
            For Each buyn In buyname
                ListBox2.Items.Add(buyn)
            Next

            ' filename and tabletop mark that the grid now shows the buylist, and Timer3 is the
            ' only timer left running.
            filename = "buylist.xml"
            Timer3.Enabled = True
            ContextMenuStrip2.Items.Item(6).Enabled = True
            DataGridView1.CurrentCell.Selected = False
            XyChartNETCtl.Enabled = True
            Timer1.Enabled = False
            timer2.enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False
            clearselect()
            showstrip(3)
            tabletop = 1
            Label1.Visible = False
            Label2.Visible = False
            DataGridView1.Enabled = True
            ToolStripProgressBar2.Value = 100
            ToolStripProgressBar2.Visible = False
            ToolStripStatusLabel2.Text = "Last update " & Now.ToLocalTime
        Catch ex As Exception
            ' On failure the table view is still selected and the progress bar hidden, but
            ' Datalist is not bound here.
            showstrip(3)
            tabletop = 1

            MsgBox("The buylist file could be empty or has some error. If this error persists, you can recreate the buylist.", vbExclamation)

            ToolStripProgressBar2.Value = 100
            ToolStripProgressBar2.Visible = False
            ToolStripStatusLabel2.Text = "Last update " & Now.ToLocalTime

        End Try

    End Sub


End Class
