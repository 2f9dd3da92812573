' Draws a chart of how each watchlist stock has moved since it was added, keeps that chart
' refreshing on a timer, and checks and stores edits made in the data grid. The chart handler
' pairs each watchlist symbol with the date and price it was added at, read from watchlist.xml. It
' pairs that with the latest quote found in the price directories, then plots one two-point line
' per symbol, from the origin to days held and percent change. Disabling the first item of
' ContextMenuStrip1 marks the chart as the active view, and Timer2 redraws only while that mark
' holds. Grid edits are checked, written to whichever XML file filename names, and the table is
' then rebuilt from that file.
Imports System.Data.OleDb
Imports System.Text.RegularExpressions
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Threading

Partial Public Class Form4
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every other timer is stopped first so that, once the chart is up, only Timer2 drives
    ''' redraws; the progress bar steps from 10 to 50 to 90 to 100 as reading, quote lookup and
    ''' array building finish.
    ''' </summary>
    Private Sub GraphToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles GraphToolStripMenuItem1.Click
        Dim i As Integer
        ' i is the number of samples per profile: one start point and one end point.
        i = 2
        Try
            ' An empty watchlist exits before any timer is touched, so whatever view is showing
            ' keeps running.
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
            ' The label takes half the width left beside the progress bar plus 50 pixels, or half
            ' the client width plus 150 when the bar is hidden; the Double result is converted to
            ' the Integer width.
            ToolStripStatusLabel1.Width = If(ToolStripProgressBar1.Visible = True, (Me.ClientRectangle.Width - ToolStripProgressBar1.Width) / 2 + 50, Me.ClientRectangle.Width / 2 + 150)
            With XyChartNETCtl
                'C_Profile is an array so after specifying the number of profiles, you can iterate through
                'the profiles using a for loop.
                .NumProfiles = watchsymbol.Count
                'C_XAxis is the X Axis. It has some additional properties that scientific 2D doesn't use.
                'The only property you can change is the number of scales which divides the axis up
                'for displaying a zoomed view of the data.
                .NumXScales = 1
                'Specifies the number of vertical axes(no need to change it)
                .NumYScales = 1
                'If True and the number of profiles is greater than 1, a vertical Y axis is displayed for each profile.
                .YStacking = False
                'This title is displayed at the top of the graph.
                .Title.Label = "Watchlist Status"
                'This label will be displayed on the xaxis
                .XAxis(0).Scale.Label = "Days since adding to watchlist"
                'Set the format of our scale
                .XAxis(0).Scale.FormatStyle = XYChartNet.XYChartNETCtl.FormatStyles.sfAuto

                .XAxis(0).Scale.ScaleMode = XYChartNet.XYChartNETCtl.ScaleModes.smFloating
                .YAxis(0).Scale.ScaleMode = XYChartNet.XYChartNETCtl.ScaleModes.smFloating
                'This label will be displayed on the yaxis
                .YAxis(0).Scale.LabelVertical = "Total percentage change [%]"

                Dim y As Integer
                ' Every profile gets exactly two samples, matching rows 0 and 1 of DataArray
                ' filled below.
                For y = 0 To watchsymbol.Count - 1
                    .Profile(y).NumSamples = i
                Next
                For y = 0 To watchsymbol.Count - 1
                    'Set a profile's label (which may be displayed in legend).
                    .Profile(y).Label = watchsymbol(y)
                Next
                For y = 0 To watchsymbol.Count - 1
                    'Sets the line width of the profile.
                    .Profile(y).LineWidth = XYChartNet.XYChartNETCtl.WidthOptions.cs5Pixels
                Next
                'C_Profile's LineColor may be set using named colors or by specifying RGB values.
                Dim j As Integer
                'just create a random instance of color
                Dim rndcolor As New Random()
                ' The list holds 29 names, but the j < 27 test below uses only the first 27.
                Dim colarr() As String = {"blue", "red", "green", "black", "brown", "deepskyblue", "indigo", "lime", "magenta", "gray", "cyan", "pink", "tan", "yellow", "orange", "olive", "lavender", "gold", "purple", "lightgreen", "orchid", "khaki", "turquoise", "darkblue", "darkcyan", "darkgray", "darkmagenta", "darkorange", "darkred"}
                For j = 0 To watchsymbol.Count - 1
                    ' Symbols from the 28th on get a random opaque color; Next(0, 255) excludes
                    ' 255, so each channel lies from 0 to 254.
                    If j < 27 Then
                        .Profile(j).LineColor = Color.FromName(colarr(j))
                    Else
                        .Profile(j).LineColor = Color.FromArgb(255, rndcolor.Next(0, 255), rndcolor.Next(0, 255), rndcolor.Next(0, 255))
                    End If
                Next



                ' Each profile owns two adjacent columns, x at 2p and y at 2p + 1, so three
                ' symbols give columns 0 to 5. The first bound is NumSamples, so rows 0 to 2 exist
                ' while only rows 0 and 1 are filled.
                ReDim DataArray(.Profile(0).NumSamples, 2 * .NumProfiles - 1)
            End With

            ToolStripStatusLabel2.Text = ""
            ToolStripProgressBar2.Minimum = 0
            ToolStripProgressBar2.Maximum = 100
            ToolStripProgressBar2.Value = 0
            ToolStripProgressBar2.Visible = True
            ToolStripProgressBar2.Value = 10
            Dim PricehistoryDateTime As New ArrayList
            Dim PricehistoryPrice As New ArrayList
            Dim adddates As New ArrayList
            Dim addprices As New ArrayList

            ' Node k of the watchlist must belong to watchsymbol(k), because the add date and
            ' price are looked up below by position k, not by symbol.
            _xmlDocument.Load("watchlist.xml")
            Dim nodeList As Xml.XmlNodeList
            nodeList = _xmlDocument.GetElementsByTagName(database(numbase))
            For Each node As Xml.XmlNode In nodeList
                ' The stored MM/dd/yyyy text is rebuilt as yyyy-MM-dd before conversion to Date.
                ' ToOADate turns it into days as a Double, so subtracting two of them gives a day
                ' count.
                Dim datestr() As String = node("date").InnerText.Split("/")
                Try
                    Dim tempdate As Date = datestr(2) & "-" & datestr(0) & "-" & datestr(1)
                    adddates.Add(tempdate.ToOADate)
                    addprices.Add(node("price").InnerText)
                Catch ex As Exception

                    ' One bad date aborts the whole chart rather than skipping that symbol.
                    MsgBox("The date format for stock " & node("symbol").InnerText & " is wrong. Please remove this stock from your watchlist.", MsgBoxStyle.Information)
                    Exit Sub
                End Try
            Next
            Dim k As Integer
            k = 0
            ToolStripProgressBar2.Value = 50
            For Each elem In watchsymbol
                ' Lookup order is the realdir database when one is set, then eoddir. When neither
                ' holds the symbol, the add date and price themselves are used, which later plots
                ' as 1 day and 0 percent.
                If realdir <> "" Then
                    _metaLib.OpenDirectory(realdir, IO.FileAccess.ReadWrite)
                    ' realdir is closed before eoddir is opened through a separate MetaLib
                    ' instance.
                    If _metaLib.OpenSecuritySymbol(elem) = False Then
                        _metaLib.CloseDirectory()
                        Dim eodlib As New TradingTools.MetaLib
                        eodlib.OpenDirectory(eoddir, IO.FileAccess.ReadWrite)
                        If eodlib.OpenSecuritySymbol(elem) = False Then
                            PricehistoryDateTime.Add(adddates(k))
                            PricehistoryPrice.Add(addprices(k))
                        Else
                            ' Only the newest record is read, since just its close is compared
                            ' with the add price.
                            eodlib.SeekForLastRecord()
                            Dim record As TradingTools.PriceRecord
                            record = eodlib.ReadPriceRecord()
                            Dim date1 As String = record.Date.MLDate
                            ' MLDate is taken as an eight-character yyyyMMdd string, cut into
                            ' year, month and day and joined with dashes before conversion.
                            Dim st() As String = {date1.Substring(0, 4), date1.Substring(4, 2), date1.Substring(6, 2)}
                            Dim d As Date = Join(st, "-")

                            PricehistoryDateTime.Add(d.ToOADate)
                            PricehistoryPrice.Add(record.Close)
                        End If
                        eodlib.CloseDirectory()
                    Else
                        ' Finally closes the realdir directory even when reading the record
                        ' throws; the exception then reaches the outer Catch.
                        Try
                        _metaLib.SeekForLastRecord()
                        Dim record As TradingTools.PriceRecord
                        record = _metaLib.ReadPriceRecord()
                        Dim date1 As String = record.Date.MLDate
                        Dim st() As String = {date1.Substring(0, 4), date1.Substring(4, 2), date1.Substring(6, 2)}
                        Dim d As Date = Join(st, "-")

                        PricehistoryDateTime.Add(d.ToOADate)
                        PricehistoryPrice.Add(record.Close)
                        Finally
                            _metaLib.CloseDirectory()
                        End Try
                    End If
                Else
                    ' Without realdir only the end-of-day directory is searched, with the same
                    ' fallback to the add date and price.
                    Dim eodlib As New TradingTools.MetaLib
                    eodlib.OpenDirectory(eoddir, IO.FileAccess.ReadWrite)
                    If eodlib.OpenSecuritySymbol(elem) = False Then
                        PricehistoryDateTime.Add(adddates(k))
                        PricehistoryPrice.Add(addprices(k))
                    Else
                        eodlib.SeekForLastRecord()
                        Dim record As TradingTools.PriceRecord
                        record = eodlib.ReadPriceRecord()
                        Dim date1 As String = record.Date.MLDate
                        Dim st() As String = {date1.Substring(0, 4), date1.Substring(4, 2), date1.Substring(6, 2)}
                        Dim d As Date = Join(st, "-")

                        PricehistoryDateTime.Add(d.ToOADate)
                        PricehistoryPrice.Add(record.Close)
                    End If
                    eodlib.CloseDirectory()
                End If
                ' k advances in step with watchsymbol so adddates(k) and addprices(k) stay paired
                ' with elem.
                k += 1
            Next
            ToolStripProgressBar2.Value = 90
            Dim tempcount As Integer = 0
            Dim jj As Integer = 0
            ' Every symbol adds exactly one date and one price above, so this runs once per
            ' profile, setting row 0 of each column pair so every line starts at the origin.
            While jj < PricehistoryDateTime.Count
                DataArray(0, tempcount) = 0
                DataArray(0, tempcount + 1) = 0

                tempcount = tempcount + 2
                jj = jj + 1
            End While
            Dim dayssinceadded As Object
            Dim percentchange As Object
            Dim i2 As Integer = 0
            Dim tempcount2 As Integer = 0
            While i2 < PricehistoryDateTime.Count
                ' Example: a last quote nine days after the add date gives 9 + 1 = 10 days; bought
                ' at 50 and last closed at 55 gives (55 - 50) / 50 * 100 = 10 percent. The
                ' operands are Objects, so the price strings from the XML are converted during the
                ' arithmetic.
                dayssinceadded = PricehistoryDateTime(i2) - adddates(i2) + 1
                percentchange = ((PricehistoryPrice(i2) - addprices(i2)) / addprices(i2)) * 100
                ' A last quote older than the add date, or a move of more than 99 percent either
                ' way, collapses that line onto the origin instead of plotting it.
                If dayssinceadded < 1 Or Math.Abs(percentchange) > 99 Then
                    DataArray(1, tempcount2) = 0
                    DataArray(1, tempcount2 + 1) = 0
                Else
                    DataArray(1, tempcount2) = dayssinceadded
                    DataArray(1, tempcount2 + 1) = percentchange
                End If


                tempcount2 = tempcount2 + 2
                i2 += 1
            End While
            ListBox1.ClearSelected()
            ListBox2.ClearSelected()
            ListBox3.ClearSelected()
            ListBox5.ClearSelected()
            ListBox6.ClearSelected()
            ' Items 0 to 3, 5 and 6 are turned off while item 4 keeps its state; item 0 being
            ' disabled is the flag Timer2_Tick reads to know the chart is still the active view.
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
            ' The array must be assigned before Refresh so the redraw uses the new points.
            XyChartNETCtl.ChartData = DataArray
            XyChartNETCtl.Refresh()
            Label1.Visible = False
            Label2.Visible = False
            Label4.Visible = False
            FlowLayoutPanel1.Visible = False
            FlowLayoutPanel2.Visible = False
            XyChartNETCtl.BringToFront()
            tabletop = 0
            showstrip(1)
            clearselect()
            Timer1.Enabled = False
            Timer3.Enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False


        Catch ex As Exception
            ' Stopping Timer2 ends automatic redraws after a failure, so the error message does
            ' not return on every tick.
            Timer2.Enabled = False
            MsgBox("Unable to plot this chart. There is some error in the data.")
            ToolStripProgressBar2.Value = 100
            ToolStripProgressBar2.Visible = False
            ContextMenuStrip2.Items(6).Enabled = False
        End Try
    End Sub

    ''' <summary>
    ''' Each tick redraws only while ContextMenuStrip1 item 0 is still disabled, meaning no other
    ''' view has re-enabled it, and only before hour 21 local time; otherwise Timer2 turns itself
    ''' off. Errors are swallowed so a failed tick raises nothing.
    ''' </summary>
    Private Sub Timer2_Tick(sender As Object, e As EventArgs) Handles Timer2.Tick
        Try
            Timer1.Enabled = False
            Timer3.Enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False
            splitTimeroff()
            If ContextMenuStrip1.Items(0).Enabled = False And Now.Hour < 21 Then
                GraphToolStripMenuItem1_Click(Me, e)
            Else
                Timer2.Enabled = False
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Only the top-left header cell, where both indexes are -1, is painted here. Setting Handled
    ''' keeps the grid from drawing over it, and the 16 by 16 icon sits 4 pixels from its left edge
    ''' and 2 from its top.
    ''' </summary>
    Private Sub DataGridView1_CellPainting(sender As Object, e As System.Windows.Forms.DataGridViewCellPaintingEventArgs)
        'Paint the top left corner icon to save data
        Try
            If e.ColumnIndex = -1 And e.RowIndex = -1 Then
                e.Handled = True
                e.PaintBackground(e.CellBounds, True)
                Dim icon As Image = My.Resources.msexcel
                e.Graphics.DrawImage(icon, New Rectangle(e.CellBounds.Left + 4, e.CellBounds.Top + 2, 16, 16))
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Checks the row holding the edited cell, saves it to the XML file named by filename, and
    ''' rebuilds the table from that file. Any failed check also rebuilds the table, which drops the
    ''' edit because nothing was saved. Edits in column 0, the symbol, are ignored.
    ''' </summary>
    Private Sub DataGridView1_CellValueChanged(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellValueChanged
        Try
            Dim i As Integer
            i = 2
            ' The pattern matches a minus sign, a letter, a comma or any other character that is
            ' not a digit, slash or dot.
            Dim invalidchar As New Regex("[^/\.0-9]")
            If DataGridView1.CurrentCellAddress.X > 0 Then

                ' Turning i into 6 when it reaches 5 makes the body run for columns 2, 3, 4, 6 and
                ' 7; column 5 is checked further down, only for the tradebook.
                For i = 2 To 7
                    If i = 5 Then
                        i = 6
                    End If
                    ' The pattern matches any character other than a digit, a slash or a dot. Cells
                    ' the user edits are searched whole; computed read-only cells (days held, negative
                    ' for a date after the last quote) skip the first character.
                    Dim temp As Match = invalidchar.Match(DataGridView1.CurrentRow.Cells(i).Value, If(DataGridView1.Columns(i).ReadOnly, 1, 0))
                    If temp.Success Then
                        MsgBox("The input value is not valid. The date must be in MM/dd/yyyy format, price should be a decimal number and quantity should be an integer.")
                        'reset the current selected value
                        If filename = "tradebook.xml" Then
                            TableToolStripMenuItem2_Click(Me, e)
                        End If
                        If filename = "portfolio.xml" Then
                            TableToolStripMenuItem_Click(Me, e)
                        End If
                        If filename = "watchlist.xml" Then
                            TableToolStripMenuItem1_Click(Me, e)
                        End If
                        DataGridView1.CurrentCell.Selected = False
                        Exit Sub
                    End If
                Next
                'code below checks if the value inserted is a proper date or not
                Dim tt() As String = (DataGridView1.CurrentRow.Cells(2).Value.Split("/"))
                Dim date2 As String = tt(2) + "-" + tt(0) + "-" + tt(1)
                If IsDate(date2) = False Then
                    MsgBox("The date should be in MM/dd/yyyy format")
                    'reset the current selected value
                    If filename = "tradebook.xml" Then
                        TableToolStripMenuItem2_Click(Me, e)
                    End If
                    If filename = "portfolio.xml" Then
                        TableToolStripMenuItem_Click(Me, e)
                    End If
                    If filename = "watchlist.xml" Then
                        TableToolStripMenuItem1_Click(Me, e)
                    End If
                    Exit Sub
                End If
                If filename = "tradebook.xml" Then
                    ' In the tradebook column 5 holds the sell date and gets the same character
                    ' and date checks as column 2.
                    Dim temp As Match = invalidchar.Match(DataGridView1.CurrentRow.Cells(5).Value)
                    If temp.Success Then
                        MsgBox("The input value is not valid. The date must be in MM/dd/yyyy format.")
                        TableToolStripMenuItem2_Click(Me, e)
                        Exit Sub
                    End If
                    'code below checks if the value inserted is a proper date or not
                    Dim tt2() As String = (DataGridView1.CurrentRow.Cells(5).Value.Split("/"))
                    Dim date3 As String = tt2(2) + "-" + tt2(0) + "-" + tt2(1)
                    If IsDate(date3) = False Then
                        MsgBox("The date should be in MM/dd/yyyy format")
                        TableToolStripMenuItem2_Click(Me, e)
                        Exit Sub
                    End If
                End If

                If filename = "portfolio.xml" Then
                    ' The file is reloaded so the change applies to its current content. Only the
                    ' first node whose symbol matches is updated and saved, so with duplicate
                    ' symbols the later ones are left as they were.
                    _xmlDocument.Load("portfolio.xml")
                    Dim nodeList As Xml.XmlNodeList
                    nodeList = _xmlDocument.GetElementsByTagName(database(numbase))
                    For Each node As Xml.XmlNode In nodeList
                        If Object.Equals(DataGridView1.CurrentRow.Cells(0).Value, node("symbol").InnerText) Then
                            node("date").InnerText = DataGridView1.CurrentRow.Cells(2).Value
                            node("price").InnerText = DataGridView1.CurrentRow.Cells(3).Value
                            node("quantity").InnerText = DataGridView1.CurrentRow.Cells(4).Value
                            _xmlDocument.Save("portfolio.xml")
                            Exit For
                        End If
                    Next
                End If
                If filename = "watchlist.xml" Then
                    ' The watchlist stores only date and price, so the quantity in column 4 is not
                    ' written.
                    _xmlDocument.Load("watchlist.xml")
                    Dim nodeList As Xml.XmlNodeList
                    nodeList = _xmlDocument.GetElementsByTagName(database(numbase))
                    For Each node As Xml.XmlNode In nodeList
                        If Object.Equals(DataGridView1.CurrentRow.Cells(0).Value, node("symbol").InnerText) Then
                            node("date").InnerText = DataGridView1.CurrentRow.Cells(2).Value
                            node("price").InnerText = DataGridView1.CurrentRow.Cells(3).Value
                            _xmlDocument.Save("watchlist.xml")
                            Exit For
                        End If
                    Next
                End If

                If filename = "tradebook.xml" Then
                    Dim j As Integer
                    j = 0
                    _xmlDocument.Load("tradebook.xml")
                    Dim nodeList As Xml.XmlNodeList
                    nodeList = _xmlDocument.GetElementsByTagName(database(numbase))
                    For Each node As Xml.XmlNode In nodeList
                        ' Tradebook symbols can repeat, so the node must also sit at the same
                        ' position j as the grid row; this matches only while the grid lists
                        ' trades in document order.
                        If Object.Equals(DataGridView1.CurrentRow.Cells(0).Value, node("symbol").InnerText) And (j = DataGridView1.CurrentRow.Index) Then
                            node("buydate").InnerText = DataGridView1.CurrentRow.Cells(2).Value
                            node("buyprice").InnerText = DataGridView1.CurrentRow.Cells(3).Value
                            node("buyquantity").InnerText = DataGridView1.CurrentRow.Cells(4).Value
                            node("selldate").InnerText = DataGridView1.CurrentRow.Cells(5).Value
                            node("sellprice").InnerText = DataGridView1.CurrentRow.Cells(6).Value
                            node("sellquantity").InnerText = DataGridView1.CurrentRow.Cells(7).Value
                            _xmlDocument.Save("tradebook.xml")
                            Exit For
                        End If
                        j += 1
                    Next
                End If
                ' The table is rebuilt from the file just saved, so the grid shows the stored
                ' values.
                If filename = "tradebook.xml" Then
                    TableToolStripMenuItem2_Click(Me, e)
                End If
                If filename = "portfolio.xml" Then
                    TableToolStripMenuItem_Click(Me, e)
                End If

                If filename = "watchlist.xml" Then
                    TableToolStripMenuItem1_Click(Me, e)
                End If
                DataGridView1.CurrentCell.Selected = False
            End If

        Catch ex As Exception
            ' Any exception ends here, including a column index the current table lacks or a date
            ' missing its slashes. A save that already succeeded above stays in the file.
            MsgBox("Error! The data is likely corrupted", MsgBoxStyle.Critical)
            Exit Sub
        End Try
    End Sub
End Class
