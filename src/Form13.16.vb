' Refreshes the secondary split charts on a worker thread, resets per-chart alert boxes, and
' records autotrader signal rows in a CSV file. While splitchart is 0, Timer9 calls checkAlerts.
' When that returns a positive count, the timer sets ncharts from the filled chart slots and
' starts BackgroundWorker5. DoWork reloads and rebuilds charts 1 to ncharts−1. The completed
' handler then either redraws the split view or pulls each chart's JSON and checks alerts again.
' manageAlerts picks which alert group box to reset from how often "splitchart" appears in two
' browser documents; autotraderfile puts each new row at the top of autotrader.csv, and checking
' CheckBox14 deletes that file.
Imports System.Threading
Imports System.Security.Permissions
Imports System.IO
Imports System.Xml.XPath
Imports System.ComponentModel
Imports Microsoft.Win32
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Threading.Thread
Imports System.Net.Mail
Imports TradingTools

Partial Public Class Form13
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reloads each visible split chart from the online service or from local files, then rebuilds
    ''' it with create(50, 25, 3). Any exception stops the remaining charts and is passed on to the
    ''' completion handler, which shows it in the status bar.
    ''' </summary>
    Private Sub BackgroundWorker5_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker5.DoWork
        ' The Catch only rethrows, so a failure in one chart skips every chart after it and
        ' arrives in RunWorkerCompleted as e.Error instead of being lost.
        Try

        ' CancelAsync only sets a request flag on BackgroundWorker9; that worker keeps running
        ' until its own code checks CancellationPending, so both workers can run for a while
        ' together.
        BackgroundWorker9.CancelAsync()
        ' splitmessage is cleared on every run and set to 1 only in the two-chart branches when
        ' splitchart2 has no symbol; nothing in this class reads it.
        splitmessage = 0


        ' The entry of database at index numbase selects the source. The literal "YAHOO" downloads
        ' data; any other value reads local files from realdir (intraday) or eoddir (daily).
        If database.Item(numbase) = "YAHOO" Then
            If pdata = "Intraday" Then
                ' Before the split charts, the form's own currentsymbol is backfilled with the
                ' fixed arguments "3d" and "1m", whatever timeinterval is.
                ichart.equity_backfill(currentsymbol, "3d", "1m")
                ' ncharts is one more than the number of split charts refreshed: 2 refreshes
                ' splitchart1, 3 adds splitchart2, up to 5 for splitchart1 to splitchart4. Any
                ' other value refreshes nothing.
                If ncharts = 2 Then
                    ' The interval is passed as text with "m" appended, so a timeinterval of 15
                    ' becomes "15m". Each chart is loaded and then rebuilt with create before the
                    ' next one starts.
                    splitchart1.intraday(splitchart1.currentsymbol, splitchart1.currentname, timeinterval & "m")
                    splitchart1.create(50, 25, 3)
                    If splitchart2.currentsymbol = "" Then
                        splitmessage = 1
                    End If

                ElseIf ncharts = 3 Then
                    splitchart1.intraday(splitchart1.currentsymbol, splitchart1.currentname, timeinterval & "m")
                    splitchart1.create(50, 25, 3)
                    splitchart2.intraday(splitchart2.currentsymbol, splitchart2.currentname, timeinterval & "m")
                    splitchart2.create(50, 25, 3)
                ElseIf ncharts = 4 Then
                    splitchart1.intraday(splitchart1.currentsymbol, splitchart1.currentname, timeinterval & "m")
                    splitchart1.create(50, 25, 3)
                    splitchart2.intraday(splitchart2.currentsymbol, splitchart2.currentname, timeinterval & "m")
                    splitchart2.create(50, 25, 3)
                    splitchart3.intraday(splitchart3.currentsymbol, splitchart3.currentname, timeinterval & "m")
                    splitchart3.create(50, 25, 3)
                ElseIf ncharts = 5 Then
                    splitchart1.intraday(splitchart1.currentsymbol, splitchart1.currentname, timeinterval & "m")
                    splitchart1.create(50, 25, 3)
                    splitchart2.intraday(splitchart2.currentsymbol, splitchart2.currentname, timeinterval & "m")
                    splitchart2.create(50, 25, 3)
                    splitchart3.intraday(splitchart3.currentsymbol, splitchart3.currentname, timeinterval & "m")
                    splitchart3.create(50, 25, 3)
                    splitchart4.intraday(splitchart4.currentsymbol, splitchart4.currentname, timeinterval & "m")
                    splitchart4.create(50, 25, 3)
                End If
            ElseIf pdata = "Daily" Then

                If ncharts = 2 Then
                    ' In the two-chart daily case, splitchart1 is loaded from the form's
                    ' currentsymbol and plotsymbol; the other daily cases pass the chart's own
                    ' currentsymbol and currentname.
                    splitchart1.YahooAPI(currentsymbol, plotsymbol, timeinterval, 0, 0)
                    splitchart1.create(50, 25, 3)
                    If splitchart2.currentsymbol = "" Then
                        splitmessage = 1
                    End If
                ElseIf ncharts = 3 Then
                    ' From three charts up, each slot uses its own loader: YahooAPI,
                    ' DownloadYahooChart, DownloadChartHistory and FetchYahooChart. All take
                    ' symbol, name, interval and two zeros.
                    splitchart1.YahooAPI(splitchart1.currentsymbol, splitchart1.currentname, timeinterval, 0, 0)
                    splitchart1.create(50, 25, 3)
                    splitchart2.DownloadYahooChart(splitchart2.currentsymbol, splitchart2.currentname, timeinterval, 0, 0)
                    splitchart2.create(50, 25, 3)
                ElseIf ncharts = 4 Then
                    splitchart1.YahooAPI(splitchart1.currentsymbol, splitchart1.currentname, timeinterval, 0, 0)
                    splitchart1.create(50, 25, 3)
                    splitchart2.DownloadYahooChart(splitchart2.currentsymbol, splitchart2.currentname, timeinterval, 0, 0)
                    splitchart2.create(50, 25, 3)
                    splitchart3.DownloadChartHistory(splitchart3.currentsymbol, splitchart3.currentname, timeinterval, 0, 0)
                    splitchart3.create(50, 25, 3)
                ElseIf ncharts = 5 Then
                    splitchart1.YahooAPI(splitchart1.currentsymbol, splitchart1.currentname, timeinterval, 0, 0)
                    splitchart1.create(50, 25, 3)
                    splitchart2.DownloadYahooChart(splitchart2.currentsymbol, splitchart2.currentname, timeinterval, 0, 0)
                    splitchart2.create(50, 25, 3)
                    splitchart3.DownloadChartHistory(splitchart3.currentsymbol, splitchart3.currentname, timeinterval, 0, 0)
                    splitchart3.create(50, 25, 3)
                    splitchart4.FetchYahooChart(splitchart4.currentsymbol, splitchart4.currentname, timeinterval, 0, 0)
                    splitchart4.create(50, 25, 3)
                End If

            End If
        Else
            If pdata = "Intraday" Then

                If ncharts = 2 Then
                    ' Local intraday data is read from realdir, then reduced to the chosen
                    ' interval with timeperiod(timeinterval, 1) before create draws it.
                    splitchart1.metaday(splitchart1.currentsymbol, splitchart1.currentname, realdir)
                    splitchart1.timeperiod(timeinterval, 1)
                    splitchart1.create(50, 25, 3)
                    If splitchart2.currentsymbol = "" Then
                        splitmessage = 1
                    End If
                ElseIf ncharts = 3 Then
                    splitchart1.metaday(splitchart1.currentsymbol, splitchart1.currentname, realdir)
                    splitchart1.timeperiod(timeinterval, 1)
                    splitchart1.create(50, 25, 3)
                    splitchart2.metaday(splitchart2.currentsymbol, splitchart2.currentname, realdir)
                    splitchart2.timeperiod(timeinterval, 1)
                    splitchart2.create(50, 25, 3)
                ElseIf ncharts = 4 Then
                    splitchart1.metaday(splitchart1.currentsymbol, splitchart1.currentname, realdir)
                    splitchart1.timeperiod(timeinterval, 1)
                    splitchart1.create(50, 25, 3)
                    splitchart2.metaday(splitchart2.currentsymbol, splitchart2.currentname, realdir)
                    splitchart2.timeperiod(timeinterval, 1)
                    splitchart2.create(50, 25, 3)
                    splitchart3.metaday(splitchart3.currentsymbol, splitchart3.currentname, realdir)
                    splitchart3.timeperiod(timeinterval, 1)
                    splitchart3.create(50, 25, 3)
                ElseIf ncharts = 5 Then
                    splitchart1.metaday(splitchart1.currentsymbol, splitchart1.currentname, realdir)
                    splitchart1.timeperiod(timeinterval, 1)
                    splitchart1.create(50, 25, 3)
                    splitchart2.metaday(splitchart2.currentsymbol, splitchart2.currentname, realdir)
                    splitchart2.timeperiod(timeinterval, 1)
                    splitchart2.create(50, 25, 3)
                    splitchart3.metaday(splitchart3.currentsymbol, splitchart3.currentname, realdir)
                    splitchart3.timeperiod(timeinterval, 1)
                    splitchart3.create(50, 25, 3)
                    splitchart4.metaday(splitchart4.currentsymbol, splitchart4.currentname, realdir)
                    splitchart4.timeperiod(timeinterval, 1)
                    splitchart4.create(50, 25, 3)
                End If

            ElseIf pdata = "Daily" Then
                If ncharts = 2 Then
                    ' Local daily data comes from eoddir and calls timeperiod with 0 as the second
                    ' argument. Apart from the loader and folder, that is the only difference from
                    ' the local intraday path.
                    splitchart1.metadaily(splitchart1.currentsymbol, splitchart1.currentname, eoddir)
                    splitchart1.timeperiod(timeinterval, 0)
                    splitchart1.create(50, 25, 3)
                    If splitchart2.currentsymbol = "" Then
                        splitmessage = 1
                    End If
                ElseIf ncharts = 3 Then
                    splitchart1.metadaily(splitchart1.currentsymbol, splitchart1.currentname, eoddir)
                    splitchart1.timeperiod(timeinterval, 0)
                    splitchart1.create(50, 25, 3)
                    splitchart2.metadaily(splitchart2.currentsymbol, splitchart2.currentname, eoddir)
                    splitchart2.timeperiod(timeinterval, 0)
                    splitchart2.create(50, 25, 3)
                ElseIf ncharts = 4 Then
                    splitchart1.metadaily(splitchart1.currentsymbol, splitchart1.currentname, eoddir)
                    splitchart1.timeperiod(timeinterval, 0)
                    splitchart1.create(50, 25, 3)
                    splitchart2.metadaily(splitchart2.currentsymbol, splitchart2.currentname, eoddir)
                    splitchart2.timeperiod(timeinterval, 0)
                    splitchart2.create(50, 25, 3)
                    splitchart3.metadaily(splitchart3.currentsymbol, splitchart3.currentname, eoddir)
                    splitchart3.timeperiod(timeinterval, 0)
                    splitchart3.create(50, 25, 3)
                ElseIf ncharts = 5 Then
                    splitchart1.metadaily(splitchart1.currentsymbol, splitchart1.currentname, eoddir)
                    splitchart1.timeperiod(timeinterval, 0)
                    splitchart1.create(50, 25, 3)
                    splitchart2.metadaily(splitchart2.currentsymbol, splitchart2.currentname, eoddir)
                    splitchart2.timeperiod(timeinterval, 0)
                    splitchart2.create(50, 25, 3)
                    splitchart3.metadaily(splitchart3.currentsymbol, splitchart3.currentname, eoddir)
                    splitchart3.timeperiod(timeinterval, 0)
                    splitchart3.create(50, 25, 3)
                    splitchart4.metadaily(splitchart4.currentsymbol, splitchart4.currentname, eoddir)
                    splitchart4.timeperiod(timeinterval, 0)
                    splitchart4.create(50, 25, 3)
                End If

            End If
        End If

        Catch ex As Exception
            ' Throw with no argument rethrows the same exception with its original stack trace.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' BackgroundWorker raises this handler after DoWork ends, on the thread that started the
    ''' worker, which lets it update controls. When splitchart is 1 it redraws the whole split view;
    ''' otherwise it calls GetJsonString on each refreshed chart and runs checkAlerts.
    ''' </summary>
    Private Sub BackgroundWorker5_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker5.RunWorkerCompleted

        Try
            If splitchart = 1 Then
                charttop = 0
                news = 0
                tabletop = 0
                loader = 0
                demo = 0
                ' Panel16 takes Panel7's colour first and GroupBox1 then copies Panel16, so both
                ' end with Panel7's colour. Swapping these two lines would give GroupBox1
                ' Panel16's old colour.
                Panel16.BackColor = Panel7.BackColor
                GroupBox1.BackColor = Panel16.BackColor
                ' With this flag set, the next manageAlerts call clears it and runs checkAlerts
                ' once instead of resetting any group box.
                alertTimercall = 1
                showmultiplechart()
                ' Now is already local time, so ToLocalTime leaves the shown value unchanged.
                ToolStripStatusLabel2.Text = "Last update " & Now.ToLocalTime
                showstrip(3)
                ' Timer7 is enabled only for intraday data; a daily refresh leaves it as it was.
                If pdata = "Intraday" Then
                    Timer7.Enabled = True
                End If
            Else
                ' Uses the same mapping as DoWork: charts splitchart1 to ncharts−1 are read, and
                ' other ncharts values read none.
                If ncharts = 2 Then
                    splitchart1.GetJsonString()
                ElseIf ncharts = 3 Then
                    splitchart1.GetJsonString()
                    splitchart2.GetJsonString()
                ElseIf ncharts = 4 Then
                    splitchart1.GetJsonString()
                    splitchart2.GetJsonString()
                    splitchart3.GetJsonString()
                ElseIf ncharts = 5 Then
                    splitchart1.GetJsonString()
                    splitchart2.GetJsonString()
                    splitchart3.GetJsonString()
                    splitchart4.GetJsonString()
                End If
                ' The count returned by checkAlerts is not used here; Timer9_Tick uses it to
                ' decide whether to start another refresh.
                checkAlerts()
            End If
            ' e.Error holds the exception rethrown by DoWork. The branch above has already run by
            ' then, using whatever chart state DoWork left before it failed.
            If e.Error IsNot Nothing Then
                ToolStripStatusLabel2.Text = "Update error: " & e.Error.Message
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Each tick runs a refresh only while splitchart is 0 and checkAlerts returns more than zero.
    ''' In any other case the timer disables itself and stays off until other code enables it again.
    ''' </summary>
    Private Sub Timer9_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer9.Tick
        Try
            If splitchart = 0 Then
                If checkAlerts() > 0 Then
                    ' The slots are checked in order and the last filled one wins. Symbols in
                    ' splitchart1 and splitchart2 only give ncharts = 3; a symbol in splitchart4
                    ' alone gives 5. With no symbols, ncharts keeps its earlier value.
                    If splitchart1.currentsymbol <> "" Then
                        ncharts = 2
                    End If
                    If splitchart2.currentsymbol <> "" Then
                        ncharts = 3
                    End If
                    If splitchart3.currentsymbol <> "" Then
                        ncharts = 4
                    End If
                    If splitchart4.currentsymbol <> "" Then
                        ncharts = 5
                    End If
                    ' RunWorkerAsync throws InvalidOperationException if BackgroundWorker5 is
                    ' still busy. The empty Catch drops it, so that tick just skips the refresh.
                    BackgroundWorker5.RunWorkerAsync()
                Else
                    Timer9.Enabled = False
                End If

            Else
                Timer9.Enabled = False
            End If
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Resets at most one alert group box per call, chosen from the browser documents and ncharts.
    ''' The box's caption is set to the chart's symbol, and its three check boxes and text box are
    ''' cleared.
    ''' </summary>
    Public Function manageAlerts()
        Try
            Dim WebBrowser2count, WebBrowser4count, maxcount As Integer
            ' countString counts "splitchart" in each browser's HTML, and the larger count is
            ' used. A maxcount outside 2 to 5 matches no Case, so nothing changes.
            WebBrowser2count = countString(WebBrowser2.DocumentText, "splitchart")
            WebBrowser4count = countString(WebBrowser4.DocumentText, "splitchart")

            If WebBrowser2count >= WebBrowser4count Then
                maxcount = WebBrowser2count
            Else
                maxcount = WebBrowser4count
            End If

            ' The one-shot flag set after a split redraw makes this call run checkAlerts in place
            ' of any group-box change.
            If alertTimercall = 1 Then
                alertTimercall = 0
                checkAlerts()
            Else
                Select Case maxcount
                    Case 2
                        ' The empty Then branch means a box is reset only when its caption differs
                        ' from the chart's symbol. Repeated calls therefore keep what the user has
                        ' ticked or typed for an unchanged symbol.
                        If splitchart1.currentsymbol = GroupBox1.Text Then
                        Else
                            GroupBox1.Show()
                            GroupBox1.BringToFront()
                            GroupBox1.ForeColor = Label3.ForeColor
                            GroupBox1.Text = splitchart1.currentsymbol
                            ' For a count of 2 the boxes after GroupBox1 are hidden; counts 3 and
                            ' 4 likewise hide only the boxes after the one they show.
                            GroupBox2.Hide()
                            GroupBox3.Hide()
                            GroupBox4.Hide()
                            CheckBox1.Checked = False
                            CheckBox2.Checked = False
                            CheckBox3.Checked = False
                            TextBox2.Text = ""
                        End If

                    Case 3
                        If splitchart2.currentsymbol = GroupBox2.Text Then
                        Else
                            GroupBox2.Show()
                            GroupBox2.BringToFront()
                            GroupBox2.ForeColor = Label3.ForeColor
                            GroupBox2.Text = splitchart2.currentsymbol
                            GroupBox3.Hide()
                            GroupBox4.Hide()
                            CheckBox4.Checked = False
                            CheckBox5.Checked = False
                            CheckBox6.Checked = False
                            TextBox3.Text = ""
                        End If

                    Case 4
                        If splitchart3.currentsymbol = GroupBox3.Text Then
                        Else
                            GroupBox3.Show()
                            GroupBox3.BringToFront()
                            GroupBox3.ForeColor = Label3.ForeColor
                            GroupBox3.Text = splitchart3.currentsymbol
                            GroupBox4.Hide()
                            CheckBox7.Checked = False
                            CheckBox8.Checked = False
                            CheckBox9.Checked = False
                            TextBox4.Text = ""
                        End If

                    Case 5
                        ' When ncharts is also 5, GroupBox4 is reset even if its symbol is
                        ' unchanged. The nested Case 5 below then finds the caption already equal
                        ' to splitchart4's symbol and does nothing.
                        If ncharts = maxcount Then
                            GroupBox4.Show()
                            GroupBox4.BringToFront()
                            GroupBox4.ForeColor = Label3.ForeColor
                            GroupBox4.Text = splitchart4.currentsymbol
                            CheckBox10.Checked = False
                            CheckBox11.Checked = False
                            CheckBox12.Checked = False
                            TextBox5.Text = ""
                            nextchart = 5
                        End If

                        ' With a count of 5, ncharts picks the box. For ncharts 2 to 4 the slot's
                        ' box is reset only if its symbol changed, and nextchart records that
                        ' slot. Unlike the outer Cases, later boxes are not hidden here.
                        Select Case ncharts
                            Case 2
                                If splitchart1.currentsymbol = GroupBox1.Text Then
                                Else
                                    GroupBox1.Show()
                                    GroupBox1.BringToFront()
                                    GroupBox1.ForeColor = Label3.ForeColor
                                    GroupBox1.Text = splitchart1.currentsymbol
                                    CheckBox1.Checked = False
                                    CheckBox2.Checked = False
                                    CheckBox3.Checked = False
                                    TextBox2.Text = ""
                                    nextchart = 2
                                End If

                            Case 3
                                If splitchart2.currentsymbol = GroupBox2.Text Then
                                Else
                                    GroupBox2.Show()
                                    GroupBox2.BringToFront()
                                    GroupBox2.ForeColor = Label3.ForeColor
                                    GroupBox2.Text = splitchart2.currentsymbol
                                    CheckBox4.Checked = False
                                    CheckBox5.Checked = False
                                    CheckBox6.Checked = False
                                    TextBox3.Text = ""
                                    nextchart = 3
                                End If

                            Case 4
                                If splitchart3.currentsymbol = GroupBox3.Text Then
                                Else
                                    GroupBox3.Show()
                                    GroupBox3.BringToFront()
                                    GroupBox3.ForeColor = Label3.ForeColor
                                    GroupBox3.Text = splitchart3.currentsymbol
                                    CheckBox7.Checked = False
                                    CheckBox8.Checked = False
                                    CheckBox9.Checked = False
                                    TextBox4.Text = ""
                                    nextchart = 4
                                End If

                            Case 5
                                If splitchart4.currentsymbol = GroupBox4.Text Then
                                Else
                                    GroupBox4.Show()
                                    GroupBox4.BringToFront()
                                    GroupBox4.ForeColor = Label3.ForeColor
                                    GroupBox4.Text = splitchart4.currentsymbol
                                    CheckBox10.Checked = False
                                    CheckBox11.Checked = False
                                    CheckBox12.Checked = False
                                    TextBox5.Text = ""
                                    nextchart = 5
                                End If
                        End Select
                End Select
            End If

        Catch ex As Exception

        End Try

    End Function


    ''' <summary>
    ''' Writes one signal row of seven fields: the six strings go through csvField and timeframe is
    ''' written as a plain integer. Any I/O exception is swallowed, so a failed write returns
    ''' without notice.
    ''' </summary>
    Function autotraderfile(ByVal calltime As String, ByVal symbol As String, ByVal name As String, ByVal type As String, ByVal price As String, ByVal signal As String, ByVal timeframe As Integer)


        Try
            Dim Path As String

            ' The relative name resolves against the process's current working directory, the same
            ' file CheckBox14 deletes.
            Path = "autotrader.csv"

            If Not File.Exists(Path) Then

                ' Create a file to write to. 
                Using sw As StreamWriter = File.CreateText(Path)
                    ' Fields are joined with commas; a field holding a comma, quote or line break
                    ' is quoted so it stays in one column.
                    sw.WriteLine(csvField(calltime) & "," & csvField(symbol) & "," & csvField(name) & "," & csvField(type) & "," & csvField(price) & "," & csvField(signal) & "," & timeframe)

                End Using
            Else

                ' The newest row goes first: the whole file is read, the file is overwritten with
                ' the new row, and the old text is appended after it. Example: a file holding rows
                ' A then B, given row C, ends as C, A, B.
                Dim text As String = System.IO.File.ReadAllText(Path)
                ' Passing False to the StreamWriter constructor truncates the file, so the old
                ' rows survive only in the text variable until the append below.
                Using writer As New StreamWriter(Path, False)
                    writer.WriteLine(csvField(calltime) & "," & csvField(symbol) & "," & csvField(name) & "," & csvField(type) & "," & csvField(price) & "," & csvField(signal) & "," & timeframe)

                End Using

                Using sw As StreamWriter = File.AppendText(Path)
                    sw.Write(text)

                End Using


            End If


        Catch ex As Exception

        End Try
    End Function


    ''' <summary>
    ''' Quotes a field only when it contains a comma, quote, CR or LF, doubling inner quotes. a,b
    ''' becomes "a,b", say "hi" becomes "say ""hi""", plain text is unchanged and Nothing becomes an
    ''' empty field.
    ''' </summary>
    Private Function csvField(ByVal value As String) As String
        If value Is Nothing Then Return ""
        If value.IndexOfAny(New Char() {","c, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0 Then
            Return """" & value.Replace("""", """""") & """"
        End If
        Return value
    End Function


    ''' <summary>
    ''' Checking the box deletes autotrader.csv from the working directory if it exists; unchecking
    ''' does nothing. The next autotraderfile call then starts a new file through the create branch.
    ''' </summary>
    Private Sub CheckBox14_CheckStateChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox14.CheckStateChanged

        Try
            Dim path As String
            path = "autotrader.csv"
            If File.Exists(path) Then
                If CheckBox14.Checked = True Then
                    File.Delete(path)
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

End Class
