' Draws the end-of-day close and volume chart for the current symbol and handles the form's
' watchlist, portfolio and tradebook toolbar buttons. EODchart reads every price record for
' currentsymbol from the MetaLib directory in eoddir. It scales a two-stack chart from the sorted
' closes and fills DataArray with date/value pairs before handing it to the chart control. The
' three delete buttons share one pattern: when tabletop is 0 and currentsymbol is in that list's
' XML file, they remove just that stock; otherwise they offer to empty the whole list, save after
' each removal and reload the table view. EODchart resets intra to 0, which later makes
' ToolStripButton39 give Form11 eoddir instead of realdir.
Imports TradingTools
Imports System.Threading
Imports System.Threading.Thread
Imports System.Math
Imports System.Runtime.InteropServices
Imports System.IO
Imports Microsoft.Win32

Partial Public Class Form4
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns Nothing; the chart is its only result. If the symbol cannot be opened, it exits
    ''' before touching any form state. An exception while reading records leaves through the
    ''' Finally, not a Catch. Any later exception lands in the Catch at the end, which stops Timer4
    ''' and disables the chart.
    ''' </summary>
    Public Function EODchart()

        Dim mydate As New ArrayList
        Dim myclose As New ArrayList
        ' A second copy of the closes, so that sorting it for the axis range leaves myclose
        ' aligned index by index with mydate and myvolume.
        Dim myclose1 As New ArrayList
        Dim myvolume As New ArrayList
        Dim Reader As New MetaLib

        Reader.OpenDirectory(eoddir, IO.FileAccess.ReadWrite)
        ' The directory is closed before the message box, so a missing symbol does not leave it
        ' open.
        If Not Reader.OpenSecuritySymbol(currentsymbol) Then
            ' show the error message
            Reader.CloseDirectory()
            MsgBox(Reader.LastError.Message)
            Exit Function
        End If

        ' CloseDirectory runs even if a read throws, but that exception still propagates to the
        ' caller because this Try has no Catch.
        Try
        While Reader.PriceRecordsLeft > 0
            Dim r As PriceRecord = Reader.ReadPriceRecord()
            mydate.Add(r.Date.MLDateInt)
            myclose.Add(r.Close)
            myclose1.Add(r.Close)
            myvolume.Add(r.Volume)
        End While
        Finally
        Reader.CloseDirectory()
        End Try
        ' After an ascending sort, index 0 holds the lowest close and the last index holds the
        ' highest, which sets the price axis range below.
        myclose1.Sort()
        Dim i As Integer = 0, dataindex As Integer = 0, a As Integer = 0, b As Integer = 0, c As Integer = 0, a1 As Integer = 0

        Try

            ' Clearing intra here makes ToolStripButton39 use eoddir while this chart is shown.
            intra = 0
            news = 0

            SplitContainer1.SendToBack()
            ' These progress values are fixed milestones and do not measure real work.
            ToolStripProgressBar2.Minimum = 0
            ToolStripProgressBar2.Maximum = 100
            ToolStripProgressBar2.Value = 0
            ToolStripProgressBar2.Visible = True
            ToolStripProgressBar2.Value = 20
            ToolStripStatusLabel2.Text = ""
            ToolStripProgressBar2.Value = 50

            plotsetup()
            ' All five timers stop during the redraw; only Timer4 restarts, and only when the plot
            ' succeeds.
            Timer1.Enabled = False
            Timer2.Enabled = False
            Timer3.Enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False
            splitTimeroff()
            Label3.Visible = False

            'setup chart parameters
            With XyChartNETCtl
                .NumProfiles = 2
                .NumXScales = 1
                .NumYScales = 2
                .Title.Label = currentname
                .YStacking = True
                ' The upper stack (70%) holds the close line on Y scale 0, and the lower stack
                ' (30%) holds volume on Y scale 1.
                .NumYStacks = 2
                .YStack(0).HeightPercentage = 70
                .YStack(1).HeightPercentage = 30
                .YStack(0).NumYScales = 1
                .YStack(1).NumYScales = 1

                'X - data (time)
                With .XAxis(0).Scale
                    .LabelColor = Drawing.Color.Black
                    .TicksColor = Drawing.Color.Black
                    .FormatStyle = XYChartNet.XYChartNETCtl.FormatStyles.FORMAT_DATETIME
                    .DateTimeFormat = "dd-MMM-yy"
                    .Label = " "
                    .ScaleMode = XYChartNet.XYChartNETCtl.ScaleModes.SCALEMODE_MANUAL
                End With

                'y-axis
                With .YAxis(0).Scale
                    .Visible = True
                    .LabelVertical = "Closing Value"
                    .LabelColor = Drawing.Color.Black
                    .TicksColor = Drawing.Color.Black
                    .ScaleMode = XYChartNet.XYChartNETCtl.ScaleModes.SCALEMODE_MANUAL
                    ' The range gets a 0.1% margin on each side: closes from 50 to 80 give a max
                    ' of 80.08 and a min of 49.95. With no records, index -1 throws and the Catch
                    ' shows the plotting error.
                    .ScaleManualMax = myclose1(myclose1.Count - 1) * 1.001
                    .ScaleManualMin = myclose1(0) * 0.999
                End With

                'y-axis
                With .YAxis(1)
                    With .Grid
                        .LineOption = XYChartNet.XYChartNETCtl.LineOptions.LINE_CONNECTSAMPLES
                        .LineColor = Drawing.Color.Green
                    End With
                    With .Scale
                        .Visible = True
                        .LabelColor = Drawing.Color.Black
                        .LabelVertical = "Volume"
                        .TicksColor = Drawing.Color.Black
                        .ScaleMode = XYChartNet.XYChartNETCtl.ScaleModes.SCALEMODE_MANUAL
                    End With

                End With

                'profile 1 - close's
                With .Profile(0)
                    ' Both profiles share X scale 0, so close and volume line up on the same
                    ' dates.
                    .XScale = 0
                    .YScale = 0
                    .LineOption = XYChartNet.XYChartNETCtl.LineOptions.LINE_CONNECTSAMPLES
                    .LineWidth = XYChartNet.XYChartNETCtl.WidthOptions.PIXELWIDTH_3
                    .LineStyle = XYChartNet.XYChartNETCtl.StyleOptions.STYLE_SOLID
                    .MarkerOption = XYChartNet.XYChartNETCtl.LineOptions.LINE_NODRAW
                    .LineColor = Drawing.Color.Blue
                End With
                'profile 2 - volume
                With .Profile(1)
                    .XScale = 0
                    .YScale = 1
                    .LineOption = XYChartNet.XYChartNETCtl.LineOptions.LINE_CONNECTSAMPLES
                    .LineWidth = XYChartNet.XYChartNETCtl.WidthOptions.PIXELWIDTH_2
                    .LineStyle = XYChartNet.XYChartNETCtl.StyleOptions.STYLE_SOLID
                    .MarkerOption = XYChartNet.XYChartNETCtl.LineOptions.LINE_NODRAW
                    .LineColor = Drawing.Color.Red
                End With
                'legends
                .Profile(0).Label = "close value"
                .Profile(1).Label = "volume"
                .Profile(1).Visible = True
            End With

            With XyChartNETCtl
                .NumProfiles = 2

                ' Each price record supplies one close and one volume, so both profiles get the
                ' same sample count.
                .Profile(0).NumSamples = myclose.Count
                .Profile(1).NumSamples = myclose.Count

                ' The column bound is 2 * 2 - 1 = 3, giving four columns: an x/y pair per profile
                ' (0 = date, 1 = close, 2 = date, 3 = volume).
                ReDim DataArray(.Profile(1).NumSamples - 0, (2 * .NumProfiles) - 1)

            End With
            ToolStripProgressBar2.Value = 70

            ''create the chart
            While (i < myclose.Count)
                ' The date integer is converted implicitly to text and split 4/2/2 into year,
                ' month and day. These parts are joined with hyphens and converted to a Date. A
                ' value shorter than eight digits makes Substring throw, which sends control to
                ' the Catch.
                Dim datetext As String = mydate(i)
                Dim dateparts() As String = {datetext.Substring(0, 4), datetext.Substring(4, 2), datetext.Substring(6, 2)}
                Dim bardate As Date = (Microsoft.VisualBasic.Strings.Join(dateparts, "-"))
                ' The same OLE Automation date number goes into columns 0 and 2, so both profiles
                ' plot at identical x positions.
                DataArray(dataindex, 0) = bardate.ToOADate
                DataArray(dataindex, 1) = myclose.Item(i)
                DataArray(dataindex, 2) = bardate.ToOADate
                DataArray(dataindex, 3) = myvolume.Item(i)
                i = i + 1
                dataindex = dataindex + 1
            End While
            ' assign data to control and redraw it
            XyChartNETCtl.ChartData = DataArray
            XyChartNETCtl.Refresh()

            XyChartNETCtl.BringToFront()
            XyChartNETCtl.Enabled = True

            ' The font sizes scale with the form's share of screen width: a 960 px form on a 1920
            ' px screen gives Int(14 * 0.5) = 7 and Int(10 * 0.5) = 5. Below a tenth of the screen
            ' width notefontsize is 0, the Font constructor rejects it, and the Catch runs.
            Dim labelfontsize As Integer = Int(14 * (Me.Width / Screen.PrimaryScreen.Bounds.Width))
            Dim notefontsize As Integer = Int(10 * (Me.Width / Screen.PrimaryScreen.Bounds.Width))
            ' The five-months note is placed three quarters down the chart and shown after every
            ' successful plot, whatever the data count.
            Label3.Top = XyChartNETCtl.Top + (XyChartNETCtl.Height * 3 / 4)
            Label3.Text = "Not enough data to plot technical analysis charts." + vbNewLine + "  Please download atleast 5 months of EOD data."
            SetBoldFont(Label3, notefontsize)
            Label3.Visible = True
            Label3.BringToFront()

            ' With fewer than three closes, the note's position, text and larger font are replaced
            ' by a centred "not enough data" message.
            If myclose.Count < 3 Then
                Label3.Top = XyChartNETCtl.Top + (XyChartNETCtl.Height / 2)
                Label3.Text = "Not enough data to plot this chart"
                SetBoldFont(Label3, labelfontsize)
                Label3.Visible = True
                Label3.BringToFront()
            End If

            LinkLabel1.Visible = True
            LinkLabel2.Visible = True
            LinkLabel3.Visible = True
            ' LinkLabel3 is positioned 65 px above ListBox2.
            LinkLabel3.Top = ListBox2.Top - 65
            LinkLabel4.Visible = False

            SetBoldFont(LinkLabel1, 8)
            LinkLabel1.Text = "Intraday charts"
            LinkLabel1.BringToFront()
            LinkLabel2.BringToFront()
            LinkLabel3.BringToFront()

            ' These run after the chart data is set, so they work against the newly drawn chart.
            intradaylabel()
            XyChartNETCtl_CrossHairsNotSelected()

            Timer4.Enabled = True

            ToolStripProgressBar2.Value = 100
            ToolStripProgressBar2.Visible = False
            ToolStripStatusLabel2.Text = "Last update " & Now.ToLocalTime()
            XyChartNETCtl.Focus()

            showstrip(2)

        Catch ex As Exception
            ' Stopping Timer4 here undoes the restart that a successful plot would have made.
            Timer4.Enabled = False
            MsgBox("Error plotting this chart!")
            ToolStripProgressBar2.Value = 0
            ToolStripProgressBar2.Visible = False
            XyChartNETCtl.Enabled = False
        End Try

    End Function

    Private Sub ToolStripStatusLabel1_BackColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripStatusLabel1.BackColorChanged
        ' Any change to the label's background is immediately set back to the system Control
        ' colour.
        ToolStripStatusLabel1.BackColor = Drawing.Color.FromKnownColor(Drawing.KnownColor.Control)
    End Sub

    Private Sub DataGridView1_RowPostPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowPostPaintEventArgs) Handles DataGridView1.RowPostPaint

        ' This event occurs as the row is painted. We can thus paint over the default graphics.
        ' If we use the row prepaint, the text "* " will be overwritten by the cell graphics. 
        Try

            ' A single space in column 2 means "no marker". A Nothing value compares equal to an
            ' empty string in VB, which is not " ", so an icon is still drawn for it. A value that
            ' cannot convert to String throws, and the empty Catch skips that row.
            Dim status As String = DataGridView1.Rows(e.RowIndex).Cells(2).Value
            If Not status = " " Then
                ' The icon is centred vertically on the assumption that it is 16 px tall: a 22 px
                ' row gives (22 - 16) / 2 = 3 px. A 42 px header gives an x offset of 7 px.
                e.Graphics.DrawIcon(My.Resources.row, e.RowBounds.X + (DataGridView1.RowHeadersWidth / 6), _
                                    e.RowBounds.Y + ((DataGridView1.Rows(e.RowIndex).Height - 16) / 2))
            End If

            ' The header padding is reapplied on every row paint.
            DataGridView1.RowHeadersDefaultCellStyle.Padding = New Padding(3)

        Catch ex As Exception

        End Try

    End Sub

    Private Sub ToolStripButton29_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton29.Click
        AddToWatchlistToolStripMenuItem_Click(Me, e)
    End Sub

    Private Sub ToolStripButton30_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton30.Click


        Try

            ' When tabletop is 0, the current symbol is checked first, and if it is in the list
            ' only that stock is deleted through the menu handler.
            If tabletop = 0 Then

                _xmlDocument.Load("watchlist.xml")
                Dim node As Xml.XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))

                For Each n As Xml.XmlNode In node
                    ' String.Equals here is an ordinal, case-sensitive match. An element with no
                    ' symbol child makes Item return Nothing, and the resulting exception shows
                    ' the error message.
                    Dim res1 As Boolean = [String].Equals(currentsymbol, n.Item("symbol").InnerText)
                    If res1 Then
                        DeleteFromWatchlistToolStripMenuItem_Click(Me, e)
                        Exit Sub
                    End If
                Next

            End If

            Dim x As MsgBoxResult

            ' OkCancel (1) plus AbortRetryIgnore (2) equals YesNoCancel (3), with Question (32)
            ' added. That is why only No and Cancel are tested: Yes falls through to the delete.
            x = MsgBox("Do you wish to delete all stocks in watchlist?", MsgBoxStyle.OkCancel + MsgBoxStyle.Question + MsgBoxStyle.AbortRetryIgnore)
            If x = MsgBoxResult.No Then
                Exit Sub
            End If

            If x = MsgBoxResult.Cancel Then
                Exit Sub
            End If

            _xmlDocument.Load("watchlist.xml")
            Dim nl As Xml.XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
            Dim len1 As Integer = nl.Count()
            ' GetElementsByTagName returns a live list that shrinks as nodes are removed. Taking
            ' the last item each time keeps the index valid. Saving inside the loop means a
            ' failure partway still leaves the earlier removals on disk.
            While (len1 > 0)
                ' Pick the last one
                Dim nd1 As Xml.XmlNode = nl.Item(len1 - 1)
                ' remove it from the document
                nd1.ParentNode.RemoveChild(nd1)
                ' save the file
                _xmlDocument.Save("watchlist.xml")
                ' decrement the count
                len1 = len1 - 1
            End While

            ' The in-memory lists and list box are emptied so they match the cleared file before
            ' the table view is rebuilt.
            watchsymbol.Clear()
            watchname.Clear()
            ListBox6.Items.Clear()

            TableToolStripMenuItem1_Click(Me, e)

        Catch ex As Exception
            MsgBox("Error. Unable to delete this list.", MsgBoxStyle.Exclamation)
        End Try


    End Sub

    Private Sub ToolStripButton31_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton31.Click
        TableToolStripMenuItem1_Click(Me, e)
    End Sub

    Private Sub ToolStripButton32_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton32.Click
        GraphToolStripMenuItem1_Click(Me, e)
    End Sub

    Private Sub ToolStripButton25_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton25.Click
        AddToPortfolioToolStripMenuItem_Click(Me, e)
    End Sub

    ''' <summary>
    ''' Follows ToolStripButton30's pattern for portfolio.xml, portsymbol/portname and ListBox5.
    ''' </summary>
    Private Sub ToolStripButton26_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton26.Click

        Try

            If tabletop = 0 Then

                _xmlDocument.Load("portfolio.xml")
                Dim node As Xml.XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))

                For Each n As Xml.XmlNode In node
                    Dim res1 As Boolean = [String].Equals(currentsymbol, n.Item("symbol").InnerText)
                    If res1 Then
                        DeleteFromPortfolioToolStripMenuItem_Click(Me, e)
                        Exit Sub
                    End If
                Next

            End If

            Dim x As MsgBoxResult
            ' The combined style shows Yes/No/Cancel, as in the watchlist button.
            x = MsgBox("Do you wish to delete all stocks in portfolio?", MsgBoxStyle.OkCancel + MsgBoxStyle.Question + MsgBoxStyle.AbortRetryIgnore)
            If x = MsgBoxResult.No Then
                Exit Sub
            End If

            If x = MsgBoxResult.Cancel Then
                Exit Sub
            End If

            _xmlDocument.Load("portfolio.xml")

            Dim nl As Xml.XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
            Dim len1 As Integer = nl.Count()
            While (len1 > 0)
                ' Pick the last one
                Dim nd1 As Xml.XmlNode = nl.Item(len1 - 1)
                ' remove it from the document
                nd1.ParentNode.RemoveChild(nd1)
                ' save the file
                _xmlDocument.Save("portfolio.xml")
                ' decrement the count
                len1 = len1 - 1
            End While

            portsymbol.Clear()
            portname.Clear()
            ListBox5.Items.Clear()
            TableToolStripMenuItem_Click(Me, e)

        Catch ex As Exception
            MsgBox("Error. Unable to delete this list.", MsgBoxStyle.Exclamation)
        End Try

    End Sub

    Private Sub ToolStripButton27_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton27.Click
        TableToolStripMenuItem_Click(Me, e)
    End Sub

    Private Sub ToolStripButton28_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton28.Click
        GraphToolStripMenuItem_Click(Me, e)
    End Sub

    Private Sub ToolStripButton33_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton33.Click
        Form9.dbase = ListBox4.SelectedItem
        Form9.currentname = currentname
        Form9.currentsymbol = currentsymbol
        Form9.Show()
    End Sub

    ''' <summary>
    ''' Follows the same pattern for tradebook.xml, but the single-stock path calls
    ''' Deletefromtradebook, which reloads the file and asks its own confirmation.
    ''' </summary>
    Private Sub ToolStripButton34_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton34.Click

        Try

            If tabletop = 0 Then

                _xmlDocument.Load("tradebook.xml")
                Dim node As Xml.XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))

                For Each n As Xml.XmlNode In node
                    Dim res1 As Boolean = [String].Equals(currentsymbol, n.Item("symbol").InnerText)
                    If res1 Then
                        Deletefromtradebook()
                        Exit Sub
                    End If
                Next

            End If

            Dim x As MsgBoxResult
            x = MsgBox("Do you wish to delete all stocks in tradebook?", MsgBoxStyle.OkCancel + MsgBoxStyle.Question + MsgBoxStyle.AbortRetryIgnore)
            If x = MsgBoxResult.No Then
                Exit Sub
            End If

            If x = MsgBoxResult.Cancel Then
                Exit Sub
            End If

            _xmlDocument.Load("tradebook.xml")
            Dim nl As Xml.XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
            Dim len1 As Integer = nl.Count()
            While (len1 > 0)
                ' Pick the last one
                Dim nd1 As Xml.XmlNode = nl.Item(len1 - 1)
                ' remove it from the document
                nd1.ParentNode.RemoveChild(nd1)
                ' save the file
                _xmlDocument.Save("tradebook.xml")
                ' decrement the count
                len1 = len1 - 1
            End While

            tbook.Clear()
            tname.Clear()
            ListBox7.Items.Clear()
            TableToolStripMenuItem2_Click(Me, e)

        Catch ex As Exception
            MsgBox("Unable to delete this list.", MsgBoxStyle.Exclamation)
        End Try

    End Sub

    ''' <summary>
    ''' Scans tradebook.xml for currentsymbol, asks for confirmation, then removes the first
    ''' matching element only; duplicates stay. Returns Nothing, and any error is reported in a
    ''' message box.
    ''' </summary>
    Public Function Deletefromtradebook()
        Dim f As Integer = 0
        Try

            _xmlDocument.Load("tradebook.xml")
            Dim node As Xml.XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
            For Each n As Xml.XmlNode In node
                Dim res1 As Boolean = [String].Equals(currentsymbol, n.Item("symbol").InnerText)
                If res1 Then
                    f = 1
                    Exit For
                End If
            Next

            If f = 0 Then
                MsgBox("Stock " & currentname & " not found in your tradebook.", MsgBoxStyle.Exclamation)
            Else
                Dim a As MsgBoxResult
                ' YesNoCancel again (1 + 2 + 32 style bits); Yes proceeds to the removal.
                a = MsgBox("Do you wish to delete " & currentname & " from tradebook?", MsgBoxStyle.OkCancel + MsgBoxStyle.Question + MsgBoxStyle.AbortRetryIgnore)
                If a = MsgBoxResult.No Then
                    Exit Function
                End If

                If a = MsgBoxResult.Cancel Then
                    Exit Function
                End If

                ' Exit For follows the removal immediately, so enumeration never continues over
                ' the changed live list.
                For Each n As Xml.XmlNode In node
                    Dim res1 As Boolean = [String].Equals(currentsymbol, n.Item("symbol").InnerText)
                    If res1 Then
                        ' get the parent, remove the child
                        n.ParentNode.RemoveChild(n)
                        ' save the file
                        _xmlDocument.Save("tradebook.xml")
                        Exit For
                    End If
                Next
                ' refreshlist runs after the save, so it works from the updated tradebook.
                refreshlist()
                MsgBox(currentname & " removed from tradebook.", MsgBoxStyle.Information)
            End If

        Catch ex As Exception
            MsgBox("Error deleting this stock from tradebook.", MsgBoxStyle.Exclamation)
        End Try

    End Function

    Private Sub ToolStripButton35_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton35.Click
        TableToolStripMenuItem2_Click(Me, e)
    End Sub

    Private Sub ToolStripButton36_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton36.Click
        GraphToolStripMenuItem2_Click(Me, e)
    End Sub


    Private Sub ToolStripButton37_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton37.Click
        Try
            ' Form10 receives both data directories before it is shown; any exception is ignored.
            Form10.eoddirectory = eoddir
            Form10.intradaydirectory = realdir
            Form10.Show()
        Catch ex As Exception
        End Try
    End Sub


    Private Sub ToolStripButton39_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton39.Click

        Try

            ' intra = 1 selects the intraday directory; any other value, including the 0 set by
            ' EODchart, selects eoddir.
            If intra = 1 Then
                Form11.symbol = currentsymbol
                Form11.mydir = realdir
            Else
                Form11.symbol = currentsymbol
                Form11.mydir = eoddir
            End If

            Form11.Show()

        Catch ex As Exception
        End Try

    End Sub

End Class
