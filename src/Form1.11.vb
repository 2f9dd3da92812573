' Keeps a watchlist stored in watchlist.xml and shows it on the form, and draws a chart of how
' each watchlisted stock has moved since it was added. The delete handler edits the XML file and
' then rebuilds the parallel watchsymbol and watchname lists and ListBox6 from the file, so all
' three keep the file's node order. The graph handler reads the same nodes, fetches recent closes
' through ichart and writes one x/y column pair per stock into DataArray. Timer2 calls the graph
' handler again on each tick, and the cell-painting handler draws an icon in the grid's corner
' cell.
Imports System.Xml
Imports XYChartNet.XYChartNETCtl

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    Private Sub DeleteFromWatchlistToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteFromWatchlistToolStripMenuItem.Click
        ' The first pass only sets check to 1 when a node's symbol equals currentsymbol, so that
        ' the user is asked to confirm only for a stock that is really listed.
        Dim check As Integer = 0
        Try
            _xmlDocument.Load("watchlist.xml")
            Dim xmln As XmlNodeList =
           _xmlDocument.GetElementsByTagName(database(numbase))
            For Each node As XmlNode In xmln
                Dim matched As Boolean = String.Equals(currentsymbol, node.Item("symbol").InnerText)

                If matched = True Then
                    check = 1
                    Exit For
                End If
            Next

            If check = 1 Then


                ' Or-ing AbortRetryIgnore (2) into YesNoCancel (3) still gives 3, so the box shows
                ' Yes, No and Cancel. Result 7 is No and 2 is Cancel, and both leave the file
                ' untouched.
                Dim G = MsgBox("Do you wish to delete stock " & currentname & " from your watchlist?", vbYesNoCancel Or _
               MsgBoxStyle.Question Or MsgBoxStyle.AbortRetryIgnore)

                If G = 7 Then

                    Exit Sub

                End If

                If G = 2 Then

                    Exit Sub

                End If

                ' The document is loaded again before removing, so the removal works on what is on
                ' disk at this moment. Only the first matching node is removed, and the file is
                ' saved straight after.
                _xmlDocument.Load("watchlist.xml")
                Dim xmln1 As XmlNodeList = _
               _xmlDocument.GetElementsByTagName(database(numbase))

                For Each node As XmlNode In xmln1

                    Dim matched As Boolean = String.Equals(currentsymbol, node.Item("symbol").InnerText)
                    If matched = True Then
                        node.ParentNode.RemoveChild(node)
                        _xmlDocument.Save("watchlist.xml")
                        Exit For
                    End If
                Next

                ' The lists are cleared and refilled from the saved file rather than having one
                ' entry removed, so their indices keep matching the XML node order that the graph
                ' handler relies on.
                watchsymbol.Clear()
                watchname.Clear()
                ListBox6.Items.Clear()

                _xmlDocument.Load("watchlist.xml")
                Dim xmln2 As XmlNodeList = _
               _xmlDocument.GetElementsByTagName(database(numbase))
                For Each node As XmlNode In xmln2
                    ListBox6.Items.Add(node.Item("name").InnerText)
                    watchsymbol.Add(node.Item("symbol").InnerText)
                    watchname.Add(node.Item("name").InnerText)
                Next

                MsgBox("The stock " & currentname & " removed from your watchlist")

            ElseIf check = 0 Then

                MsgBox("Stock " & currentname & " not found in your watchlist")
                Exit Sub

            End If

        Catch ex As Exception
            MsgBox("Error! The data is likely corrupted", vbCritical)
        End Try
    End Sub


    ''' <summary>
    ''' Builds the watchlist chart. It stops the other timers, sets up one two-sample profile per
    ''' watched symbol, fills DataArray from the XML nodes and ichart data, and then turns on Timer2
    ''' so the chart is redrawn.
    ''' </summary>
    Private Sub GraphToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GraphToolStripMenuItem1.Click
        Dim speriod As Integer


        speriod = 2


        Try
            Dim symbolx
            Dim namex
            Dim datex As Date
            Dim pricex

            If watchsymbol.Count = 0 Then
                MsgBox("No stocks found in your watchlist")
                Exit Sub

            End If

            news = 0

            Timer1.Enabled = False
            Timer2.Enabled = False
            Timer3.Enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False
            splitTimeroff()
            Label3.Visible = False

            XyChartNETCtl.Enabled = False

            With ToolStripStatusLabel1
                If ToolStripProgressBar1.Visible = True Then
                    ' Sizes the status label from the client width. At width 800 with a 100-wide
                    ' progress bar this gives (800-100)/2+50 = 400; with no bar it gives 800/2+150
                    ' = 550.
                    .Width = CInt((Me.ClientRectangle.Width - ToolStripProgressBar1.Width) / 2 + 50)
                Else
                    .Width = CInt(Me.ClientRectangle.Width / 2 + 150)
                End If
            End With

            With XyChartNETCtl
                ' The number of profiles comes from watchsymbol, but the loop below walks the XML
                ' nodes, so the two counts are expected to be the same.
                .NumProfiles = watchsymbol.Count
                .NumXScales = 1
                .NumYScales = 1
                .YStacking = False

                .Title.Label = "Watchlist Status"

                .XAxis(0).Scale.Label = "Days since adding to watchlist"
                .XAxis(0).Scale.FormatStyle = XYChartNETCtl.FormatStyles.Decimal
                .XAxis(0).Scale.ScaleMode = XYChartNETCtl.ScaleModes.AutoMaxMin


                .YAxis(0).Scale.ScaleMode = XYChartNETCtl.ScaleModes.AutoMaxMin
                .YAxis(0).Scale.LabelVertical = "Total percentage change [%]"

                Dim I As Integer
                For I = 0 To watchsymbol.Count - 1
                    .Profile(I).NumSamples = speriod
                Next
                Dim J As Integer
                For J = 0 To watchsymbol.Count - 1
                    .Profile(J).Label = watchsymbol(J)
                Next
                Dim K As Integer
                For K = 0 To watchsymbol.Count - 1
                    .Profile(K).LineWidth = WidthOptions.Width3
                Next
                Dim wi As Integer
                Dim randomColor1 As Random = New Random()
                Dim colorstring() As String

                colorstring = New String() {"blue", "red", "green", "black", "brown", "deepskyblue", "indigo", "lime", "magenta", "gray", "cyan", "pink", "tan", "yellow", "orange", "olive", _
                                              "lavender", "gold", "purple", "lightgreen", _
                                              "orchid", "khaki", _
                                              "turquoise", "darkblue", "darkcyan", "darkgray", "darkmagenta", "darkorange", "darkred"}

                ' The first profiles take fixed named colours by index, and later ones get a
                ' random opaque colour.
                For wi = 0 To watchsymbol.Count - 1
                    If wi < 27 Then
                        .Profile(wi).LineColor = Color.FromName(colorstring(wi))
                    Else
                        .Profile(wi).LineColor = Color.FromArgb(255, randomColor1.Next(0, 255), randomColor1.Next(0, 255), randomColor1.Next(0, 255))
                    End If


                Next


                ' DataArray has rows 0 to NumSamples, which is rows 0 to 2 here. Profile p uses
                ' column 2p for x and 2p+1 for y, so with 3 symbols the columns run from 0 to 5
                ' and the second profile uses columns 2 and 3.
                ReDim DataArray(.Profile(0).NumSamples, 2 * .NumProfiles - 1)

            End With


            ToolStripStatusLabel2.Text = ""

            ToolStripProgressBar2.Minimum = 0
            ToolStripProgressBar2.Maximum = 100
            ToolStripProgressBar2.Value = 0
            ToolStripProgressBar2.Visible = True
            Dim mi As Integer = 0
            Dim count As Integer = 0
            _xmlDocument.Load("watchlist.xml")
            Dim xmln As XmlNodeList = _
           _xmlDocument.GetElementsByTagName(database(numbase))
            For Each node As XmlNode In xmln

                ' The progress value is taken before each node is processed. With 4 symbols, the
                ' third node shows 2/4*100 = 50.
                ToolStripProgressBar2.Value = CInt(count / watchsymbol.Count * 100)

                symbolx = node.Item("symbol").InnerText
                namex = node.Item("name").InnerText
                Dim dateofadd() As String
                ' The stored date is split as month/day/year and put back together as
                ' year-month-day for CDate. If it cannot be parsed, today's date is used instead,
                ' which makes delta equal to 1.
                dateofadd = node.Item("date").InnerText.Split("/"c)

                Try
                    datex = CDate(dateofadd(2) & "-" & dateofadd(0) & "-" & dateofadd(1))
                Catch ex As Exception
                    Dim currentyear As String
                    Dim currentmonth As String
                    Dim currentday As String

                    currentyear = CStr(Now.Year)
                    currentmonth = CStr(Now.Month)
                    currentday = CStr(Now.Day)
                    datex = CDate(currentyear & "-" & currentmonth & "-" & currentday)
                End Try

                pricex = node.Item("price").InnerText

                ' Every profile starts at the point (0, 0), so each line runs from the origin to
                ' the stock's current position.
                DataArray(0, mi) = 0
                DataArray(0, mi + 1) = 0


                Dim respcode As Object

                ' Only when ichart.yahooresponse is True and there are fewer than 6 symbols is
                ' Onemonth used. Otherwise YahooPartner is called with "5d" and "1d".
                If ichart.yahooresponse = True And watchsymbol.Count < 6 Then
                    respcode = ichart.Onemonth(symbolx)
                Else
                    respcode = ichart.YahooPartner(symbolx, "5d", "1d")
                End If

                If respcode = 200 Then
                    Dim delta As Object
                    ' The most recent close is taken as the last entry, at countlist(0)-1, in
                    ' ichart's date and close lists.
                    Dim lastindex = ichart.countlist(0) - 1
                    Dim enddate As Date = CDate(ichart.datelst(lastindex))

                    Try
                        ' delta is counted in whole days and includes both ends. An item added on
                        ' the same day as the last close gets 1.
                        delta = enddate.ToOADate - datex.ToOADate + 1

                        Dim lastclose = ichart.closelst(lastindex)


                        ' The ratio is rounded to 3 decimals and then scaled by 100, which keeps
                        ' one decimal in the percent. A price of 50 and a last close of 55 give
                        ' 0.1, which becomes 10.
                        Dim totalpercentage = Math.Round(((lastclose - pricex) / pricex), 3) * 100

                        DataArray(1, mi) = CDbl(delta)
                        DataArray(1, mi + 1) = CDbl(totalpercentage)

                    Catch ex As Exception

                        delta = 1
                        ' If a value is missing or cannot be parsed, or the fetch does not return
                        ' 200, the profile is drawn at (1, 0).
                        DataArray(1, mi) = 1
                        DataArray(1, mi + 1) = 0
                    End Try

                Else
                    DataArray(1, mi) = 1
                    DataArray(1, mi + 1) = 0
                End If

                mi = mi + 2
                count = count + 1
            Next

            clearselect()

            ' ContextMenuStrip1 item 0 being disabled is what Timer2_Tick checks to decide whether
            ' the chart is still on screen and should be refreshed.
            ContextMenuStrip1.Items(0).Enabled = False
            ContextMenuStrip1.Items(1).Enabled = False
            ContextMenuStrip1.Items(2).Enabled = False
            ContextMenuStrip1.Items(3).Enabled = False
            ContextMenuStrip1.Items(5).Enabled = False
            ContextMenuStrip1.Items(6).Enabled = False
            Timer2.Enabled = True

            XyChartNETCtl.Enabled = True

            ToolStripProgressBar2.Value = 100
            ToolStripProgressBar2.Visible = False
            ToolStripStatusLabel2.Text = "Last update " & Now.ToLocalTime

            XyChartNETCtl.ChartData = DataArray
            XyChartNETCtl.Refresh()
            Label1.Visible = False
            Label2.Visible = False
            Label4.Visible = False
            FlowLayoutPanel1.Visible = False
            FlowLayoutPanel2.Visible = False
            XyChartNETCtl.BringToFront()
            ' tabletop is set to 2 after the chart is brought to the front.
            tabletop = 2

            showstrip(1)
            ' Timer2_Tick reaches this handler with Timer2 already running, so the other timers
            ' are switched off again here.
            Timer1.Enabled = False
            Timer3.Enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False
        Catch ex As Exception
            ' Any failure stops the auto-refresh and hides the progress bar.
            Timer2.Enabled = False
            MsgBox("Unable to connect to the data server. Please try after some time")
            ToolStripProgressBar2.Value = 100
            ToolStripProgressBar2.Visible = False
            ContextMenuStrip2.Items(6).Enabled = False
        End Try
    End Sub

    ''' <summary>
    ''' Keeps redrawing the watchlist chart while ContextMenuStrip1 item 0 is still disabled and the
    ''' local hour is before 17. Otherwise Timer2 switches itself off, and any exception is ignored.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick

        Try
            Timer1.Enabled = False
            Timer3.Enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False
            splitTimeroff()

            If Not ContextMenuStrip1.Items(0).Enabled And Now.Hour < 17 Then
                GraphToolStripMenuItem1_Click(Me, e)
            Else
                Timer2.Enabled = False
            End If
        Catch ex As Exception
        End Try
    End Sub


    Private Sub DataGridView1_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles DataGridView1.CellPainting

        Try
            'for generating excel icon in the column header
            If e.ColumnIndex = -1 And e.RowIndex = -1 Then
                e.Handled = True
                e.PaintBackground(e.CellBounds, True)
                e.Graphics.DrawImage(My.Resources.msexcel, _
                New Rectangle(e.CellBounds.Left + 4, e.CellBounds.Top + 2, 16, 16))
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class
