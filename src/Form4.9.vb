' Colours stock-list entries and turns a selected entry into charts for its symbol. Two owner-draw
' routines colour items: ListBox3 entries turn red when they match a portfolio or watch symbol,
' and ListBox1 entries are coloured by franklinrank. The handlers for ListBox1–3 and 5–7 follow
' one pattern. Each stops a news page load, clears every other list so only one entry is selected
' among them, and reads currentsymbol and currentname from that list's parallel collections by
' index. It then draws intraday or end-of-day charts. ListBox4 instead switches or reloads the
' database, rebuilding index data and indicators before opening Form1.
Partial Public Class Form4
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Its page load is stopped at the start of each selection handler whenever news equals 1.
    ''' </summary>
    Friend WithEvents WebBrowser1 As System.Windows.Forms.WebBrowser

#Region "Trade Signals"
    ''' <summary>
    ''' Draws one ListBox3 entry in black, or in red if its text matches a portfolio or watch
    ''' symbol. Any exception, such as an index with no item, is swallowed, so that entry shows only
    ''' its background.
    ''' </summary>
    Private Sub ListBox3_DrawItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawItemEventArgs)
        Dim matchfound As Boolean
        Dim i As Integer = 0
        Try
            ' Create a new Font using the existing Font with a new FontStyle.
            e.DrawBackground()
            Dim myBrush As Brush = SystemBrushes.ControlText
            Dim drawString As String = ListBox3.Items(e.Index)
            Dim drawFont As Font = e.Font
            myBrush = Brushes.Black
            ' The form owns this font, made from e.Font, and disposes it at the end; e.Font itself
            ' is never disposed here.
            drawFont = New Font(drawFont.FontFamily, drawFont.Size, FontStyle.Regular)

            ' The comparison ignores case, so "msft" in portsymbol matches a "MSFT" entry. The
            ' loop exits on the first match.
            For Each ts As Object In portsymbol
                ' The item text must equal the portfolio symbol, compared case-insensitively.
                matchfound = String.Equals(CStr(ts), drawString, StringComparison.OrdinalIgnoreCase)
                If matchfound = True Then
                    'play sound
                    Try
                        Dim count As Integer = 0
                        ' Count runs from 0 to 100 inclusive, so it beeps 101 times for each
                        ' matching list each time the entry is repainted.
                        For count = 0 To 100
                            Beep()
                        Next count
                    Catch ex As Exception
                    End Try

                    myBrush = Brushes.Red
                    ' The previous font is disposed before its replacement is kept, so the method
                    ' holds one font of its own at a time.
                    Dim oldFont As Font = drawFont
                    drawFont = New Font(oldFont.FontFamily, oldFont.Size, FontStyle.Regular)
                    oldFont.Dispose()
                    Exit For
                End If
            Next

            ' This is checked separately from the portfolio loop. An entry in both lists goes
            ' through both beep loops and stays red.
            For Each watch As Object In watchsymbol
                matchfound = String.Equals(CStr(watch), drawString, StringComparison.OrdinalIgnoreCase)
                If matchfound = True Then
                    'play sound
                    Try
                        Dim count As Integer = 0
                        For count = 0 To 100
                            Beep()
                        Next count
                    Catch ex As Exception
                    End Try

                    myBrush = Brushes.Red
                    Dim oldFont As Font = drawFont
                    drawFont = New Font(oldFont.FontFamily, oldFont.Size, FontStyle.Regular)
                    oldFont.Dispose()
                    Exit For
                End If
            Next

            ' Selection overrides the red or black brush so the text stays readable on the
            ' highlight background.
            If (e.State And DrawItemState.Selected) > 0 Then
                myBrush = SystemBrushes.HighlightText
            End If
            e.Graphics.DrawString(ListBox3.Items(e.Index).ToString, drawFont, myBrush, e.Bounds.X, e.Bounds.Y)
            drawFont.Dispose()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Colours one ListBox1 entry by franklinrank at the same index, so franklinrank must run
    ''' parallel to the list items. A missing index raises an exception that is swallowed, and only
    ''' the background is drawn.
    ''' </summary>
    Private Sub ListBox1_DrawItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawItemEventArgs)
        Try
            ' Create a new Font using the existing Font with a new FontStyle.
            e.DrawBackground()
            Dim myBrush As Brush = SystemBrushes.ControlText
            Dim drawFont = e.Font
            If (e.State And DrawItemState.Selected) > 0 Then
                myBrush = SystemBrushes.HighlightText
            Else
                ' When ranks exist, the colour depends on the mode. Any combination of intra and
                ' scantype other than the two below keeps the default ControlText brush and
                ' e.Font.
                If franklinrank.Count > 0 Then
                    If intra > 0 And scantype = 0 Then
                        'intraday mode
                        If franklinrank(e.Index) > 0.25 Then
                            myBrush = Brushes.Green
                            drawFont = New Font(drawFont.FontFamily, drawFont.Size, FontStyle.Bold)
                        ElseIf franklinrank(e.Index) > 0 Then
                            myBrush = Brushes.Green
                            drawFont = New Font(drawFont.FontFamily, drawFont.Size, FontStyle.Regular)
                        End If
                    ElseIf intra = 0 And scantype = 1 Then
                        'swing mode
                        If franklinrank(e.Index) > 2.5 Then
                            myBrush = Brushes.Green
                            drawFont = New Font(drawFont.FontFamily, drawFont.Size, FontStyle.Regular)
                        ElseIf franklinrank(e.Index) < -2.5 Then
                            myBrush = Brushes.Red
                            drawFont = New Font(drawFont.FontFamily, drawFont.Size, FontStyle.Regular)
                        End If
                    End If
                Else
                    ' With no ranks loaded, every unselected entry is plain black.
                    myBrush = Brushes.Black
                    drawFont = New Font(drawFont.FontFamily, drawFont.Size, FontStyle.Regular)
                End If
            End If
            e.Graphics.DrawString(ListBox1.Items(e.Index).ToString, drawFont, myBrush, e.Bounds.X, e.Bounds.Y)
            ' Only fonts created above are disposed, because e.Font belongs to the event
            ' arguments.
            If drawFont IsNot e.Font Then drawFont.Dispose()
        Catch ex As Exception
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Form5 is closed before charting so it does not stay open over the newly selected symbol.
    ''' </summary>
    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        Try
            If news = 1 Then WebBrowser1.Stop()
            If Form5.Enabled = True Then
                Form5.SendToBack()
                Form5.Close()
            End If
            ' Clearing another list raises that list's own SelectedIndexChanged with SelectedIndex
            ' -1. This guard makes those nested calls do nothing.
            If ListBox1.SelectedIndex >= 0 Then
                ListBox2.ClearSelected()
                ListBox3.ClearSelected()
                ListBox5.ClearSelected()
                ListBox6.ClearSelected()
                ListBox7.ClearSelected()
                ' stocksymbol and stockname are indexed in step with ListBox1's items.
                currentsymbol = stocksymbol.Item(ListBox1.SelectedIndex)
                currentname = stockname(ListBox1.SelectedIndex)

                ' ToolStripButton40 decides between intraday and end-of-day charts for this list.
                If ToolStripButton40.Checked = True Then
                    Dim result = createintradaycharts()
                    ' Intraday plotting happens only when building the charts returns 1. On any
                    ' other result nothing is plotted, and no end-of-day charts are drawn as a
                    ' fallback.
                    If result = 1 Then plotintraday(2, 0, 1)
                Else
                    createcharts(currentsymbol, currentname)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ListBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox2.SelectedIndexChanged
        Try
            If news = 1 Then WebBrowser1.Stop()
            If ListBox2.SelectedIndex >= 0 Then
                ListBox1.ClearSelected()
                ListBox3.ClearSelected()
                ListBox5.ClearSelected()
                ListBox6.ClearSelected()
                ListBox7.ClearSelected()
                ' buylist and buyname are indexed in step with ListBox2's items.
                currentsymbol = buylist.Item(ListBox2.SelectedIndex)
                currentname = buyname(ListBox2.SelectedIndex)

                ' For the buy and sell lists, autoscan rather than the toolbar button chooses
                ' intraday or end-of-day charts.
                If autoscan = True Then
                    Dim result = createintradaycharts()
                    If result = 1 Then plotintraday(2, 0, 1)
                Else
                    createcharts(currentsymbol, currentname)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ListBox3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox3.SelectedIndexChanged
        Try
            If news = 1 Then WebBrowser1.Stop()
            If ListBox3.SelectedIndex >= 0 Then
                ListBox1.ClearSelected()
                ListBox2.ClearSelected()
                ListBox5.ClearSelected()
                ListBox6.ClearSelected()
                ListBox7.ClearSelected()
                currentsymbol = selllist.Item(ListBox3.SelectedIndex)
                currentname = sellname.Item(ListBox3.SelectedIndex)
                If autoscan = True Then
                    Dim result = createintradaycharts()
                    If result = 1 Then plotintraday(2, 0, 1)
                Else
                    createcharts(currentsymbol, currentname)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Index 0 rebuilds the current database's data and reopens Form1. Any other index hands that
    ''' database to Form5.
    ''' </summary>
    Private Sub ListBox4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox4.SelectedIndexChanged
        Dim timerStates() As Boolean = Nothing
        Try
            If news = 1 Then WebBrowser1.Stop()
            ' A progress value above zero means the stock filter is still running, so the database
            ' cannot change underneath it.
            If ToolStripProgressBar1.Value > 0 Then
                MsgBox("The stock filter is running. Please stop the stock filter or wait for it to complete before changing the database.", MsgBoxStyle.Exclamation)
                Exit Sub
            End If
            If ListBox4.SelectedIndex = 0 Then
                'stop and reload
                timerStates = New Boolean() {Timer1.Enabled, Timer2.Enabled, Timer3.Enabled, Timer4.Enabled, Timer5.Enabled, Timer6.Enabled}
                Timer1.Enabled = False
                Timer2.Enabled = False
                Timer3.Enabled = False
                Timer4.Enabled = False
                Timer5.Enabled = False
                Timer6.Enabled = False
                splitTimeroff()

                ToolStripProgressBar2.Minimum = 0
                ToolStripProgressBar2.Maximum = 100
                ToolStripProgressBar2.Visible = True
                ToolStripProgressBar2.Value = 30
                ichart.period = 850
                _xmlDocument.Load("index.xml")
                Dim nodes As Xml.XmlNodeList = _xmlDocument.GetElementsByTagName("DEFAULT")
                ' The symbol comes from the first DEFAULT element in index.xml, or from
                ' indexsymbol(0) when there is none.
                If nodes.Count > 0 Then
                    Dim node = nodes.Item(0)
                    Dim result = ichart.YahooAPI(node("symbol").InnerText, 75, 1)
                    ' Any status other than 200 from the first download method falls back to
                    ' ichart.download for the same symbol and length.
                    If result <> 200 Then
                        ichart.download(node("symbol").InnerText, 75)
                    End If
                Else
                    Dim result = ichart.YahooAPI(indexsymbol(0), 75, 1)
                    If result <> 200 Then
                        ichart.download(indexsymbol(0), 75)
                    End If
                End If

                ToolStripProgressBar2.Value = 60
                MovingAverage.Ema12Values.Clear()
                ' Ema12Values is cleared first so create(12) rebuilds it rather than adding to old
                ' values.
                MovingAverage.create(12)

                Try
                    _xmlDocument.Load("settings.xml")
                    Dim settingsNodes As Xml.XmlNodeList = _xmlDocument.SelectNodes("settings/YAHOO/EODcharts")
                    ' Custom EMA lengths are used only when exactly one EODcharts node exists.
                    ' Otherwise 12 and 26 are used, as in the Catch path below.
                    If settingsNodes.Count = 1 Then
                        Dim node = settingsNodes.Item(0)
                        MovingAverage.emalist.Clear()
                        MovingAverage.createall(node("ema1").InnerText, 0)
                        ' The second series is passed ichart.countlist(0) where the first is
                        ' passed 0.
                        MovingAverage.createall(node("ema2").InnerText, ichart.countlist(0))
                    Else
                        MovingAverage.emalist.Clear()
                        MovingAverage.createall(12, 0)
                        MovingAverage.createall(26, ichart.countlist(0))
                    End If
                Catch ex As Exception
                    ' A missing or malformed settings.xml, or a missing ema element, lands here.
                    ' emalist is cleared again so a partly filled list is rebuilt with the
                    ' defaults.
                    MovingAverage.emalist.Clear()
                    MovingAverage.createall(12, 0)
                    MovingAverage.createall(26, ichart.countlist(0))
                End Try


                MovingAverage.create(26)
                TradingSimulator.create(50, 25, 5)
                MacdIndicator.create()
                ToolStripProgressBar2.Value = 90
                stochastic.create(30, 16)
                RsiCalculator.create(14)
                aroon.create(25)
                MoneyFlowIndex.create(14)
                RocCalculator.create(12)
                chaikin.create(21)
                ToolStripProgressBar2.Value = 100
                ToolStripProgressBar2.Visible = False

                ' Form1 starts again from a zeroed numdata before it is shown, and this form is
                ' closed.
                Form1.numdata = 0
                Form1.Show()
                Me.Close()
            Else
                'select a different database
                Form5.dbase = database(ListBox4.SelectedIndex)
                Form5.ndbase = ListBox4.SelectedIndex
                Form5.Show()
                Form5.BringToFront()
            End If
        Catch ex As Exception
            ' Timers are restored only if the reload path saved them, meaning index 0 was chosen.
            ' Choosing another database never touches them.
            If timerStates IsNot Nothing Then
                Timer1.Enabled = timerStates(0)
                Timer2.Enabled = timerStates(1)
                Timer3.Enabled = timerStates(2)
                Timer4.Enabled = timerStates(3)
                Timer5.Enabled = timerStates(4)
                Timer6.Enabled = timerStates(5)
                ToolStripProgressBar2.Visible = False
            End If
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Private Sub ListBox5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox5.SelectedIndexChanged
        Try
            If news = 1 Then WebBrowser1.Stop()
            If ListBox5.SelectedIndex >= 0 Then
                ListBox1.ClearSelected()
                ListBox2.ClearSelected()
                ListBox3.ClearSelected()
                ListBox6.ClearSelected()
                ListBox7.ClearSelected()
                currentsymbol = portsymbol.Item(ListBox5.SelectedIndex)
                currentname = portname(ListBox5.SelectedIndex)
                ' The directory is opened read-only for each selection. A symbol found there gets
                ' intraday charts; any other symbol gets end-of-day charts.
                _metaLib.OpenDirectory(realdir, IO.FileAccess.Read)
                Try
                    If _metaLib.OpenSecuritySymbol(currentsymbol) = True Then
                        Dim result = createintradaycharts()
                        If result = 1 Then plotintraday(2, 0, 1)
                    Else
                        createcharts(currentsymbol, currentname)
                    End If
                Finally
                    ' Finally closes the directory even when chart creation throws. The next
                    ' selection can then open it again.
                    _metaLib.CloseDirectory()
                End Try
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ListBox6_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox6.SelectedIndexChanged
        Try
            If news = 1 Then WebBrowser1.Stop()
            If ListBox6.SelectedIndex >= 0 Then
                ListBox1.ClearSelected()
                ListBox2.ClearSelected()
                ListBox3.ClearSelected()
                ListBox5.ClearSelected()
                ListBox7.ClearSelected()
                currentsymbol = watchsymbol.Item(ListBox6.SelectedIndex)
                currentname = watchname.Item(ListBox6.SelectedIndex)
                _metaLib.OpenDirectory(realdir, IO.FileAccess.Read)
                Try
                    If _metaLib.OpenSecuritySymbol(currentsymbol) = True Then
                        Dim result = createintradaycharts()
                        If result = 1 Then plotintraday(2, 0, 1)
                    Else
                        createcharts(currentsymbol, currentname)
                    End If
                Finally
                    _metaLib.CloseDirectory()
                End Try
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ListBox7_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox7.SelectedIndexChanged
        Try
            If news = 1 Then WebBrowser1.Stop()
            If ListBox7.SelectedIndex >= 0 Then
                ListBox1.ClearSelected()
                ListBox2.ClearSelected()
                ListBox3.ClearSelected()
                ListBox5.ClearSelected()
                ListBox6.ClearSelected()
                ' ListBox7's item text is itself the symbol, while the name still comes from tname
                ' by index.
                currentsymbol = ListBox7.SelectedItem
                currentname = tname(ListBox7.SelectedIndex)
                _metaLib.OpenDirectory(realdir, IO.FileAccess.Read)
                Try
                    If _metaLib.OpenSecuritySymbol(currentsymbol) = True Then
                        Dim result = createintradaycharts()
                        If result = 1 Then plotintraday(2, 0, 1)
                    Else
                        createcharts(currentsymbol, currentname)
                    End If
                Finally
                    _metaLib.CloseDirectory()
                End Try
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class
