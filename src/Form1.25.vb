' Wires Form1's toolbar, menu, link and chart events to their actions: showing other forms,
' loading reference pages into WebBrowser1, passing video addresses to the shell, and restyling
' four tool strips. The rest drives a four-panel intraday view held in splitchart1 to splitchart4.
' A company name typed into a panel's box is looked up in the comma-separated exchange file, and
' the panel is loaded with intraday and drawn with plotsetup then PlotYahoo. Timer7 then reloads
' all four panels on each tick. Expanding a panel stops Timer7 and passes its symbol and name to
' expandchart, which selects the matching ListBox1 row or falls back to createcharts. SplitSearch
' and expandchart both read the exchange file through file number 1, so each closes it after its
' read loop and again in its Catch.
Imports System.Security.Permissions
Imports System
Imports System.Data.OleDb
Imports System.ComponentModel
Imports System.Threading
Imports System.Windows.Forms
Imports System.Drawing
Imports XYChartNet
Imports MetaLib.Indicators
Imports MetaLib
Imports System.Drawing.Printing
Imports Newtonsoft.Json
Imports System.Data.Odbc


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so XyChartNETCtl1_PlotDoubleClick can bind through its Handles clause;
    ''' Timer7_Tick also refreshes the panels only while this control is visible.
    ''' </summary>
    Friend WithEvents XyChartNETCtl1 As XYChartNet.XYChartNETCtl

    Private Sub ToolStripButton47_Click(sender As Object, e As EventArgs) Handles ToolStripButton47.Click
        Form8.Show()
        ' SelectTab takes a zero-based index, so 2 opens the form on its third tab; Show comes
        ' first so the form is displayed before the tab switches.
        Form8.TabControl1.SelectTab(2)

    End Sub
    Private Sub ToolStripButton48_Click(sender As Object, e As EventArgs) Handles ToolStripButton48.Click
        ' Any exception from showing Form16 is swallowed, so a failure gives the user no message.
        Try
            Form16.Show()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ToolStripMenuItem4_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem4.Click
        ' Each help item from here calls browsersetup first, then navigates WebBrowser1 and gives
        ' it focus so keystrokes go to the loaded page.
        browsersetup()
        WebBrowser1.Navigate("http://www.chartsupport.example/Support.html")
        WebBrowser1.Focus()
    End Sub

    Private Sub ToolStripMenuItem5_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem5.Click
        browsersetup()
        WebBrowser1.Navigate("http://www.investopedia.com/university/technical/")
        WebBrowser1.Focus()
    End Sub

    Private Sub ToolStripMenuItem7_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem7.Click
        browsersetup()
        WebBrowser1.Navigate("http://www.investopedia.com/terms/s/sma.asp")
        WebBrowser1.Focus()
    End Sub

    Private Sub ToolStripMenuItem8_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem8.Click
        browsersetup()
        WebBrowser1.Navigate("http://www.investopedia.com/terms/e/ema.asp")
        WebBrowser1.Focus()
    End Sub

    Private Sub ToolStripMenuItem9_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem9.Click
        browsersetup()
        WebBrowser1.Navigate("https://www.youtube.com/watch?v=6UFNrnlhSM8")
        WebBrowser1.Focus()
    End Sub

    Private Sub ToolStripMenuItem10_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem10.Click
        browsersetup()
        WebBrowser1.Navigate("http://www.investopedia.com/terms/s/stochasticoscillator.asp")
        WebBrowser1.Focus()
    End Sub

    Private Sub ToolStripMenuItem11_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem11.Click
        browsersetup()
        WebBrowser1.Navigate("http://www.investopedia.com/terms/r/rsi.asp")
        WebBrowser1.Focus()
    End Sub

    Private Sub ToolStripMenuItem12_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem12.Click
        browsersetup()
        WebBrowser1.Navigate("http://www.investopedia.com/terms/a/aroonoscillator.asp")
        WebBrowser1.Focus()
    End Sub

    Private Sub ToolStripMenuItem13_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem13.Click
        browsersetup()
        WebBrowser1.Navigate("http://www.investopedia.com/terms/m/macd.asp")
        WebBrowser1.Focus()
    End Sub

    Private Sub ToolStripMenuItem14_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem14.Click
        browsersetup()
        WebBrowser1.Navigate("http://www.investopedia.com/terms/m/mfi.asp")
        WebBrowser1.Focus()
    End Sub

    Private Sub ToolStripMenuItem15_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem15.Click
        browsersetup()
        WebBrowser1.Navigate("http://www.investopedia.com/terms/p/pricerateofchange.asp")
        WebBrowser1.Focus()
    End Sub

    Private Sub ToolStripMenuItem16_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem16.Click
        browsersetup()
        WebBrowser1.Navigate("http://www.investopedia.com/terms/c/chaikinoscillator.asp")
        WebBrowser1.Focus()
    End Sub

    Private Sub ToolStripMenuItem17_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem17.Click
        browsersetup()
        WebBrowser1.Navigate("http://www.investopedia.com/university/stocks/")
        WebBrowser1.Focus()
    End Sub

    Private Sub ToolStripMenuItem18_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem18.Click
        browsersetup()
        WebBrowser1.Navigate("http://www.investopedia.com/university/futures/")
        WebBrowser1.Focus()
    End Sub

    Private Sub ToolStripMenuItem19_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem19.Click

        browsersetup()
        WebBrowser1.Navigate("http://www.investopedia.com/university/options/")
        WebBrowser1.Focus()
    End Sub

    Private Sub ToolStripMenuItem20_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem20.Click
        browsersetup()
        WebBrowser1.Navigate("http://www.investopedia.com/university/commodities/")
        WebBrowser1.Focus()
    End Sub

    ''' <summary>
    ''' Items 21 to 37 repeat items 4 to 20 in another menu by calling the matching handler with Me
    ''' as sender. The number is 17 higher, so item 24 calls item 7, and none of the called handlers
    ''' read sender or e.
    ''' </summary>
    Private Sub ToolStripMenuItem21_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem21.Click
        ToolStripMenuItem4_Click(Me, e)
    End Sub

    Private Sub ToolStripMenuItem22_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem22.Click
        ToolStripMenuItem5_Click(Me, e)
    End Sub

    Private Sub ToolStripMenuItem24_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem24.Click
        ToolStripMenuItem7_Click(Me, e)
    End Sub

    Private Sub ToolStripMenuItem25_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem25.Click
        ToolStripMenuItem8_Click(Me, e)
    End Sub

    Private Sub ToolStripMenuItem26_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem26.Click
        ToolStripMenuItem9_Click(Me, e)
    End Sub

    Private Sub ToolStripMenuItem27_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem27.Click
        ToolStripMenuItem10_Click(Me, e)
    End Sub

    Private Sub ToolStripMenuItem28_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem28.Click
        ToolStripMenuItem11_Click(Me, e)
    End Sub

    Private Sub ToolStripMenuItem29_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem29.Click
        ToolStripMenuItem12_Click(Me, e)
    End Sub

    Private Sub ToolStripMenuItem30_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem30.Click
        ToolStripMenuItem13_Click(Me, e)
    End Sub

    Private Sub ToolStripMenuItem31_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem31.Click
        ToolStripMenuItem14_Click(Me, e)
    End Sub

    Private Sub ToolStripMenuItem32_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem32.Click
        ToolStripMenuItem15_Click(Me, e)
    End Sub

    Private Sub ToolStripMenuItem33_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem33.Click
        ToolStripMenuItem16_Click(Me, e)
    End Sub

    Private Sub ToolStripMenuItem34_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem34.Click
        ToolStripMenuItem17_Click(Me, e)
    End Sub

    Private Sub ToolStripMenuItem35_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem35.Click
        ToolStripMenuItem18_Click(Me, e)
    End Sub

    Private Sub ToolStripMenuItem36_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem36.Click
        ToolStripMenuItem19_Click(Me, e)
    End Sub

    Private Sub ToolStripMenuItem37_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem37.Click
        ToolStripMenuItem20_Click(Me, e)
    End Sub

    Private Sub ToolStripMenuItem38_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem38.Click
        browsersetup()
        WebBrowser1.Navigate("http://www.quotedata.example")
        WebBrowser1.Focus()
    End Sub

    Private Sub ToolStripMenuItem39_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem39.Click
        browsersetup()
        WebBrowser1.Navigate("http://metastock.com/lorverio2m")
        WebBrowser1.Focus()
    End Sub


    Private Sub ToolStripMenuItem40_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem40.Click
        Try
            ' Process.Start with an address hands it to the shell, which opens it in the default
            ' browser rather than WebBrowser1; any failure is swallowed by the empty Catch.
            System.Diagnostics.Process.Start("https://youtu.be/VXuXPQx0zpc")
        Catch ex As Exception

        End Try

    End Sub

    Private Sub ToolStripMenuItem41_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem41.Click
        Try
            ' Same address as ToolStripMenuItem40_Click, with the same silent failure.
            System.Diagnostics.Process.Start("https://youtu.be/VXuXPQx0zpc")
        Catch ex As Exception

        End Try
    End Sub
    Private Sub ToolStrip9_LayoutCompleted(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStrip9.LayoutCompleted
        ' A fresh renderer is assigned after every completed layout pass, not just once; the
        ' handlers for strips 10 to 12 below do the same.
        ToolStrip9.Renderer = New MainFormToolStripRenderer()
    End Sub
    Private Sub ToolStrip10_LayoutCompleted(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStrip10.LayoutCompleted
        ToolStrip10.Renderer = New MainFormToolStripRenderer()
    End Sub
    Private Sub ToolStrip11_LayoutCompleted(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStrip11.LayoutCompleted
        ToolStrip11.Renderer = New MainFormToolStripRenderer()
    End Sub
    Private Sub ToolStrip12_LayoutCompleted(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStrip12.LayoutCompleted
        ToolStrip12.Renderer = New MainFormToolStripRenderer()
    End Sub

    ''' <summary>
    ''' Loads panel x (1 to 4) from a company name. The exchange file is read as comma-separated
    ''' rows with the symbol in the first field and the name in the second; the first row whose name
    ''' equals search exactly (ordinal, case-sensitive) supplies the symbol. With no match, or with
    ''' x outside 1 to 4, no panel changes. A row without a comma throws and ends the search through
    ''' the Catch, which closes the file.
    ''' </summary>
    Function SplitSearch(search As String, x As Integer)
        ' stk is an untyped Object that receives the symbol from the matching row's first field;
        ' it is read only when flag is 1.
        Dim stk
        ' flag becomes 1 only when a row matched, and it alone decides whether any panel is
        ' loaded.
        Dim flag As Integer = 0
        Dim count As Integer = 0

        Try

            FileOpen(1, exchange, OpenMode.Input)

            Do While Not EOF(1)
                Dim x3 As String = LineInput(1)
                ' Splitting on every comma means fields past the second are ignored, and a name
                ' that itself contains a comma is split and can never match. For example, row
                ' "S1,N1" searched with "N1" gives y = {"S1","N1"}, so stk becomes "S1".
                Dim y As String() = x3.Split(New Char() {","c})

                Dim my_name = y(1)

                If String.Equals(search, my_name) Then
                    stk = y(0)
                    flag = 1
                    ' Exit Do keeps the first matching row; later rows with the same name are
                    ' never read.
                    Exit Do

                End If
                count = count + 1

            Loop

            ' The file is closed before any panel loads, so number 1 is already released if
            ' loading fails.
            FileClose(1)
            If flag = 1 Then
                ' x picks the panel. Each case uses its own text box, splitchart and expand button
                ' but shares Timer7; for example, x = 3 clears ToolStripTextBox4 and loads
                ' splitchart3.
                Select Case x
                    Case 1
                        ' The search box is emptied before the load, so the typed name is gone
                        ' whether or not the load succeeds.
                        ToolStripTextBox2.Text = ""
                        Dim er As Object = splitchart1.intraday(stk, search, "1m")
                        ' er is an Object, so this comparison is late-bound. Only a result equal
                        ' to 200 leads to plotsetup then PlotYahoo, turns on the Timer7 refresh
                        ' and enables the panel's expand button.
                        If er = 200 Then
                            splitchart1.plotsetup()
                            splitchart1.PlotYahoo()
                            Timer7.Enabled = True
                            ToolStripButton7.Enabled = True
                        Else
                            ' Any other result disables the expand button, so expandchart can no
                            ' longer be reached from that button.
                            ToolStripButton7.Enabled = False
                            MsgBox("Unable to load price chart for this stock.", vbExclamation)
                        End If
                    ' Cases 2 to 4 repeat case 1 with ToolStripTextBox3 to 5, splitchart2 to 4,
                    ' and buttons 17, 49 and 50.
                    Case 2
                        ToolStripTextBox3.Text = ""
                        Dim er As Object = splitchart2.intraday(stk, search, "1m")
                        If er = 200 Then
                            splitchart2.plotsetup()
                            splitchart2.PlotYahoo()
                            Timer7.Enabled = True
                            ToolStripButton17.Enabled = True
                        Else
                            ToolStripButton17.Enabled = False
                            MsgBox("Unable to load price chart for this stock.", vbExclamation)
                        End If
                    Case 3
                        ToolStripTextBox4.Text = ""
                        Dim er As Object = splitchart3.intraday(stk, search, "1m")
                        If er = 200 Then
                            splitchart3.plotsetup()
                            splitchart3.PlotYahoo()
                            Timer7.Enabled = True
                            ToolStripButton49.Enabled = True
                        Else
                            ToolStripButton49.Enabled = False
                            MsgBox("Unable to load price chart for this stock.", vbExclamation)
                        End If
                    Case 4
                        ToolStripTextBox5.Text = ""
                        Dim er As Object = splitchart4.intraday(stk, search, "1m")
                        If er = 200 Then
                            splitchart4.plotsetup()
                            splitchart4.PlotYahoo()
                            Timer7.Enabled = True
                            ToolStripButton50.Enabled = True
                        Else
                            ToolStripButton50.Enabled = False
                            MsgBox("Unable to load price chart for this stock.", vbExclamation)
                        End If

                End Select
            End If
            ' Stamped after any search that read the file without throwing, including one with no
            ' match or an x outside 1 to 4; an exception skips it.
            ToolStripStatusLabel2.Text = "Last update " & Now.ToLocalTime
        Catch ex As Exception
            ' Reached when the file cannot be opened, a row lacks a second field, or a panel load
            ' throws; the user sees nothing.
            FileClose(1)

        End Try

    End Function


    Private Sub ToolStripTextBox2_GotFocus(sender As Object, e As EventArgs) Handles ToolStripTextBox2.GotFocus
        ' Every time the box gains focus it turns black and loses its text, so any earlier entry
        ' must be retyped.
        ToolStripTextBox2.ForeColor = Color.Black
        ToolStripTextBox2.Text = Nothing

    End Sub

    Private Sub ToolStripTextBox2_KeyDown(sender As Object, e As KeyEventArgs) Handles ToolStripTextBox2.KeyDown

        ' Only Enter starts a lookup, and the text goes through exactly as typed, so case and
        ' spacing must match the file's name field; SplitSearch's return value is ignored.
        If (e.KeyCode = Keys.Enter) Then

            SplitSearch(ToolStripTextBox2.Text, 1)

        End If
    End Sub
    ''' <summary>
    ''' Stops Timer7 so the four panels stop reloading; expandchart stops it directly as well.
    ''' </summary>
    Function splitTimeroff()
        Timer7.Enabled = False
    End Function

    Function expandchart(ByVal symbol As String, ByVal name As String)
        Dim stk
        Dim flag As Integer = 0
        Dim count As Integer = 0

        Try
            ' An empty symbol returns before Timer7 is touched, so the panels keep refreshing.
            If symbol = "" Then
                Exit Function
            End If

            ' The split-view refresh stops before the lookup and stays off if anything below
            ' throws.
            Timer7.Enabled = False


            FileOpen(1, exchange, OpenMode.Input)

            Do While Not EOF(1)
                Dim x3 As String = LineInput(1)
                Dim y As String() = x3.Split(New Char() {","c})

                Dim my_name = y(1)

                If String.Equals(name, my_name) Then
                    ' Here the zero-based row number is kept instead of the symbol. A name on the
                    ' third row gives count 2, so ListBox1.SelectedIndex becomes 2. This picks the
                    ' right item only while ListBox1 holds one item per file row, in the same
                    ' order.
                    stk = count

                    flag = 1
                    Exit Do

                End If
                count = count + 1

            Loop

            FileClose(1)
            If flag = 1 Then
                ListBox1.SelectedIndex = stk

            Else
                ' A name not found in the file still gets a chart, built by createcharts from the
                ' symbol and name passed in.
                createcharts(symbol, name)
            End If

        Catch ex As Exception
            ' Also reached when SelectedIndex is out of range for ListBox1 or createcharts throws;
            ' the caller sees no error.
            FileClose(1)

        End Try

    End Function

    Private Sub ContextMenuStrip1_Opening(sender As Object, e As CancelEventArgs)


    End Sub

    Private Sub ContextMenuStrip2_Opening(sender As Object, e As CancelEventArgs) Handles ContextMenuStrip2.Opening


    End Sub

    Private Sub ToolTip1_Popup(sender As Object, e As PopupEventArgs) Handles ToolTip1.Popup

    End Sub

    Private Sub ToolStripProgressBar1_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub ToolStripButton7_Click(sender As Object, e As EventArgs) Handles ToolStripButton7.Click
        Try
            ' Opens panel 1's current stock as the main chart. This file enables the button only
            ' after a panel 1 load that returned 200.
            expandchart(splitchart1.currentsymbol, splitchart1.currentname)
        Catch ex As Exception

        End Try

    End Sub

    Private Sub Timer7_Tick(sender As Object, e As EventArgs) Handles Timer7.Tick
        Dim er1 As Integer = 0
        Dim er2 As Integer = 0
        Dim er3 As Integer = 0
        Dim er4 As Integer = 0

        Try

            ' A tick does nothing unless XyChartNETCtl1 is visible and the local hour is below 17.
            ' At 16:59 the panels reload, but from 17:00 until midnight each tick is skipped while
            ' Timer7 stays enabled.
            If XyChartNETCtl1.Visible = True And Now.Hour < 17 Then
                ToolStripStatusLabel2.Text = ""
                ToolStripProgressBar2.Minimum = 0
                ToolStripProgressBar2.Maximum = 100
                ToolStripProgressBar2.Value = 0
                ToolStripProgressBar2.Visible = True

                ' Each panel reloads its own currentsymbol and currentname. A result other than
                ' 200 skips plotting for that panel without touching its expand button. The
                ' progress bar steps to 25, 50, 75, 90, then 100.
                er1 = splitchart1.intraday(splitchart1.currentsymbol, splitchart1.currentname, "1m")
                ToolStripProgressBar2.Value = 25
                If er1 = 200 Then
                    splitchart1.plotsetup()
                    splitchart1.PlotYahoo()
                End If
                er2 = splitchart2.intraday(splitchart2.currentsymbol, splitchart2.currentname, "1m")
                ToolStripProgressBar2.Value = 50
                If er2 = 200 Then
                    splitchart2.plotsetup()
                    splitchart2.PlotYahoo()
                End If
                er3 = splitchart3.intraday(splitchart3.currentsymbol, splitchart3.currentname, "1m")
                ToolStripProgressBar2.Value = 75
                If er3 = 200 Then
                    splitchart3.plotsetup()
                    splitchart3.PlotYahoo()
                End If
                er4 = splitchart4.intraday(splitchart4.currentsymbol, splitchart4.currentname, "1m")
                ToolStripProgressBar2.Value = 90
                If er4 = 200 Then
                    splitchart4.plotsetup()
                    splitchart4.PlotYahoo()
                End If
                ToolStripProgressBar2.Value = 100
                ToolStripProgressBar2.Visible = False
                ToolStripStatusLabel2.Text = "Last update " & Now.ToLocalTime
            End If
        Catch ex As Exception
            ' An exception from one panel skips the panels after it for this tick and leaves the
            ' status label blank, since it was cleared at the start.
            ToolStripProgressBar2.Visible = False

        End Try

    End Sub

    Private Sub LinkLabel4_Click(sender As Object, e As EventArgs) Handles LinkLabel4.Click
        Dim er1 As Integer = 0
        Dim er2 As Integer = 0
        Dim er3 As Integer = 0
        Dim er4 As Integer = 0
        Try
            ' Timers 1 to 5 are switched off and stay off even if loading fails below.
            Timer1.Enabled = False
            Timer2.Enabled = False
            Timer3.Enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False

            ToolStripStatusLabel2.Text = ""
            ToolStripProgressBar2.Minimum = 0
            ToolStripProgressBar2.Maximum = 100
            ToolStripProgressBar2.Value = 0
            ToolStripProgressBar2.Visible = True

            ' Panel 1 is loaded from the form-level currentsymbol and currentname rather than
            ' splitchart1's, while panels 2 to 4 reload what they already held.
            er1 = splitchart1.intraday(currentsymbol, currentname, "1m")
            ToolStripProgressBar2.Value = 25
            ' Unlike Timer7_Tick, each panel's expand button here follows its result: enabled on
            ' 200, disabled otherwise.
            If er1 = 200 Then
                ToolStripButton7.Enabled = True
                splitchart1.plotsetup()
                splitchart1.PlotYahoo()
            Else
                ToolStripButton7.Enabled = False
            End If
            er2 = splitchart2.intraday(splitchart2.currentsymbol, splitchart2.currentname, "1m")
            ToolStripProgressBar2.Value = 50
            If er2 = 200 Then
                ToolStripButton17.Enabled = True
                splitchart2.plotsetup()
                splitchart2.PlotYahoo()
            Else
                ToolStripButton17.Enabled = False
            End If
            er3 = splitchart3.intraday(splitchart3.currentsymbol, splitchart3.currentname, "1m")
            ToolStripProgressBar2.Value = 75
            If er3 = 200 Then
                ToolStripButton49.Enabled = True
                splitchart3.plotsetup()
                splitchart3.PlotYahoo()
            Else
                ToolStripButton49.Enabled = False
            End If
            er4 = splitchart4.intraday(splitchart4.currentsymbol, splitchart4.currentname, "1m")
            ToolStripProgressBar2.Value = 90
            If er4 = 200 Then
                ToolStripButton50.Enabled = True
                splitchart4.plotsetup()
                splitchart4.PlotYahoo()
            Else
                ToolStripButton50.Enabled = False
            End If
            ToolStripProgressBar2.Value = 100
            ToolStripProgressBar2.Visible = False
            ToolStripStatusLabel2.Text = "Last update " & Now.ToLocalTime

            ' These steps run only after all four loads have returned without an exception, so
            ' Timer7 starts and SplitContainer3 comes to the front only then.
            tabletop = 0
            showstrip(3)
            clearselect()
            Timer7.Enabled = True
            SplitContainer3.BringToFront()

        Catch ex As Exception
            ' On failure the bar is filled and hidden, a message is shown, and Timer7 is left as
            ' it was.
            ToolStripProgressBar2.Value = 100
            ToolStripProgressBar2.Visible = False

            MsgBox("Unable to load multiple chart control.", vbExclamation)
        End Try

    End Sub

    Private Sub ToolStripTextBox3_GotFocus(sender As Object, e As EventArgs) Handles ToolStripTextBox3.GotFocus
        ToolStripTextBox3.ForeColor = Color.Black
        ToolStripTextBox3.Text = Nothing

    End Sub

    ''' <summary>
    ''' Enter searches for panel 2; the boxes for panels 3 and 4 below follow the same pattern with
    ''' 3 and 4.
    ''' </summary>
    Private Sub ToolStripTextBox3_KeyDown(sender As Object, e As KeyEventArgs) Handles ToolStripTextBox3.KeyDown

        If (e.KeyCode = Keys.Enter) Then

            SplitSearch(ToolStripTextBox3.Text, 2)

        End If
    End Sub

    ''' <summary>
    ''' Expands panel 2's current stock; the buttons for panels 3 and 4 below do the same for
    ''' splitchart3 and splitchart4.
    ''' </summary>
    Private Sub ToolStripButton17_Click(sender As Object, e As EventArgs) Handles ToolStripButton17.Click
        Try
            expandchart(splitchart2.currentsymbol, splitchart2.currentname)
        Catch ex As Exception

        End Try

    End Sub

    Private Sub ToolStripTextBox4_GotFocus(sender As Object, e As EventArgs) Handles ToolStripTextBox4.GotFocus
        ToolStripTextBox4.ForeColor = Color.Black
        ToolStripTextBox4.Text = Nothing

    End Sub

    Private Sub ToolStripTextBox4_KeyDown(sender As Object, e As KeyEventArgs) Handles ToolStripTextBox4.KeyDown

        If (e.KeyCode = Keys.Enter) Then

            SplitSearch(ToolStripTextBox4.Text, 3)

        End If
    End Sub

    Private Sub ToolStripButton49_Click(sender As Object, e As EventArgs) Handles ToolStripButton49.Click
        Try
            expandchart(splitchart3.currentsymbol, splitchart3.currentname)
        Catch ex As Exception

        End Try

    End Sub

    Private Sub ToolStripTextBox5_GotFocus(sender As Object, e As EventArgs) Handles ToolStripTextBox5.GotFocus
        ToolStripTextBox5.ForeColor = Color.Black
        ToolStripTextBox5.Text = Nothing

    End Sub

    Private Sub ToolStripTextBox5_KeyDown(sender As Object, e As KeyEventArgs) Handles ToolStripTextBox5.KeyDown

        If (e.KeyCode = Keys.Enter) Then

            SplitSearch(ToolStripTextBox5.Text, 4)

        End If
    End Sub

    Private Sub ToolStripButton50_Click(sender As Object, e As EventArgs) Handles ToolStripButton50.Click
        Try
            expandchart(splitchart4.currentsymbol, splitchart4.currentname)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Double-clicking a plot expands that panel just as its expand button does, but it works even
    ''' while the button is disabled; Index and the click position are ignored.
    ''' </summary>
    Private Sub XyChartNETCtl1_PlotDoubleClick(Index As Integer, xPos As Integer, yPos As Integer) Handles XyChartNETCtl1.PlotDoubleClick

        Try
            expandchart(splitchart1.currentsymbol, splitchart1.currentname)
        Catch ex As Exception

        End Try

    End Sub
    Private Sub XyChartNETCtl2_PlotDoubleClick(Index As Integer, xPos As Integer, yPos As Integer) Handles XyChartNETCtl2.PlotDoubleClick

        Try
            expandchart(splitchart2.currentsymbol, splitchart2.currentname)
        Catch ex As Exception

        End Try

    End Sub
    Private Sub XyChartNETCtl3_PlotDoubleClick(Index As Integer, xPos As Integer, yPos As Integer) Handles XyChartNETCtl3.PlotDoubleClick

        Try
            expandchart(splitchart3.currentsymbol, splitchart3.currentname)
        Catch ex As Exception

        End Try

    End Sub
    Private Sub XyChartNETCtl4_PlotDoubleClick(Index As Integer, xPos As Integer, yPos As Integer) Handles XyChartNETCtl4.PlotDoubleClick

        Try
            expandchart(splitchart4.currentsymbol, splitchart4.currentname)
        Catch ex As Exception

        End Try

    End Sub

    Private Sub ToolStripMenuItem42_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem42.Click
        Try
            ' Same video address as the menu items above, opened through the shell with failures
            ' ignored.
            System.Diagnostics.Process.Start("https://youtu.be/VXuXPQx0zpc")
        Catch ex As Exception

        End Try
    End Sub
    Private Sub LinkLabel5_Click(sender As Object, e As EventArgs) Handles LinkLabel5.Click
        Try
            System.Diagnostics.Process.Start("https://youtu.be/VXuXPQx0zpc")
        Catch ex As Exception

        End Try
    End Sub

End Class
