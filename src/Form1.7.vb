' Loads the portfolio, watchlist and trade book from XML files into list boxes, and builds the
' end-of-day chart with its indicators for whichever stock the user picks. refreshlist fills each
' list box together with a parallel symbol list and name list, so a list box index also indexes
' the matching symbol list. The SelectedIndexChanged handlers rely on that pairing when they pass
' a symbol and a display name to createcharts. createcharts stops the timers, fetches price data,
' builds the indicators in a fixed order while advancing the second progress bar, then plots. The
' owner-drawn handlers colour entries from parallel lists shared with the rest of the form.
Imports XYChartNet

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These five menu items get their captions rewritten by createcharts to the daily set of
    ''' intervals, from "Daily" through "Intraday".
    ''' </summary>
    Friend WithEvents MonthToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents MonthsToolStripMenuItem2 As ToolStripMenuItem
    Friend WithEvents MonthsToolStripMenuItem3 As ToolStripMenuItem
    Friend WithEvents YearToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents YearsToolStripMenuItem1 As ToolStripMenuItem

    ''' <summary>
    ''' Reads the three XML files one after another into the shared _xmlDocument; each Load replaces
    ''' the previous content, so nodes are read right after their own load. Only elements whose tag
    ''' equals database(numbase) are taken, and each must have name and symbol children.
    ''' </summary>
    Public Function refreshlist()
        Try
            ' The lists are cleared before reloading so that repeated calls do not append
            ' duplicates, and so list index i stays aligned across the box and its two lists.
            portsymbol.Clear()
            portname.Clear()
            ListBox5.Items.Clear()
            _xmlDocument.Load("portfolio.xml")
            Dim p As Xml.XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
            For Each node As Xml.XmlNode In p
                ' The box, the symbol list and the name list are filled in the same iteration;
                ' ListBox5 item i therefore matches portsymbol(i), which
                ' ListBox5_SelectedIndexChanged depends on.
                ListBox5.Items.Add(node("name").InnerText)
                portsymbol.Add(node("symbol").InnerText)
                portname.Add(node("name").InnerText)
            Next

            watchsymbol.Clear()
            watchname.Clear()
            ListBox6.Items.Clear()
            _xmlDocument.Load("watchlist.xml")
            Dim p2 As Xml.XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
            For Each node As Xml.XmlNode In p2
                ListBox6.Items.Add(node("name").InnerText)
                watchsymbol.Add(node("symbol").InnerText)
                watchname.Add(node("name").InnerText)
            Next

            tbook.Clear()
            tname.Clear()
            ListBox7.Items.Clear()
            _xmlDocument.Load("tradebook.xml")
            Dim p3 As Xml.XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
            For Each node As Xml.XmlNode In p3
                ListBox7.Items.Add(node("name").InnerText)
                tbook.Add(node("symbol").InnerText)
                tname.Add(node("name").InnerText)
            Next
        Catch emsg As Exception
            MsgBox("Missing files. Portfolio.xml, watchlist.xml and tradebook.xml are critical files." + vbNewLine + "One or more of these are missing from the program directory." + vbNewLine + "This program needs to close. Please check the program directory.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
            End
        End Try
    End Function

    ''' <summary>
    ''' Returns 1 after plotting, whatever plotquick returns, and 0 when the download result is not
    ''' 200. It returns Nothing when fewer than 90 points arrive or when any exception is caught.
    ''' </summary>
    Public Function createcharts(symbol As String, name As String)
        Try
            news = 0
            ' All five timers are stopped first; only Timer4 is turned back on, and only after the
            ' chart has been plotted.
            Timer1.Enabled = False
            Timer2.Enabled = False
            Timer3.Enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False
            splitTimeroff()
            Dim k
            ' The browser is stopped only when the combo box holds items.
            If ToolStripComboBox1.Items.Count > 0 Then
                WebBrowser1.Stop()
            End If
            ToolStripStatusLabel2.Text = ""
            ToolStripProgressBar2.Minimum = 0
            ToolStripProgressBar2.Maximum = 100
            ToolStripProgressBar2.Value = 0
            ToolStripProgressBar2.Visible = True
            SplitContainer1.SendToBack()
            ' Context menu items 0 to 3, 5 and 6 are enabled up front and disabled again only on
            ' the download-failure branch; item 4 is never touched here.
            ContextMenuStrip1.Items(0).Enabled = True
            ContextMenuStrip1.Items(1).Enabled = True
            ContextMenuStrip1.Items(2).Enabled = True
            ContextMenuStrip1.Items(3).Enabled = True
            ContextMenuStrip1.Items(5).Enabled = True
            ContextMenuStrip1.Items(6).Enabled = True
            ' Selects the daily view: ichart.timeinterval becomes 2 and the interval menu captions
            ' are reset to the daily set.
            ichart.timeinterval = 2
            ToolStripMenuItem2.Text = "Daily"
            MonthToolStripMenuItem1.Text = "Two days"
            MonthsToolStripMenuItem2.Text = "Weekly"
            MonthsToolStripMenuItem3.Text = "Bi-weekly"
            YearToolStripMenuItem1.Text = "Monthly"
            YearsToolStripMenuItem1.Text = "Intraday"
            ' The status label width depends on the first progress bar. With a client width of
            ' 1000 and a bar of 200 the width is (800 / 2) + 50 = 450; with the bar hidden it is
            ' 1000 / 2 + 150 = 650.
            With ToolStripStatusLabel1
                If ToolStripProgressBar1.Visible = True Then
                    .Width = ((Me.ClientRectangle.Width - ToolStripProgressBar1.Width) / 2) + 50
                Else
                    .Width = (Me.ClientRectangle.Width / 2) + 150
                End If
            End With
            ToolStripProgressBar2.Value = 10
            ' When yahooresponse is True, YahooAPI is tried first and YahooPartner with "2y" and
            ' "1d" is used only if that result is not 200. Otherwise only YahooPartner is called.
            If ichart.yahooresponse = True Then
                k = ichart.YahooAPI(symbol, emax, 1)
                If k <> 200 Then
                    k = ichart.YahooPartner(symbol, "2y", "1d")
                End If
            Else
                k = ichart.YahooPartner(symbol, "2y", "1d")
            End If
            ' Passes the form-level timeinterval, not ichart.timeinterval, to timeperiod before
            ' the point count is checked.
            ichart.timeperiod(timeinterval, 0)
            ' The point count is checked before the download result, so a failed download that
            ' leaves fewer than 90 points shows this message rather than the download error. This
            ' branch also resets timeinterval to 1 and plots nothing.
            If ichart.countlist(0) < 90 Then
                timeinterval = 1
                Timer4.Enabled = False
                MsgBox("Not enough data points to plot this chart.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly)
                ToolStripProgressBar2.Value = 0
                ToolStripProgressBar2.Visible = False
            Else

                ' Only a result of 200 from the download calls counts as success.
                If k = 200 Then
                    XyChartNETCtl.Enabled = True
                    ToolStripProgressBar2.Value = 30
                    MovingAverage.Ema12Values.Clear()
                    MovingAverage.create(12)
                    ' The two EMA periods come from the settings/<database>/EODcharts node when
                    ' exactly one such node exists. Zero or several matches, an unreadable
                    ' settings.xml, or a missing ema1 or ema2 child all fall back to 12 and 26.
                    Try
                        _xmlDocument.Load("settings.xml")
                        Dim p = _xmlDocument.SelectNodes("settings/" & database(numbase) & "/EODcharts")
                        Dim count = p.Count
                        Dim check = count = 1
                        If check = True Then
                            Dim node As Xml.XmlNode = p.Item(0)
                            MovingAverage.emalist.Clear()
                            MovingAverage.createall(node("ema1").InnerText, 0)
                            ' The second createall call receives countlist(0) as its second
                            ' argument, while the first receives 0.
                            MovingAverage.createall(node("ema2").InnerText, CInt(ichart.countlist(0)))
                        Else
                            MovingAverage.emalist.Clear()
                            MovingAverage.createall(12, 0)
                            MovingAverage.createall(26, CInt(ichart.countlist(0)))
                        End If
                    Catch emsg As Exception
                        MovingAverage.emalist.Clear()
                        MovingAverage.createall(12, 0)
                        MovingAverage.createall(26, CInt(ichart.countlist(0)))
                    End Try
                    ' Each indicator is built with fixed parameters, one after another, and each
                    ' step raises the progress bar, from 40 up to 100.
                    ToolStripProgressBar2.Value = 40
                    MovingAverage.create(26)
                    ToolStripProgressBar2.Value = 50
                    MacdIndicator.create()
                    ToolStripProgressBar2.Value = 60
                    stochastic.create(30, 16)
                    ToolStripProgressBar2.Value = 70
                    RsiCalculator.create(14)
                    ToolStripProgressBar2.Value = 75
                    aroon.create(25)
                    ToolStripProgressBar2.Value = 80
                    TradingSimulator.create(50, 25, 5)
                    ToolStripProgressBar2.Value = 85
                    MoneyFlowIndex.create(14)
                    ToolStripProgressBar2.Value = 90
                    RocCalculator.create(12)
                    ToolStripProgressBar2.Value = 95
                    chaikin.create(21)
                    ToolStripProgressBar2.Value = 100
                    ToolStripProgressBar2.Visible = False
                    ' The title and currentsymbol and currentname are set only after every
                    ' indicator has been built without an exception.
                    XyChartNETCtl.Title.Label = name
                    currentsymbol = symbol
                    currentname = name
                    ' The link labels and the strip are shown only when plotquick returns 1. Any
                    ' other value skips that block, but the method still goes on and returns 1.
                    k = plotquick(nplot, _dayCount, 0)
                    If k = 1 Then
                        XyChartNETCtl.BringToFront()
                        chartlabel(0)
                        Dim lfont As New Font("Microsoft Sans Serif", 8, FontStyle.Bold)
                        LinkLabel1.Visible = True
                        LinkLabel2.Visible = True
                        LinkLabel3.Visible = True
                        ' LinkLabel3 is placed 65 pixels above ListBox2.
                        LinkLabel3.Top = ListBox2.Top - 65
                        LinkLabel4.Visible = False
                        LinkLabel1.Font = lfont
                        LinkLabel1.Text = "Intraday charts"
                        LinkLabel1.BringToFront()
                        LinkLabel2.BringToFront()
                        LinkLabel3.BringToFront()
                        LinkLabel5.BringToFront()
                        showstrip(2)
                    End If
                    ' Moves the scroll bar only when _dayCount / 5 is at most 100. For _dayCount
                    ' 250 that gives 50, so the value becomes 100 - 50 = 50; for _dayCount 600 the
                    ' quotient is 120 and the bar is left as it was.
                    If (_dayCount / 5) <= 100 Then HScrollBar1.Value = 100 - (_dayCount / 5)
                    HScrollBar1.BringToFront()
                    ' Calls the crosshair handler directly to reset the chart to its no-crosshair
                    ' state.
                    XyChartNETCtl_CrossHairsNotSelected()
                    Timer4.Enabled = True
                    ' Records the refresh time in the status label just before returning success.
                    ToolStripStatusLabel2.Text = "Last update " & Now.ToLocalTime
                    XyChartNETCtl.Focus()
                    Return 1
                Else
                    ' Download failure: the chart is still brought to front and the context menu
                    ' items enabled at the start are disabled again.
                    XyChartNETCtl.BringToFront()
                    Timer4.Enabled = False
                    MsgBox("Unable to download data for " & name & ". Please check the stock symbol and check your internet connection and then try again.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly)
                    ToolStripProgressBar2.Value = 0
                    ToolStripProgressBar2.Visible = False
                    ContextMenuStrip1.Items(0).Enabled = False
                    ContextMenuStrip1.Items(1).Enabled = False
                    ContextMenuStrip1.Items(2).Enabled = False
                    ContextMenuStrip1.Items(3).Enabled = False
                    ContextMenuStrip1.Items(5).Enabled = False
                    ContextMenuStrip1.Items(6).Enabled = False
                    Return 0
                End If
            End If
        Catch ex1 As Exception
            ' Any exception above resets the progress bar, disables the chart control and Timer4,
            ' and leaves the function returning Nothing.
            XyChartNETCtl.Refresh()
            ToolStripProgressBar2.Value = 0
            ToolStripProgressBar2.Visible = False
            XyChartNETCtl.Enabled = False
            Timer4.Enabled = False
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Owner-drawn entries: a selected entry uses the highlight text brush, and any other entry is
    ''' drawn in black with a regular font. An invalid e.Index makes Items throw, and the catch
    ''' drops that draw.
    ''' </summary>
    Private Sub ListBox2_DrawItem(sender As Object, e As System.Windows.Forms.DrawItemEventArgs) Handles ListBox2.DrawItem
        Try
            e.DrawBackground()
            Dim myBrush As Brush = System.Drawing.SystemBrushes.ControlText
            Dim myFont As Font = e.Font
            If (e.State And DrawItemState.Selected) > 0 Then
                myBrush = System.Drawing.SystemBrushes.HighlightText
            Else
                myBrush = System.Drawing.Brushes.Black
                myFont = New Font(myFont.FontFamily, myFont.Size, FontStyle.Regular)
            End If
            e.Graphics.DrawString(ListBox2.Items(e.Index).ToString(), myFont, myBrush, e.Bounds.X, e.Bounds.Y)
        Catch ex As Exception
            'do nothing
        End Try
    End Sub

    ''' <summary>
    ''' Unselected entries whose symbol in selllist also appears in portsymbol or watchsymbol are
    ''' drawn in red. For example, selllist(3) = "abc" with "ABC" held in the portfolio gives red.
    ''' With no match, the ControlText brush is kept.
    ''' </summary>
    Private Sub ListBox3_DrawItem(sender As Object, e As System.Windows.Forms.DrawItemEventArgs) Handles ListBox3.DrawItem
        Dim n As Integer = 0
        Try
            e.DrawBackground()
            Dim myBrush As Brush = System.Drawing.SystemBrushes.ControlText
            ' selllist is read before the selection test, so selllist must hold at least as many
            ' entries as ListBox3.Items; otherwise the item is not drawn.
            Dim matchString As String = selllist(e.Index)
            Dim myFont As Font = e.Font
            If (e.State And DrawItemState.Selected) > 0 Then
                myBrush = System.Drawing.SystemBrushes.HighlightText
            Else
                If selllist.Count > 0 Then
                    For Each p In portsymbol
                        ' The sell symbol must equal the held symbol, compared case-insensitively.
                        If String.Equals(CStr(p), matchString, StringComparison.OrdinalIgnoreCase) Then
                            Try
                                Dim i As Integer = 0
                                For i = 0 To 100
                                    i = i + 1
                                Next
                            Catch ex As Exception

                            End Try
                            myBrush = System.Drawing.Brushes.Red
                            myFont = New Font(myFont.FontFamily, myFont.Size, FontStyle.Regular)
                            Exit For
                        End If
                    Next
                    ' The watchlist is checked after the portfolio with the same red result, so a
                    ' symbol found in both is simply red.
                    For Each w In watchsymbol
                        If String.Equals(CStr(w), matchString, StringComparison.OrdinalIgnoreCase) Then
                            Try
                                Dim i As Integer = 0
                                For i = 0 To 100
                                    i = i + 1
                                Next
                            Catch ex As Exception

                            End Try
                            myBrush = System.Drawing.Brushes.Red
                            myFont = New Font(myFont.FontFamily, myFont.Size, FontStyle.Regular)
                            Exit For
                        End If
                    Next
                Else
                    myBrush = System.Drawing.Brushes.Black
                    myFont = New Font(myFont.FontFamily, myFont.Size, FontStyle.Regular)
                End If
            End If
            e.Graphics.DrawString(ListBox3.Items(e.Index).ToString(), myFont, myBrush, e.Bounds.X, e.Bounds.Y)
        Catch ex As Exception
            'do nothing
        End Try
    End Sub

    ''' <summary>
    ''' franklinrank must run parallel to ListBox1's items. A rank above 2.5 draws green and below
    ''' -2.5 draws red; for example 3.0 is green, and -1.0 keeps the default ControlText brush.
    ''' </summary>
    Private Sub ListBox1_DrawItem(sender As Object, e As System.Windows.Forms.DrawItemEventArgs) Handles ListBox1.DrawItem
        Try
            e.DrawBackground()
            Dim myBrush As Brush = System.Drawing.SystemBrushes.ControlText
            Dim myFont As Font = e.Font
            If (e.State And DrawItemState.Selected) > 0 Then
                myBrush = System.Drawing.SystemBrushes.HighlightText
            Else
                If franklinrank.Count > 0 Then
                    If franklinrank(e.Index) > 2.5 Then
                        myBrush = System.Drawing.Brushes.Green
                        myFont = New Font(myFont.FontFamily, myFont.Size, FontStyle.Regular)
                    ElseIf franklinrank(e.Index) < -2.5 Then
                        myBrush = System.Drawing.Brushes.Red
                        myFont = New Font(myFont.FontFamily, myFont.Size, FontStyle.Regular)
                    End If
                Else
                    myBrush = System.Drawing.Brushes.Black
                    myFont = New Font(myFont.FontFamily, myFont.Size, FontStyle.Regular)
                End If
            End If
            e.Graphics.DrawString(ListBox1.Items(e.Index).ToString(), myFont, myBrush, e.Bounds.X, e.Bounds.Y)
        Catch ex As Exception
            'do nothing
        End Try
    End Sub

    ''' <summary>
    ''' Each selection handler clears every other box, so only one list shows a selection at a time.
    ''' The &gt;= 0 guard makes a handler do nothing when its own box has merely been cleared.
    ''' </summary>
    Private Sub ListBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox1.SelectedIndexChanged
        Try
            If ListBox1.SelectedIndex >= 0 Then
                ListBox2.ClearSelected()
                ListBox3.ClearSelected()
                ListBox5.ClearSelected()
                ListBox6.ClearSelected()
                ListBox7.ClearSelected()
                ' stocksymbol must run parallel to ListBox1's items so that the index picks the
                ' right symbol.
                createcharts(stocksymbol(ListBox1.SelectedIndex), ListBox1.SelectedItem)
            End If
        Catch ex As Exception
            'do nothing
        End Try
    End Sub

    Private Sub ListBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox2.SelectedIndexChanged
        Try
            If ListBox2.SelectedIndex >= 0 Then
                ListBox1.ClearSelected()
                ListBox3.ClearSelected()
                ListBox5.ClearSelected()
                ListBox6.ClearSelected()
                ListBox7.ClearSelected()
                ' buylist supplies the symbol for ListBox2 by the same index.
                createcharts(buylist(ListBox2.SelectedIndex), ListBox2.SelectedItem)
            End If
        Catch ex As Exception
            'do nothing
        End Try
    End Sub

    Private Sub ListBox3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox3.SelectedIndexChanged
        Try
            If ListBox3.SelectedIndex >= 0 Then
                ListBox1.ClearSelected()
                ListBox2.ClearSelected()
                ListBox5.ClearSelected()
                ListBox6.ClearSelected()
                ListBox7.ClearSelected()
                ' selllist supplies the symbol for ListBox3 by the same index, the same list its
                ' DrawItem handler reads.
                createcharts(selllist(ListBox3.SelectedIndex), ListBox3.SelectedItem)
            End If
        Catch ex As Exception
            'do nothing
        End Try
    End Sub

    ''' <summary>
    ''' Index 0 only clears all other selections, and any other index opens Form5 for that database.
    ''' Resetting to 0 while ToolStripProgressBar1 shows progress re-enters this handler through the
    ''' index 0 branch.
    ''' </summary>
    Private Sub ListBox4_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox4.SelectedIndexChanged
        Try
            If ListBox4.SelectedIndex = 0 Then
                ListBox1.ClearSelected()
                ListBox2.ClearSelected()
                ListBox3.ClearSelected()
                ListBox5.ClearSelected()
                ListBox6.ClearSelected()
                ListBox7.ClearSelected()
            Else
                If ToolStripProgressBar1.Value > 0 Then
                    MsgBox("The stock filter is running. Please stop the stock filter or wait for it to complete before changing the database.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
                    ListBox4.SelectedIndex = 0
                    XyChartNETCtl.Focus()
                    Exit Sub
                End If
                ' Form5 receives both the database name and its index before it is shown.
                Form5.dbase = database(ListBox4.SelectedIndex)
                Form5.ndbase = ListBox4.SelectedIndex
                Form5.Show()
            End If
        Catch ex As Exception
            'do nothing
        End Try
    End Sub

    Private Sub ListBox5_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox5.SelectedIndexChanged
        Try
            If ListBox5.SelectedIndex >= 0 Then
                ListBox1.ClearSelected()
                ListBox2.ClearSelected()
                ListBox3.ClearSelected()
                ListBox6.ClearSelected()
                ListBox7.ClearSelected()
                ' portsymbol was filled by refreshlist in step with ListBox5's items.
                createcharts(portsymbol(ListBox5.SelectedIndex), ListBox5.SelectedItem)
            End If
        Catch ex As Exception
            'do nothing
        End Try
    End Sub

    Private Sub ListBox6_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox6.SelectedIndexChanged
        Try
            If ListBox6.SelectedIndex >= 0 Then
                ListBox1.ClearSelected()
                ListBox2.ClearSelected()
                ListBox3.ClearSelected()
                ListBox5.ClearSelected()
                ListBox7.ClearSelected()
                ' watchsymbol is aligned with ListBox6's items by refreshlist.
                createcharts(watchsymbol(ListBox6.SelectedIndex), ListBox6.SelectedItem)
            End If
        Catch ex As Exception
            'do nothing
        End Try
    End Sub

    Private Sub ListBox7_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox7.SelectedIndexChanged
        Try
            If ListBox7.SelectedIndex >= 0 Then
                ListBox1.ClearSelected()
                ListBox2.ClearSelected()
                ListBox3.ClearSelected()
                ListBox5.ClearSelected()
                ListBox6.ClearSelected()
                ' tbook holds the symbols refreshlist read alongside ListBox7's names.
                createcharts(tbook(ListBox7.SelectedIndex), ListBox7.SelectedItem)
            End If
        Catch ex As Exception
            'do nothing
        End Try
    End Sub

End Class
