' Builds the main form's symbol lists and stock charts from MetaStock price directories and a set
' of XML files in the program directory. createlist fills the security list boxes, the
' auto-complete sources and the index, database, portfolio, watchlist and tradebook lists;
' refreshlist reloads only the last three for the current database. createcharts loads one
' security's end-of-day prices into ichart, computes every indicator and then plots.
' Double-clicking the plot steps nplot through the chart layouts. The methods share form-level
' state: database(numbase) picks which XML elements are read, and currentsymbol/currentname record
' the charted stock.
Imports TradingTools
Imports System.IO
Imports System.Xml

Partial Public Class Form4
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Steps to the next chart layout, wrapping from 9 back to 2; for example nplot 3 plots layout
    ''' 4. intra above zero sends it through plotintraday with the stored nodintra, otherwise
    ''' through plotchart. Menu item 0 acts as the gate, because createcharts disables it when no
    ''' chart could be loaded. Any exception is swallowed and the chart stays as it was.
    ''' </summary>
    Private Sub XyChartNETCtl_PlotDoubleClick(ByVal Index As Integer, ByVal xPos As Integer, ByVal yPos As Integer) Handles XyChartNETCtl.PlotDoubleClick
        Try
            If intra > 0 Then
                If ContextMenuStrip1.Items(0).Enabled = True Then
                    Select Case nplot
                        Case Is = 1 : plotintraday(2, nodintra, 0)
                        Case Is = 2 : plotintraday(3, nodintra, 0)
                        Case Is = 3 : plotintraday(4, nodintra, 0)
                        Case Is = 4 : plotintraday(5, nodintra, 0)
                        Case Is = 5 : plotintraday(6, nodintra, 0)
                        Case Is = 6 : plotintraday(7, nodintra, 0)
                        Case Is = 7 : plotintraday(8, nodintra, 0)
                        Case Is = 8 : plotintraday(9, nodintra, 0)
                        Case Is = 9 : plotintraday(2, nodintra, 0)
                    End Select
                End If
            Else
                If ContextMenuStrip1.Items(0).Enabled = True Then
                    Select Case nplot
                        Case Is = 1 : plotchart(2)
                        Case Is = 2 : plotchart(3)
                        Case Is = 3 : plotchart(4)
                        Case Is = 4 : plotchart(5)
                        Case Is = 5 : plotchart(6)
                        Case Is = 6 : plotchart(7)
                        Case Is = 7 : plotchart(8)
                        Case Is = 8 : plotchart(9)
                        Case Is = 9 : plotchart(2)
                    End Select
                End If
            End If
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Clears and rebuilds every symbol list in a fixed order: securities, auto-complete,
    ''' index.xml, database.xml, then portfolio, watchlist and tradebook. The portfolio, watchlist
    ''' and tradebook reads use database(numbase), so database.xml must load before them.
    ''' </summary>
    Public Function createlist()
        Dim i As Integer
        i = 0
        Try
            stocksymbol.Clear()
            stockname.Clear()
            ListBox1.Items.Clear()
            franklinrank.Clear()
            ToolStripTextBox1.AutoCompleteCustomSource.Clear()
            ToolStripTextBox2.AutoCompleteCustomSource.Clear()
            ToolStripTextBox3.AutoCompleteCustomSource.Clear()
            ToolStripTextBox4.AutoCompleteCustomSource.Clear()
            ToolStripTextBox5.AutoCompleteCustomSource.Clear()
            ' Chooses the source of the main list. realdir is used only when eoddir is not a
            ' MetaStock directory and realdir is. Otherwise eoddir is used if valid, and the
            ' message appears only when neither directory is valid.
            If Not _metaLib.IsMetaStockDirectory(eoddir) AndAlso _metaLib.IsMetaStockDirectory(realdir) Then
                If _metaLib.IsMetaStockDirectory(realdir) Then
                    _metaLib.OpenDirectory(realdir, FileAccess.ReadWrite)
                    For Each s As Security In _metaLib.Securities
                        Dim n As String
                        ' The display text is the longer of name and symbol, with ties going to
                        ' the name. For example, name "AB" and symbol "ABC" give "ABC".
                        If s.Name.Length >= s.Symbol.Length Then
                            n = s.Name
                        Else
                            n = s.Symbol
                        End If
                        ListBox1.Items.Add(n)
                        ' stocksymbol, stockname and ListBox1 get one entry per security in the
                        ' same order, so one index addresses all three.
                        stocksymbol.Add(s.Symbol)
                        stockname.Add(n)
                        ToolStripTextBox1.AutoCompleteCustomSource.Add(s.Name)
                        ' When verify.active is 0, listing stops once ten securities are added.
                        ' The check runs after the add, so the count reaches exactly 10.
                        If verify.active = 0 And stocksymbol.Count > 9 Then
                            GoTo 3
                        End If
                    Next
3:                  _metaLib.CloseDirectory()
                End If
            ElseIf _metaLib.IsMetaStockDirectory(eoddir) Then
                _metaLib.OpenDirectory(eoddir, FileAccess.ReadWrite)
                For Each s As Security In _metaLib.Securities
                    Dim n As String
                    If s.Name.Length >= s.Symbol.Length Then
                        n = s.Name
                    Else
                        n = s.Symbol
                    End If
                    ListBox1.Items.Add(n)
                    stocksymbol.Add(s.Symbol)
                    stockname.Add(n)
                    ToolStripTextBox1.AutoCompleteCustomSource.Add(s.Name)
                    If verify.active = 0 And stocksymbol.Count > 9 Then
                        GoTo 2
                    End If
                Next
2:              _metaLib.CloseDirectory()
            ElseIf Not _metaLib.IsMetaStockDirectory(realdir) Then
                MsgBox("The selected EOD and intraday folder does not contain any valid Metastock files.", MsgBoxStyle.Information)

            End If
            i = 0
            ' realdir is opened here whichever branch ran above, because the symbols for text
            ' boxes 2 to 5 come from it alone. These boxes get symbols, while box 1 gets names.
            _metaLib.OpenDirectory(realdir, FileAccess.ReadWrite)
            For Each s As Security In _metaLib.Securities
                ToolStripTextBox2.AutoCompleteCustomSource.Add(s.Symbol)
                ToolStripTextBox3.AutoCompleteCustomSource.Add(s.Symbol)
                ToolStripTextBox4.AutoCompleteCustomSource.Add(s.Symbol)
                ToolStripTextBox5.AutoCompleteCustomSource.Add(s.Symbol)
                i = i + 1
                ' This loop keeps the same ten-entry cap, but counts with i because it adds to no
                ' list it could count.
                If verify.active = 0 And i > 9 Then
                    GoTo 4
                End If
            Next
4:          _metaLib.CloseDirectory()
            indexsymbol.Clear()
            indexname.Clear()
            ' Every YAHOO element must have symbol and name children; indexsymbol and indexname
            ' stay parallel by position.
            _xmlDocument.Load("index.xml")
            Dim indvnl As XmlNodeList = _xmlDocument.GetElementsByTagName("YAHOO")
            If indvnl.Count = 0 Then
                MsgBox("The file index.xml cannot be empty. This is a critical file." & vbCrLf & _
                           "This program needs to close. Please check the program directory.", MsgBoxStyle.Critical)
                End
            End If
            For Each indvn As XmlNode In indvnl
                indexsymbol.Add(indvn("symbol").InnerText)
                indexname.Add(indvn("name").InnerText)
            Next
            database.Clear()
            ListBox4.Items.Clear()
            _xmlDocument.Load("database.xml")
            Dim dbnl As XmlNodeList = _xmlDocument.GetElementsByTagName("database")
            Dim j As Integer
            j = 0
            For Each dbn As XmlNode In dbnl
                ' j is declared outside the For Each and never reset, so it carries over from one
                ' database element to the next. Each child element's tag name becomes a database
                ' name, and numbase indexes this list.
                Do While j < dbn.ChildNodes.Count
                    ListBox4.Items.Add(dbn.ChildNodes.Item(j).Name)
                    database.Add(dbn.ChildNodes.Item(j).Name)
                    j = j + 1
                Loop
            Next
            portsymbol.Clear()
            portname.Clear()
            ListBox5.Items.Clear()
            _xmlDocument.Load("portfolio.xml")
            ' Portfolio entries are the elements whose tag equals the current database name; each
            ' needs symbol and name children, or the indexer returns Nothing and the InnerText
            ' call throws into the catch.
            Dim pnl As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
            For Each pn As XmlNode In pnl
                ListBox5.Items.Add(pn("symbol").InnerText)
                portsymbol.Add(pn("symbol").InnerText)
                portname.Add(pn("name").InnerText)
            Next
            watchsymbol.Clear()
            watchname.Clear()
            ListBox6.Items.Clear()
            _xmlDocument.Load("watchlist.xml")
            Dim wnl As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
            For Each wn As XmlNode In wnl
                ListBox6.Items.Add(wn("symbol").InnerText)
                watchsymbol.Add(wn("symbol").InnerText)
                watchname.Add(wn("name").InnerText)
            Next
            tbook.Clear()
            tname.Clear()
            ListBox7.Items.Clear()
            _xmlDocument.Load("tradebook.xml")
            Dim tbl As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
            For Each tb As XmlNode In tbl
                tbook.Add(tb("symbol").InnerText)
                tname.Add(tb("name").InnerText)
                ListBox7.Items.Add(tb("symbol").InnerText)
            Next
        Catch ex As Exception
            ' Unlike refreshlist, this handler does not end the program. It returns to the caller
            ' with the lists rebuilt only up to the step that failed.
            MsgBox("Missing files. Files database.xml, portfolio.xml, watchlist.xml and tradebook.xml" & vbCrLf & _
                   "are critical files. One or more of these are missing from the program directory." & vbCrLf & _
                   "This program needs to close. Please check the program directory.", MsgBoxStyle.Critical)
        End Try
    End Function

    ''' <summary>
    ''' Reloads the portfolio, watchlist and tradebook for database(numbase) without touching the
    ''' security or index lists. The main use is after numbase changes or one of these files is
    ''' edited.
    ''' </summary>
    Public Function refreshlist()
        Try
            portsymbol.Clear()
            portname.Clear()
            ListBox5.Items.Clear()
            _xmlDocument.Load("portfolio.xml")
            Dim pnl As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
            For Each pn As XmlNode In pnl
                ListBox5.Items.Add(pn("symbol").InnerText)
                portsymbol.Add(pn("symbol").InnerText)
                portname.Add(pn("name").InnerText)
            Next
            watchsymbol.Clear()
            watchname.Clear()
            ListBox6.Items.Clear()
            _xmlDocument.Load("watchlist.xml")
            Dim wnl As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
            For Each wn As XmlNode In wnl
                ListBox6.Items.Add(wn("symbol").InnerText)
                watchsymbol.Add(wn("symbol").InnerText)
                watchname.Add(wn("name").InnerText)
            Next
            tbook.Clear()
            tname.Clear()
            ListBox7.Items.Clear()
            _xmlDocument.Load("tradebook.xml")
            Dim tbl As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
            For Each tb As XmlNode In tbl
                ' ListBox7, tbook and tname are filled in step, so a list-box index maps straight
                ' to the tradebook symbol and name.
                ListBox7.Items.Add(tb("symbol").InnerText)
                tbook.Add(tb("symbol").InnerText)
                tname.Add(tb("name").InnerText)
            Next
        Catch ex As Exception
            MsgBox("Missing files. Portfolio.xml, watchlist.xml and tradebook.xml are critical files." & vbCrLf & _
                   "One or more of these are missing from the program directory." & vbCrLf & _
                   "This program needs to close. Please check the program directory.", MsgBoxStyle.Critical)
            End
        End Try
    End Function


    ''' <summary>
    ''' Returns 1 when the chart is drawn and 0 when loading fails. The short-history paths exit
    ''' early without setting a value, so they return Nothing. All timers and split timers stop
    ''' first, so no refresh runs while the arrays are rebuilt.
    ''' </summary>
    Public Function createcharts(ByVal symbol As String, ByVal name As String)
        Try
            news = 0
            Timer1.Enabled = False
            Timer2.Enabled = False
            Timer3.Enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False
            splitTimeroff()
            ' Context menu items 0 to 3, 5 and 6 are re-enabled here and disabled again on load
            ' failure; item 4 is left untouched.
            ContextMenuStrip1.Items(0).Enabled = True
            ContextMenuStrip1.Items(1).Enabled = True
            ContextMenuStrip1.Items(2).Enabled = True
            ContextMenuStrip1.Items(3).Enabled = True
            ContextMenuStrip1.Items(5).Enabled = True
            ContextMenuStrip1.Items(6).Enabled = True
            If ToolStripComboBox1.Items.Count > 0 Then WebBrowser1.Stop()
            ToolStripMenuItem2.Text = "Daily"
            MonthToolStripMenuItem1.Text = "Two days"
            MonthsToolStripMenuItem2.Text = "Weekly"
            MonthsToolStripMenuItem3.Text = "Bi-weekly"
            YearToolStripMenuItem1.Text = "Monthly"
            YearsToolStripMenuItem1.Text = "Intraday"
            Dim mLib As New MetaLib
            mLib.OpenDirectory(eoddir, FileAccess.ReadWrite)
            mLib.OpenSecuritySymbol(symbol)
            ' A security with fewer than 90 price records left goes to EODchart instead of the
            ' indicator charts. currentsymbol and currentname are still set so that EODchart and
            ' later actions know the stock.
            If mLib.PriceRecordsLeft < 90 Then
                ichart.clear()
                mLib.CloseDirectory()
                XyChartNETCtl.Title.Label = name
                currentsymbol = symbol
                currentname = name
                EODchart()
                Exit Function
            End If
            mLib.CloseDirectory()
            ToolStripStatusLabel2.Text = ""
            ToolStripProgressBar2.Minimum = 0
            ToolStripProgressBar2.Maximum = 100
            ToolStripProgressBar2.Value = 0
            ToolStripProgressBar2.Visible = True
            Me.SplitContainer1.SendToBack()
            With ToolStripStatusLabel1
                If ToolStripProgressBar1.Visible = True Then
                    ' Sizes the status label from the space left over. For example, a client width
                    ' of 1000 with a 200-pixel progress bar gives 400 + 50 = 450; without the bar
                    ' it is 500 + 150 = 650.
                    .Width = (Me.ClientRectangle.Width - ToolStripProgressBar1.Width) / 2 + 50
                Else
                    .Width = Me.ClientRectangle.Width / 2 + 150
                End If
            End With
            ToolStripProgressBar2.Value = 10
            Dim loadstatus As Object

            ' getarray reports 200 when the prices load; any other value takes the failure branch.
            loadstatus = ichart.getarray(symbol, eoddir)
            ichart.timeperiod(timeinterval, 0)
            ' The 90-bar minimum is checked again after timeperiod, since applying timeinterval
            ' can shorten a series that passed the raw record check.
            If ichart.countlist(0) < 90 Then
                ichart.clear()
                XyChartNETCtl.Title.Label = name
                currentsymbol = symbol
                currentname = name
                EODchart()
                Exit Function
            End If
            If loadstatus = 200 Then
                XyChartNETCtl.Enabled = True
                ToolStripProgressBar2.Value = 30
                MovingAverage.Ema12Values.Clear()
                MovingAverage.create(12)
                _xmlDocument.Load("settings.xml")
                ' The two configurable EMA periods come from settings/<database>/EODcharts. They
                ' fall back to 12 and 26 when that node is missing or duplicated. The second
                ' createall call receives ichart.countlist(0) instead of 0.
                Dim n As XmlNodeList = _xmlDocument.SelectNodes("settings/" & database(numbase) & "/EODcharts")
                If n.Count = 1 Then
                    Dim r As XmlNode = n(0)
                    MovingAverage.emalist.Clear()
                    MovingAverage.createall(r("ema1").InnerText, 0)
                    MovingAverage.createall(r("ema2").InnerText, ichart.countlist(0))
                Else
                    MovingAverage.emalist.Clear()
                    MovingAverage.createall(12, 0)
                    MovingAverage.createall(26, ichart.countlist(0))
                End If
                MovingAverage.create(26)
                ToolStripProgressBar2.Value = 50
                ' Indicators are built in a fixed order after the moving averages;
                ' MacdIndicator.create runs again after TradingSimulator.create.
                MacdIndicator.create()
                ToolStripProgressBar2.Value = 60
                stochastic.create(30, 16)
                ToolStripProgressBar2.Value = 70
                RsiCalculator.create(14)
                ToolStripProgressBar2.Value = 75
                aroon.create(25)
                ToolStripProgressBar2.Value = 80
                TradingSimulator.create(50, 25, 5)
                MacdIndicator.create()
                ToolStripProgressBar2.Value = 85
                MoneyFlowIndex.create(14)
                ToolStripProgressBar2.Value = 90
                RocCalculator.create(12)
                ToolStripProgressBar2.Value = 95
                chaikin.create(21)
                ToolStripProgressBar2.Value = 100
                ToolStripProgressBar2.Visible = False
                XyChartNETCtl.Title.Label = name
                currentsymbol = symbol
                currentname = name
                ' A saved _dayCount larger than the bars available past emax is reset to 0, so the
                ' default window applies.
                If _dayCount > ichart.countlist(0) - emax Then
                    _dayCount = 0
                End If
                Dim q As Object
                If _dayCount = 0 Then
                    ' The default window is 75 bars, or half of what is available past emax when
                    ' that is 75 or less. For example, 200 bars with emax 26 leaves 174, giving
                    ' 75; 100 bars leaves 74, giving 37.
                    If (ichart.countlist(0) - emax) > 75 Then
                        q = plotquick(nplot, 75, 0)
                    Else
                        q = plotquick(nplot, ((ichart.countlist(0) - emax) / 2), 0)
                    End If
                ElseIf _dayCount > 0 Then
                    q = plotquick(nplot, _dayCount, 0)
                End If
                ' plotquick returns 1 when it drew; only then are the chart labels, link labels
                ' and strip 2 brought forward.
                If q = 1 Then
                    XyChartNETCtl.BringToFront()
                    chartlabel(0)
                    Dim bold2 As New Font("Microsoft Sans Serif", 8, FontStyle.Bold)
                    LinkLabel1.Visible = True
                    LinkLabel2.Visible = True
                    LinkLabel3.Visible = True
                    ' The third link is placed 65 pixels above ListBox2.
                    LinkLabel3.Top = ListBox2.Top - 65
                    LinkLabel4.Visible = False
                    LinkLabel1.Font = bold2
                    LinkLabel1.Text = "Intraday charts"
                    LinkLabel1.BringToFront()
                    LinkLabel2.BringToFront()
                    LinkLabel3.BringToFront()
                    showstrip(2)
                End If
                HScrollBar1.BringToFront()
                XyChartNETCtl_CrossHairsNotSelected()
                Timer4.Enabled = True
                ' Timer4 is the only timer restarted after a successful load; Timers 1, 2, 3 and 5
                ' stay off.
                ToolStripStatusLabel2.Text = "Last update " & Now.ToLocalTime
                XyChartNETCtl.Focus()
                Return 1
            Else
                XyChartNETCtl.BringToFront()
                Timer4.Enabled = False
                MsgBox("Unable to plot chart for " & name & ". Check if this stock is present in the end-of-day data directory.", MsgBoxStyle.Information)
                ToolStripProgressBar2.Value = 0
                ToolStripProgressBar2.Visible = False
                ' Disabling menu item 0 also blocks the plot double-click handler until a later
                ' successful load re-enables it.
                ContextMenuStrip1.Items(0).Enabled = False
                ContextMenuStrip1.Items(1).Enabled = False
                ContextMenuStrip1.Items(2).Enabled = False
                ContextMenuStrip1.Items(3).Enabled = False
                ContextMenuStrip1.Items(5).Enabled = False
                ContextMenuStrip1.Items(6).Enabled = False
                Return 0
            End If
        Catch ex As Exception
            ' On an exception the chart control is disabled and Timer4 stopped. Nothing is
            ' returned, so callers see Nothing rather than 0.
            XyChartNETCtl.Refresh()
            ToolStripProgressBar2.Value = 0
            ToolStripProgressBar2.Visible = False
            XyChartNETCtl.Enabled = False
            Timer4.Enabled = False
        End Try
    End Function

    ''' <summary>
    ''' Paints one ListBox2 row: highlight text on selected rows, black regular text otherwise. When
    ''' e.Index is -1, as for an empty list, the Items lookup throws and the catch leaves the row
    ''' unpainted.
    ''' </summary>
    Private Sub ListBox2_DrawItem(sender As Object, e As DrawItemEventArgs)
        Try
            e.DrawBackground()

            Dim Brush As Brush = System.Drawing.SystemBrushes.ControlText
            Dim Font As Font = e.Font

            If (e.State And DrawItemState.Selected) > 0 Then
                Brush = System.Drawing.SystemBrushes.HighlightText

            Else
                Brush = System.Drawing.Brushes.Black
                ' The regular font is created per row, so it is disposed after drawing. The
                ' comparison below ensures e.Font, which the event owns, is never disposed.
                Font = New Font(Font.FontFamily, Font.Size, FontStyle.Regular)

            End If
            e.Graphics.DrawString(ListBox2.Items(e.Index).ToString(), Font, Brush, e.Bounds.X, e.Bounds.Y)
            If Not Font Is e.Font Then Font.Dispose()
        Catch ex As Exception
        End Try

    End Sub


End Class
