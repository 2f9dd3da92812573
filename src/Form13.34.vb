' Handles part of the Form13 window: switching between a dark and a light color scheme and saving
' the choice to settings.xml, darkening text boxes on focus, starting comparison or multiple-chart
' loads from the search box, swapping two web browser views as their documents finish loading,
' toggling backtest mode, and loading comparison data on a background worker. Form-level flags
' such as splitchart, compare, chartcolor and pdata pick the path each handler takes. The
' comparison load runs on BackgroundWorker7: DoWork chooses a period string from the radio buttons
' and fetches data through normalchart. RunWorkerCompleted then redraws according to
' normalchart.errorcall and resets it to 0.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic
Imports System.Text.RegularExpressions
Imports System.Math
Imports System.Security.Permissions
Imports System.Data.OleDb
Imports System.Drawing.Drawing2D
Imports System.Xml
Imports System.Net.Mail
Imports System.Net.Mime

Partial Public Class Form13
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Flips chartcolor between 0 and 1, redraws whichever view is active, recolors the controls
    ''' through changecolor, and writes the value to settings.xml. While charttop, tabletop or news
    ''' equals 1 the handler returns at once, so neither the screen nor the file changes.
    ''' </summary>
    Private Sub ToolStripButton60_Click(sender As Object, e As EventArgs) Handles ToolStripButton60.Click
        Try
            If charttop = 1 Then
                Exit Sub
            End If
            If tabletop = 1 Then
                Exit Sub
            End If
            If news = 1 Then
                Exit Sub
            End If
            Panel9.SendToBack()
            Panel10.SendToBack()
            ' With no symbol loaded the flag is not flipped, but changecolor and the save below
            ' still run, so they reapply and rewrite the current value.
            If currentsymbol <> "" Then
                If chartcolor = 0 Then
                    chartcolor = 1
                Else
                    chartcolor = 0
                End If

                ' The redraw checks the multiple-charts view first, then compare mode, which is
                ' redrawn through the ToolStripButton62 handler. Otherwise it draws a single chart
                ' after resetting firstscroll to 0.
                If splitchart = 1 Then
                    alertTimercall = 1
                    showmultiplechart()
                Else
                    If compare = 1 Then
                        ToolStripButton62_Click(Me, e)
                    Else
                        firstscroll = 0
                        showchart(0)
                    End If
                End If
            End If
            changecolor()
            ' This inner Try catches a missing or malformed settings.xml, so the new colors still
            ' show on screen but are not saved.
            Try
                _xmlDocument.Load("settings.xml")
                Dim nodes As XmlNodeList = _xmlDocument.SelectNodes("settings/Color")
                Dim cnt As Integer = nodes.Count

                ' Exactly one settings/Color node means its chart child is overwritten. Any other
                ' count, zero or several, appends a new Color block under the root element.
                If cnt = 1 Then
                    For Each node As XmlNode In nodes
                        ' If the Color node has no chart child, node("chart") returns Nothing, the
                        ' assignment throws, and the inner Catch skips the save.
                        node("chart").InnerText = chartcolor
                        ' Because cnt is 1, this Save inside the loop runs only once.
                        _xmlDocument.Save("settings.xml")
                    Next
                Else
                    Dim xmstring As String

                    ' The block is built as text and parsed into a fragment. With chartcolor 1 the
                    ' result is a Color element holding a chart element whose text is 1.
                    xmstring = "<Color>" & vbCrLf &
                              vbTab & "<chart>" & chartcolor & "</chart>" & vbCrLf &
                            vbTab & "  </Color>"
                    _xmlDocument.Load("settings.xml")
                    Dim frag As XmlDocumentFragment = _xmlDocument.CreateDocumentFragment()
                    frag.InnerXml = xmstring
                    Dim root As XmlNode = _xmlDocument.DocumentElement
                    root.AppendChild(frag)
                    _xmlDocument.Save("settings.xml")
                End If
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Each GotFocus handler sets the box's text color to black.
    ''' </summary>
    Private Sub TextBox2_GotFocus(sender As Object, e As EventArgs) Handles TextBox2.GotFocus
        TextBox2.ForeColor = Color.Black
    End Sub

    Private Sub TextBox3_GotFocus(sender As Object, e As EventArgs) Handles TextBox3.GotFocus
        TextBox3.ForeColor = Color.Black
    End Sub

    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click
        Try
            WebBrowser3.Focus()
            ' Moves focus to WebBrowser3, then runs the simulator's profit calculation over
            ' TradingSimulator.sigarr. Any error is ignored.
            TradingSimulator.calculateprofit(TradingSimulator.sigarr)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub TextBox4_GotFocus(sender As Object, e As EventArgs) Handles TextBox4.GotFocus
        TextBox4.ForeColor = Color.Black
    End Sub

    Private Sub TextBox5_GotFocus(sender As Object, e As EventArgs) Handles TextBox5.GotFocus
        TextBox5.ForeColor = Color.Black
    End Sub

    ''' <summary>
    ''' Empties the box on focus, so the KeyDown lookup below starts from freshly typed text.
    ''' </summary>
    Private Sub TextBox1_GotFocus(sender As Object, e As EventArgs) Handles TextBox1.GotFocus
        TextBox1.ForeColor = Color.Black
        TextBox1.Text = Nothing
    End Sub

    Private Sub TextBox1_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox1.KeyDown
        Try
            ' Enter looks the name up in stockname (exact, case-sensitive); a name not in the list
            ' loads nothing. The multiple-charts view fills slot ncharts, compare mode adds a line.
            Dim found As Integer = stockname.IndexOf(TextBox1.Text)
            ' The And operator evaluates both sides, so the lookup runs on every key. When neither
            ' splitchart nor compare is 1, Enter does nothing. Calling RunWorkerAsync while that
            ' worker is busy throws InvalidOperationException, and the Catch swallows it.
            If e.KeyCode = Keys.Enter And found >= 0 Then
                If splitchart = 1 Then
                    splitsearch = found
                    BackgroundWorker4.RunWorkerAsync()
                ElseIf compare = 1 Then
                    comparesymbol = stocksymbol(found)
                    BackgroundWorker7.RunWorkerAsync()
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Applies the scheme chosen by chartcolor. With 1 the panels get gray (54,54,54), the text
    ''' turns white, the list and combo boxes get light gray (224,224,224), and the form becomes
    ''' near-black (12,12,12). Any other value restores system Control, Window and ControlText
    ''' colors. Declared as a Function, but it returns no value.
    ''' </summary>
    Function changecolor()
        Try
            If chartcolor = 1 Then

                SplitContainer6.Panel2.BackColor = Color.FromArgb(54, 54, 54)
                Panel11.BackColor = Color.FromArgb(54, 54, 54)
                Panel13.BackColor = Color.FromArgb(54, 54, 54)
                Panel6.BackColor = Color.FromArgb(54, 54, 54)
                Panel7.BackColor = Color.FromArgb(54, 54, 54)
                Panel8.BackColor = Color.FromArgb(54, 54, 54)
                Panel9.BackColor = Color.FromArgb(54, 54, 54)
                Panel10.BackColor = Color.FromArgb(54, 54, 54)
                Panel15.BackColor = Color.FromArgb(54, 54, 54)
                Panel16.BackColor = Color.FromArgb(54, 54, 54)
                Panel17.BackColor = Color.FromArgb(54, 54, 54)
                Panel18.BackColor = Color.FromArgb(54, 54, 54)
                Panel19.BackColor = Color.FromArgb(54, 54, 54)
                Panel20.BackColor = Color.FromArgb(54, 54, 54)
                PictureBox1.BackColor = Color.FromArgb(54, 54, 54)
                CheckedListBox1.BackColor = Color.FromArgb(54, 54, 54)

                Label2.ForeColor = Color.White
                Label15.ForeColor = Color.White
                Label16.ForeColor = Color.White
                Label17.ForeColor = Color.White
                Label23.ForeColor = Color.White

                Label18.BackColor = Color.FromArgb(54, 54, 54)
                Label18.ForeColor = Color.White
                Label19.BackColor = Color.FromArgb(54, 54, 54)
                Label19.ForeColor = Color.White
                Label20.BackColor = Color.FromArgb(54, 54, 54)
                Label20.ForeColor = Color.White
                Label21.ForeColor = Color.White
                Label22.ForeColor = Color.White
                Label4.ForeColor = Color.White
                Label3.ForeColor = Color.White
                RadioButton1.ForeColor = Color.White
                RadioButton2.ForeColor = Color.White
                RadioButton3.ForeColor = Color.White
                RadioButton4.ForeColor = Color.White
                RadioButton5.ForeColor = Color.White
                RadioButton6.ForeColor = Color.White
                RadioButton7.ForeColor = Color.White
                RadioButton8.ForeColor = Color.White
                RadioButton9.ForeColor = Color.White
                RadioButton10.ForeColor = Color.White


                CheckedListBox1.ForeColor = Color.White
                ' The dark scheme uses a flat single border, and the light branch goes back to
                ' Fixed3D.
                CheckedListBox1.BorderStyle = BorderStyle.FixedSingle

                Label8.ForeColor = Color.White
                Label9.ForeColor = Color.White
                Label10.ForeColor = Color.White
                Label11.ForeColor = Color.White
                Label12.ForeColor = Color.White
                Label13.ForeColor = Color.White
                Label14.ForeColor = Color.White

                GroupBox1.ForeColor = Color.White
                GroupBox2.ForeColor = Color.White
                GroupBox3.ForeColor = Color.White
                GroupBox4.ForeColor = Color.White

                CheckBox13.ForeColor = Color.White
                CheckBox14.ForeColor = Color.White

                ListBox1.BackColor = Color.FromArgb(224, 224, 224)
                ListBox2.BackColor = Color.FromArgb(224, 224, 224)
                ListBox3.BackColor = Color.FromArgb(224, 224, 224)
                ListBox4.BackColor = Color.FromArgb(224, 224, 224)
                ListBox5.BackColor = Color.FromArgb(224, 224, 224)
                ListBox6.BackColor = Color.FromArgb(224, 224, 224)
                ListBox7.BackColor = Color.FromArgb(224, 224, 224)

                ComboBox1.BackColor = Color.FromArgb(224, 224, 224)
                ComboBox2.BackColor = Color.FromArgb(224, 224, 224)
                DataGridView1.DefaultCellStyle.BackColor = Color.FromArgb(236, 240, 241)
                Me.BackColor = Color.FromArgb(12, 12, 12)

                ' Only the dark branch brings these five list boxes to the front; the light branch
                ' leaves the stacking order unchanged.
                ListBox1.BringToFront()
                ListBox2.BringToFront()
                ListBox5.BringToFront()
                ListBox6.BringToFront()
                ListBox7.BringToFront()
            Else
                SplitContainer6.Panel2.BackColor = Color.FromKnownColor(KnownColor.Control)
                Panel11.BackColor = Color.FromKnownColor(KnownColor.Control)
                Panel13.BackColor = Color.FromKnownColor(KnownColor.Control)
                ' Several light-mode panels copy the color of SplitContainer6.Panel2, which was
                ' set to Control two lines earlier, so they match it. The others are set to
                ' Window.
                Panel6.BackColor = SplitContainer6.Panel2.BackColor
                Panel7.BackColor = Color.FromKnownColor(KnownColor.Window)
                Panel8.BackColor = SplitContainer6.Panel2.BackColor
                Panel9.BackColor = Color.FromKnownColor(KnownColor.Window)
                Panel10.BackColor = SplitContainer6.Panel2.BackColor
                Panel15.BackColor = SplitContainer6.Panel2.BackColor
                Panel16.BackColor = SplitContainer6.Panel2.BackColor
                Panel17.BackColor = Color.FromKnownColor(KnownColor.Window)
                Panel18.BackColor = SplitContainer6.Panel2.BackColor
                Panel19.BackColor = Color.FromKnownColor(KnownColor.Window)
                Panel20.BackColor = SplitContainer6.Panel2.BackColor
                PictureBox1.BackColor = Color.FromKnownColor(KnownColor.Control)
                CheckedListBox1.BackColor = Color.FromKnownColor(KnownColor.Window)
                Label2.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
                Label15.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
                Label16.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
                Label17.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
                Label23.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
                Label18.BackColor = Color.FromKnownColor(KnownColor.Control)
                Label18.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
                Label19.BackColor = Color.FromKnownColor(KnownColor.Control)
                Label19.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
                Label20.BackColor = Color.FromKnownColor(KnownColor.Control)
                Label20.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
                Label21.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
                Label22.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
                Label4.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
                Label3.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
                GroupBox1.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
                GroupBox2.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
                GroupBox3.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
                GroupBox4.ForeColor = Color.FromKnownColor(KnownColor.ControlText)

                CheckBox13.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
                CheckBox14.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
                RadioButton1.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
                RadioButton2.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
                RadioButton3.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
                RadioButton4.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
                RadioButton5.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
                RadioButton6.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
                RadioButton7.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
                RadioButton8.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
                RadioButton9.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
                RadioButton10.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
                CheckedListBox1.ForeColor = Color.FromKnownColor(KnownColor.WindowText)
                CheckedListBox1.BorderStyle = BorderStyle.Fixed3D
                Label8.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
                Label9.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
                Label10.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
                Label11.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
                Label12.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
                Label13.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
                Label14.ForeColor = Color.FromKnownColor(KnownColor.ControlText)

                ListBox1.BackColor = Color.FromKnownColor(KnownColor.Window)
                ListBox2.BackColor = Color.FromKnownColor(KnownColor.Window)
                ListBox3.BackColor = Color.FromKnownColor(KnownColor.Window)
                ListBox4.BackColor = Color.FromKnownColor(KnownColor.Window)
                ListBox5.BackColor = Color.FromKnownColor(KnownColor.Window)
                ListBox6.BackColor = Color.FromKnownColor(KnownColor.Window)
                ListBox7.BackColor = Color.FromKnownColor(KnownColor.Window)

                ComboBox1.BackColor = Color.FromKnownColor(KnownColor.Window)
                ComboBox2.BackColor = Color.FromKnownColor(KnownColor.Window)
                DataGridView1.DefaultCellStyle.BackColor = Color.White
                Me.BackColor = Color.FromKnownColor(KnownColor.ControlLight)
            End If
            ' After either branch, the multiple-charts view gives Panel16 and GroupBox1 Panel7's
            ' color: gray (54,54,54) in dark mode, Window in light mode.
            If splitchart = 1 Then
                Panel16.BackColor = Panel7.BackColor
                GroupBox1.BackColor = Panel16.BackColor
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' When WebBrowser2 finishes loading it is shown and brought to the front, and WebBrowser4 is
    ''' hidden. The WebBrowser4 handler below mirrors this, so the view whose document loaded last
    ''' ends up visible. Both handlers call manageAlerts afterwards.
    ''' </summary>
    Private Sub WebBrowser2_DocumentCompleted(sender As Object, e As WebBrowserDocumentCompletedEventArgs) Handles WebBrowser2.DocumentCompleted
        Try
            If chartcolor = 1 And fundamental = 0 And compare = 0 Then
                ' WebBrowser3 gets a dark blank page (#292929) only in the dark scheme, and only
                ' when neither fundamental nor compare is active.
                WebBrowser3.DocumentText = "<html><body bgcolor='#292929'></body></html>"
            End If
            WebBrowser3.SendToBack()
            WebBrowser2.Visible = True
            WebBrowser2.BringToFront()
            WebBrowser4.Visible = False
            WebBrowser2.Focus()
            manageAlerts()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Mirror of the WebBrowser2 handler with the two browsers swapped.
    ''' </summary>
    Private Sub WebBrowser4_DocumentCompleted(sender As Object, e As WebBrowserDocumentCompletedEventArgs) Handles WebBrowser4.DocumentCompleted
        Try
            If chartcolor = 1 And fundamental = 0 And compare = 0 Then
                WebBrowser3.DocumentText = "<html><body bgcolor='#292929'></body></html>"
            End If
            WebBrowser3.SendToBack()
            WebBrowser4.Visible = True
            WebBrowser4.BringToFront()
            WebBrowser2.Visible = False
            WebBrowser4.Focus()
            manageAlerts()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Toggles backtest mode, and does nothing in the multiple-charts view or in compare mode. The
    ''' state of Timer10 decides the direction. When the timer is off, this resets the simulation
    ''' state, hides Panel9 and Panel10, clears the labels, stops Timer5 and opens Form17. When it
    ''' is on, it stops Timer10, restores the button image and label, and restarts Timer5 for
    ''' intraday data.
    ''' </summary>
    Private Sub Button13_Click(sender As Object, e As EventArgs) Handles Button13.Click
        Try
            If splitchart = 1 Then
                Exit Sub
            End If
            If compare = 1 Then
                Exit Sub
            End If
            If Timer10.Enabled = False Then
                stepback = 0
                simrun = 0
                targets.Clear()
                Panel9.Visible = False
                Panel9.SendToBack()
                Panel10.Visible = False
                Label2.Text = ""
                Label15.Text = ""
                Label16.Text = ""
                Label17.Text = ""
                Label20.Text = ""
                Timer5.Enabled = False
                ' When stplossline is 0 and tradetype is 1, this switches stplossline on and
                ' updates Button9's image before the dialog opens.
                If stplossline = 0 And tradetype = 1 Then
                    stplossline = 1
                    Button9.Image = My.Resources.suspstance_outline
                End If
                ' Show is modeless, so the handler returns as soon as Form17 appears.
                Form17.Show()
            Else
                Button13.Image = My.Resources.backtest
                Timer10.Enabled = False
                backtips = 0
                MessageNumber = 0
                Label4.Text = "            Backtest"
                ' Timer5 is restarted only for intraday data, and only if it is not already
                ' running.
                If pdata = "Intraday" And Timer5.Enabled = False Then
                    Timer5.Enabled = True
                End If
            End If
        Catch ex As Exception
        End Try


    End Sub

    ''' <summary>
    ''' Runs on the worker thread and loads the comparison series for comparesymbol into
    ''' normalchart. When database(numbase) is "YAHOO", data comes through ichart.yahooresponse and
    ''' normalchart.intraday. Otherwise it is read from local data through metadaily (eoddir) or
    ''' metaday (realdir). Status 200 means success. Code 100 from the local readers, or any
    ''' exception, sets errorcall to 1 for RunWorkerCompleted.
    ''' </summary>
    Private Sub BackgroundWorker7_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker7.DoWork
        Try
            If database(numbase) = "YAHOO" Then
                If pdata = "Daily" Then
                    ' RadioButton7 to RadioButton10 map to 6mo, 1y, 2y and 5y for daily data. If
                    ' more than one is checked the later test wins, and if none is checked
                    ' compareperiod keeps its earlier value.
                    If RadioButton7.Checked Then
                        compareperiod = "6mo"
                    End If
                    If RadioButton8.Checked Then
                        compareperiod = "1y"
                    End If
                    If RadioButton9.Checked Then
                        compareperiod = "2y"
                    End If
                    If RadioButton10.Checked Then
                        compareperiod = "5y"
                    End If


                    ' When the response check fails, the handler shows a message and exits.
                    ' errorcall stays 0, so RunWorkerCompleted, which still runs, draws with mode
                    ' 0.
                    If ichart.yahooresponse Then
                        ' Daily data uses the "1d" interval. A status other than 200 shows a
                        ' message but leaves errorcall at 0.
                        Dim stt As Integer = normalchart.intraday(comparesymbol, compareperiod, "1d", pdata)
                        If stt = 200 Then
                            normalchart.timeperiod(timeinterval, 0)
                            normalchart.Normalize()
                        Else
                            MsgBox("Unable to download data.", MsgBoxStyle.Information)
                        End If
                    Else
                        MsgBox("Unable to download data, Please try later.", MsgBoxStyle.Information)
                        Exit Sub
                    End If
                Else
                    If pdata = "Intraday" Then
                        ' For intraday data the same buttons map to 1d, 2d, 3d and 4d.
                        If RadioButton7.Checked Then
                            compareperiod = "1d"
                        End If
                        If RadioButton8.Checked Then
                            compareperiod = "2d"
                        End If
                        If RadioButton9.Checked Then
                            compareperiod = "3d"
                        End If
                        If RadioButton10.Checked Then
                            compareperiod = "4d"
                        End If

                        ' Unlike the daily path, a failed response check here returns without any
                        ' message. The interval is timeinterval minutes, so 5 gives "5m". On
                        ' success only Normalize runs, with no timeperiod call.
                        If ichart.yahooresponse Then
                            Dim stt As Integer = normalchart.intraday(comparesymbol, compareperiod, timeinterval & "m", pdata)
                            If stt = 200 Then
                                normalchart.Normalize()
                            Else
                                MsgBox("Unable to download data.", MsgBoxStyle.Information)
                            End If
                        End If
                    End If
                End If
            Else
                If pdata = "Daily" Then
                    If RadioButton7.Checked Then
                        compareperiod = "6mo"
                    End If
                    If RadioButton8.Checked Then
                        compareperiod = "1y"
                    End If
                    If RadioButton9.Checked Then
                        compareperiod = "2y"
                    End If
                    If RadioButton10.Checked Then
                        compareperiod = "5y"
                    End If

                    Dim stt As Integer
                    ' The reader's result is converted with CInt. 200 adjusts the period and
                    ' normalizes, and 100 sets errorcall. Any other code passes silently.
                    stt = CInt(normalchart.metadaily(comparesymbol, eoddir, pdata, compareperiod))
                    If stt = 200 Then
                        normalchart.timeperiod(timeinterval, 0)
                        normalchart.Normalize()
                    ElseIf stt = 100 Then
                        normalchart.errorcall = 1
                        MsgBox("The last date of " & comparesymbol & " does not match and hence cannot be compared. Please clear the chart below and try.", MsgBoxStyle.Information)
                    End If
                Else
                    If pdata = "Intraday" Then
                        If RadioButton7.Checked Then
                            compareperiod = "1d"
                        End If
                        If RadioButton8.Checked Then
                            compareperiod = "2d"
                        End If
                        If RadioButton9.Checked Then
                            compareperiod = "3d"
                        End If
                        If RadioButton10.Checked Then
                            compareperiod = "4d"
                        End If

                        Dim stt As Integer
                        ' The local intraday reader works like the daily one, but calls timeperiod
                        ' with 1 instead of 0.
                        stt = CInt(normalchart.metaday(comparesymbol, realdir, pdata, compareperiod))
                        If stt = 200 Then
                            normalchart.timeperiod(timeinterval, 1)
                            normalchart.Normalize()
                        ElseIf stt = 100 Then
                            normalchart.errorcall = 1
                            MsgBox("The starting date of " & comparesymbol & " does not match and hence cannot be compared. Please clear the chart below and try.", MsgBoxStyle.Information)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any exception from the steps above marks the load as failed, so the completed
            ' handler takes display mode 3.
            normalchart.errorcall = 1
            MsgBox("Unable to download data.", MsgBoxStyle.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the UI thread after DoWork returns, whether it succeeded, exited early or failed.
    ''' </summary>
    Private Sub BackgroundWorker7_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker7.RunWorkerCompleted
        Try
            ' The worker sets errorcall to 1 when a local reader returns code 100 or the load
            ' throws, and that selects display mode 3 instead of 0.
            If normalchart.errorcall = 0 Then
                shownormalchart(0)
            Else
                shownormalchart(3)
            End If
            ' Resetting the flag here lets the next comparison load start from 0.
            normalchart.errorcall = 0

            ' Timer8 is started only for intraday data.
            If pdata = "Intraday" Then
                Timer8.Enabled = True
            End If
            showstrip(3)

            ' Shows the Panel18 and Panel19 pair, brings them to the front, and hides Button15.
            Panel18.Visible = True
            Panel19.Visible = True
            Panel18.BringToFront()
            Panel19.BringToFront()
            Button15.Visible = False
            ' Now is already local time, so ToLocalTime leaves it unchanged. The label shows the
            ' time of this load.
            ToolStripStatusLabel2.Text = "Last update " & Now.ToLocalTime
            ' Timer9 is started only if it is not already running, so repeated loads leave it
            ' unchanged.
            If Timer9.Enabled = False Then
                Timer9.Enabled = True
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
