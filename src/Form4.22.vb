' Switches Form4 between intraday charts, a last-quote panel and an RSS news reader. The intraday
' path loads the real-time price array, builds every indicator and plots it; Timer5 repeats that
' during the set hours. The news path reads channel names and links from news.xml into a combo box
' and a matching list, and each selection runs newsreader. newsreader clears four shared lists
' (titles, links, descriptions, dates) that ProcessRSSItem then fills in step, builds the grid
' from them, and later clicks use the grid row index into the link list. The news flag set there
' decides whether the browser panel is shown.
Imports TradingTools
Imports System.Math
Imports System.Threading
Imports System.Xml
Imports System.Text.RegularExpressions

Partial Public Class Form4
    Inherits System.Windows.Forms.Form

    Private Sub LinkLabel1_Click(sender As Object, e As EventArgs) Handles LinkLabel1.Click
        ' The scroll bar is hidden before the branch; createintradaycharts shows it again only on
        ' a failed load.
        HScrollBar1.Visible = False
        timeinterval = 1
        Select Case LinkLabel1.Text
            Case "Intraday charts"
                ' Plotting runs only when the loader returns exactly 1; a failed load has already
                ' reset the view and shown its message.
                If createintradaycharts() = 1 Then
                    plotintraday(2, 0, 1)
                Else
                    Return
                End If
            Case Else
                createcharts(currentsymbol, currentname)
        End Select
    End Sub

    ''' <summary>
    ''' Returns 1 after the price array loads and all indicators are rebuilt, or 0 after the chart
    ''' view is restored. When an exception is caught it only hides the progress bar and returns no
    ''' value, so the callers' check for 1 does not pass.
    ''' </summary>
    Public Function createintradaycharts()
        Try

            ToolStripProgressBar2.Minimum = 0
            ToolStripProgressBar2.Maximum = 100
            ToolStripProgressBar2.Value = 0
            ToolStripProgressBar2.Visible = True
            ToolStripProgressBar2.Value = 10
            ' The same six period menu entries are relabelled as intraday intervals, with the last
            ' one leading back to end-of-day data.
            ToolStripMenuItem2.Text = "1 minute"
            MonthToolStripMenuItem1.Text = "2 minute"
            MonthsToolStripMenuItem2.Text = "5 minute"
            MonthsToolStripMenuItem3.Text = "10 minute"
            YearToolStripMenuItem1.Text = "15 minute"
            YearsToolStripMenuItem1.Text = "End-of-Day"
            ' The status code must be read and the time period set before any indicator is
            ' created, because the indicators are built from the loaded series.
            Dim loadstatus As Object = ichart.getfullarray(currentsymbol, realdir)
            ichart.timeperiod(timeinterval, 1)
            If loadstatus = 200 Then
                ' The 12-period list is emptied before create(12) so that it starts from nothing
                ' on every reload, including each Timer5 refresh.
                MovingAverage.Ema12Values.Clear()
                MovingAverage.create(12)
                MovingAverage.create(26)
                TradingSimulator.create(50, 25, 5)
                MacdIndicator.create()
                ToolStripProgressBar2.Value = 40
                stochastic.create(30, 16)
                RsiCalculator.create(14)
                aroon.create(25)
                MoneyFlowIndex.create(14)
                RocCalculator.create(12)
                chaikin.create(21)
                Return 1
            Else
                ' Undoes the intraday state: the plain chart comes forward, intra goes back to 0
                ' and the auto-refresh timer stops, so a missing symbol is not retried every tick.
                XyChartNETCtl.BringToFront()
                intra = 0
                Timer5.Enabled = False
                ToolStripProgressBar2.Value = 0
                ToolStripProgressBar2.Visible = False
                HScrollBar1.Visible = True
                MsgBox("Unable to plot intraday charts for " + currentsymbol + ". Check if this stock is present in the real-time data directory.", MsgBoxStyle.Information)
                Return 0
            End If

        Catch ex As Exception
            ToolStripProgressBar2.Value = 0
            ToolStripProgressBar2.Visible = False
        End Try

    End Function

    ''' <summary>
    ''' Periodic intraday refresh; any exception is swallowed so the timer keeps ticking.
    ''' </summary>
    Private Sub Timer5_Tick(sender As Object, e As EventArgs) Handles Timer5.Tick
        Try

            ' Stops the other timers so that only this one drives redraws while it runs.
            Timer1.Enabled = False
            Timer2.Enabled = False
            Timer3.Enabled = False
            Timer4.Enabled = False
            splitTimeroff()
            ' Refreshes only when the hour is 9 through 22. At 8:59 Hour is 8 and the timer turns
            ' itself off, at 22:59 Hour is 22 and the chart refreshes, and at 23:00 the timer
            ' stops.
            If Now.Hour > 8 And Now.Hour < 23 Then
                If createintradaycharts() = 1 Then
                    plotintraday(nplot, nodintra, 0)
                Else
                    Return
                End If
            Else
                Timer5.Enabled = False
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Fills the quote panel: Label1 holds the captions, Label2 the values and Label4 the change in
    ''' red or green. Any failure leaves the labels blank, because they are cleared first.
    ''' </summary>
    Public Function intradaylabel()


        Dim datalib As New TradingTools.MetaLib

        Try

            SplitContainer1.SendToBack()
            FlowLayoutPanel1.BringToFront()
            FlowLayoutPanel2.BringToFront()
            Label1.BringToFront()
            Label4.BringToFront()
            Label2.BringToFront()
            FlowLayoutPanel1.Visible = True
            FlowLayoutPanel2.Visible = True
            Label1.Visible = True
            Label4.Visible = True
            Label2.Visible = True

            Label1.Text = ""
            Label2.Text = ""
            Label4.Text = ""
            Label5.Text = ""
            Label6.Text = ""
            Label7.Text = ""

            ' End-of-day data is read when intra is 0 and real-time data when it is positive, so
            ' the same panel serves both modes.
            If intra = 0 Then datalib.OpenDirectory(eoddir, IO.FileAccess.ReadWrite)
            If intra > 0 Then datalib.OpenDirectory(realdir, IO.FileAccess.ReadWrite)

            ' An unknown symbol closes the directory and leaves the panel empty.
            If datalib.OpenSecuritySymbol(currentsymbol) = False Then
                datalib.CloseDirectory()
                Exit Function
            End If

            datalib.SeekForLastRecord()
            Dim lastrecord As PriceRecord = datalib.ReadPriceRecord()

            lablast = CStr(lastrecord.Close)
            labopen = CStr(lastrecord.Open)
            labhigh = CStr(lastrecord.High)
            lablow = CStr(lastrecord.Low)

            'ending label change
            Dim templist As New ArrayList
            ' For intraday, open, high and low come from the in-memory intradata instead of the
            ' stored record. After Reverse, item 0 is the last element of intradata. After Sort,
            ' the ends give the low and the high. For example {101.5, 100, 102} gives open 102,
            ' high 102 and low 100.
            templist.AddRange(intradata)
            If intra > 0 Then
                templist.Reverse()
                labopen = templist.Item(0)
                templist.Sort()
                labhigh = templist.Item(templist.Count - 1)
                lablow = templist.Item(0)
            End If
            'ending label change
            Dim datetext As String = lastrecord.Date.MLDate
            ' The record date is a digit string in which characters 5-6 hold the month and 7-8 the
            ' day. A month of "03" is converted to 3 and indexes months(2), which is "Mar".
            Dim month As String = datetext.Substring(4, 2)
            Dim daytext As String = datetext.Substring(6, 2)
            Dim months() = {"Jan", "Feb", "Mar", "Apr", "May", "Jun", "Jul", "Aug", "Sep", "Oct", "Nov", "Dec"}
            labdate = daytext + " " + months(month - 1)

            ' Moves back two records from the position after the last read, which reaches the
            ' record before the last one; its close becomes the previous close.
            datalib.Seek(-2)
            Dim pre As PriceRecord = datalib.ReadPriceRecord()
            labpre = CStr(pre.Close)
            datalib.CloseDirectory()

            ' The lab* values are strings that are converted to numbers for the arithmetic. With
            ' last "105.5" and previous "100" the change is 5.5 and the percentage 5.5. A previous
            ' close of zero or less stops here and leaves the panel blank.
            If labpre > 0 Then
                labchn = Round(lablast - labpre, 2)
                labpchn = Round((labchn / labpre * 100), 2)
            Else
                Exit Function
            End If

            ' Only zero or positive changes get a "+", because negative numbers already carry "-".
            If labchn >= 0 Then
                labchn = "+" + CStr(labchn)
                labpchn = "+" + CStr(labpchn)
            End If

            labpchn += "%"

            ' Cuts to seven characters without rounding, so "123.4567891" shows as "123.456".
            If lablast.Length > 7 Then lablast = lablast.Remove(7, lablast.Length - 7)
            If labopen.Length > 7 Then labopen = labopen.Remove(7, labopen.Length - 7)
            If labhigh.Length > 7 Then labhigh = labhigh.Remove(7, labhigh.Length - 7)
            If lablow.Length > 7 Then lablow = lablow.Remove(7, lablow.Length - 7)
            If labpre.Length > 7 Then labpre = labpre.Remove(7, labpre.Length - 7)
            If labchn.Length > 7 Then labchn = labchn.Remove(7, labchn.Length - 7)

            Label1.Text = "Last date" + vbCrLf + "Last trade" + vbCrLf + "Day open" + vbCrLf + "Day high" + vbCrLf + "Day low" + vbCrLf + "Previous" + vbCrLf + "Change" + vbCrLf + "% change" + vbCrLf + " "

            Label2.Text = labdate + vbCrLf + lablast + vbCrLf + labopen + vbCrLf + labhigh + vbCrLf + lablow + vbCrLf + labpre

            ' The colour is taken from the percentage text once the "%" is stripped, so a change
            ' of exactly zero shows green.
            If CDbl(labpchn.Replace("%", "")) < 0 Then
                Label4.ForeColor = Color.Red
            Else
                Label4.ForeColor = Color.FromArgb(0, 204, 0)
            End If
            Label4.Text = labchn + vbCrLf + labpchn + vbCrLf + " "
        Catch ex As Exception
        End Try

    End Function

    ''''### for news

    ''' <summary>
    ''' Process the article
    ''' </summary>
    Public Function ProcessRSSItem(ByVal rssURL As String)
        ' Appends one entry per feed item to titlelist, linklist, descrip and newsdate without
        ' clearing them; newsreader clears them first.
        Dim _HttpWebResponse As Net.HttpWebResponse

        Dim _HttpWebRequest As Net.WebRequest
        Dim statusCode As Integer = 0
        ToolStripProgressBar2.Minimum = 0
        ToolStripProgressBar2.Maximum = 100
        ToolStripProgressBar2.Value = 0
        ToolStripProgressBar2.Visible = True
        ToolStripProgressBar2.Value = 20
        Try
            _HttpWebRequest = Net.WebRequest.Create(rssURL)
            ' No proxy is used and the request waits at most 15 seconds; only status 200 is
            ' parsed.
            _HttpWebRequest.Proxy = Nothing
            _HttpWebRequest.Timeout = 15000
            _HttpWebResponse = _HttpWebRequest.GetResponse()
            If _HttpWebResponse IsNot Nothing Then
                statusCode = _HttpWebResponse.StatusCode
            End If
            If statusCode = 200 Then
                ToolStripProgressBar2.Value = 60

                Dim stream As System.IO.Stream = _HttpWebResponse.GetResponseStream()
                Dim doc As System.Xml.XmlDocument = New System.Xml.XmlDocument()
                ' With no resolver set, the feed's external DTDs and entities are not fetched
                ' while parsing.
                doc.XmlResolver = Nothing
                'storethe stream from the _HttpWebResponse to our XmlDocument for processing
                doc.Load(stream)
                ' Only items directly under rss/channel are read, so feeds with another layout
                ' produce no entries.
                Dim nodes As System.Xml.XmlNodeList = doc.SelectNodes("rss/channel/item")

                Dim tstr As String = ""
                Dim lstr As String = ""
                Dim dstr As String = ""
                Dim dt As DateTime
                For i As Integer = 0 To nodes.Count - 1
                    Dim A As System.Xml.XmlNode = nodes.Item(i).SelectSingleNode("title")
                    ' Each list gets an entry for every item, empty (today for the date) when the
                    ' item lacks that element, because everything downstream pairs them by index.
                    If A IsNot Nothing Then
                        tstr = A.InnerText 'the real value :)
                        titlelist.Add(tstr)
                    Else
                        tstr = ""
                        titlelist.Add(tstr)
                    End If
                    A = nodes.Item(i).SelectSingleNode("link")
                    If A IsNot Nothing Then
                        lstr = A.InnerText 'the real value :)
                        linklist.Add(lstr)
                    Else
                        lstr = ""
                        linklist.Add(lstr)
                    End If
                    A = nodes.Item(i).SelectSingleNode("description")
                    If A IsNot Nothing Then
                        dstr = A.InnerText 'the real value :)
                        descrip.Add(dstr)
                    Else
                        dstr = ""
                        descrip.Add(dstr)
                    End If
                    A = nodes.Item(i).SelectSingleNode("pubDate")
                    If A IsNot Nothing Then
                        ' pubDate text is turned into a Date by implicit conversion; text that
                        ' does not parse throws into the catch below.
                        dt = A.InnerText 'the real value :)
                        newsdate.Add(dt)
                    Else
                        dt = Now.Date
                        newsdate.Add(dt)
                    End If
                    ToolStripProgressBar2.Value = 100
                    ToolStripProgressBar2.Visible = False
                Next
            Else
                MsgBox("Unable to connect to remote server. Please check your internet connection and try again")
            End If
            ' The request is aborted on both the success and the failure path.
            _HttpWebRequest.Abort()
        Catch ex As Exception
            _HttpWebRequest.Abort()
        End Try
    End Function

    ''' <summary>
    ''' Fills the channel combo box and newschannel from news.xml in the same order, because the
    ''' selected index is later used to pick the link.
    ''' </summary>
    Public Sub LinkLabel2_Click(sender As Object, e As EventArgs) Handles LinkLabel2.Click
        '>>>>> to hear the news

        Try
            ToolStripComboBox2.Items.Clear()
            newschannel.Clear()
            clearselect()
            _xmlDocument.Load("news.xml")
            Dim nList As XmlNodeList = _xmlDocument.GetElementsByTagName("channel")
            For Each node As XmlNode In nList
                ToolStripComboBox2.Items.Add(node("section").InnerText)
                newschannel.Add(node("link").InnerText)
            Next

            Dim common As String = ""
            ' Looks for an element named after the current database; if several match, the last
            ' one's section wins.
            Dim nList1 As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
            For Each node1 As XmlNode In nList1
                common = node1("section").InnerText
            Next

            ' Setting SelectedItem raises SelectedIndexChanged, which loads that channel, so
            ' nothing more is needed here.
            If common <> "" Then
                ToolStripComboBox2.SelectedItem = common
                Return
            End If

            Try

                _xmlDocument.Load("index.xml")
                Dim s = _xmlDocument.GetElementsByTagName("DEFAULT")
                If s.Count > 0 Then
                    Dim node As XmlNode = s(0)
                    Dim symbolname As String = node("symbol").InnerText

                    Dim rx As Regex = New Regex("NSEI")
                    Dim rx1 As Regex = New Regex("BSESN")

                    ' The search starts at character 1, so the first character of the symbol is
                    ' skipped. "^NSEI" matches from its second character, while a bare "NSEI"
                    ' starts the search at "S" and fails.
                    Dim ma As Match = rx.Match(symbolname, 1)
                    Dim ma1 As Match = rx1.Match(symbolname, 1)
                    If ma.Success Or ma1.Success Then
                        ToolStripComboBox2.SelectedIndex = 0
                    Else
                        _xmlDocument.Load("news.xml")
                        Dim nList2 As XmlNodeList = _xmlDocument.GetElementsByTagName("channel")
                        For Each node2 As XmlNode In nList2
                            If String.Equals("Reuters Market News", node2("section").InnerText) Then
                                ToolStripComboBox2.SelectedItem = "Reuters Market News"
                                Exit For
                            End If
                        Next

                        ' When no channel named Reuters Market News exists, SelectedItem stays
                        ' Nothing, which equals "" in this comparison, so the first channel is
                        ' chosen.
                        If ToolStripComboBox2.SelectedItem = "" Then ToolStripComboBox2.SelectedIndex = 0

                    End If

                End If
            Catch
                ' Any problem reading index.xml still selects the first channel.
                ToolStripComboBox2.SelectedIndex = 0
            End Try

        Catch
            MsgBox("Unable to load the RSS news channel. Please check if the news feed link is valid.")
        End Try

    End Sub

    Private Sub ToolStripComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ToolStripComboBox2.SelectedIndexChanged
        Try
            ' Stops a page still loading from the previous channel before the new feed is read.
            If news = 1 Then WebBrowser1.Stop()
            newsreader(newschannel(ToolStripComboBox2.SelectedIndex))

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Opens Form7 with the current database and, if news.xml names a section for it, that section
    ''' as the default channel.
    ''' </summary>
    Private Sub ToolStripButton23_Click(sender As Object, e As EventArgs) Handles ToolStripButton23.Click
        Try
            If news = 1 Then WebBrowser1.Stop()
            Dim common As String = ""
            _xmlDocument.Load("news.xml")
            Dim nList1 As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
            For Each node1 As XmlNode In nList1
                common = node1("section").InnerText
            Next
            If common <> "" Then Form7.defchannel = common
            Form7.dbase = database(numbase)
            Form7.Show()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Puts the form in news mode: the timers stop, the lists are rebuilt from the feed at rssURL,
    ''' and the grid and browser are shown. A failure anywhere ends with a single message.
    ''' </summary>
    Public Function newsreader(ByVal rssURL As String)

        Dim f As Integer = 0
        Dim lister As New List(Of Stringvalue5)
        Try
            ' news = 1 is read by the selection handler, the toolbar button and DocumentCompleted
            ' to keep the news panel in front.
            news = 1
            Timer1.Enabled = False
            Timer2.Enabled = False
            Timer3.Enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False

            splitTimeroff()
            titlelist.Clear()
            linklist.Clear()
            descrip.Clear()
            newsdate.Clear()
            DataGridView2.Enabled = True

            ProcessRSSItem(rssURL)

            ' This throws when the feed gave no titles, which sends an empty or failed feed to
            ' the catch message. Only the dates get the first entry again, so a one-item feed
            ' keeps two dates.
            Dim firsttitle As Object = titlelist.Item(0)
            Dim firstlink As Object = linklist.Item(0)
            Dim firstdescrip As Object = descrip.Item(0)
            newsdate.Add(newsdate.Item(0))

            ToolStripStatusLabel2.Text = ""

            'end to display in the list

            ToolStripComboBox1.Width = ToolStrip1.Width * 0.45
            ' These chart toolbar buttons are turned off while news is shown.
            ToolStripButton1.Enabled = False
            ToolStripButton2.Enabled = False
            ToolStripButton13.Enabled = False
            ToolStripButton25.Enabled = False
            ToolStripButton29.Enabled = False
            ToolStripButton33.Enabled = False
            ToolStripButton39.Enabled = False
            ToolStripButton41.Enabled = False


            If newsdate.Count > 1 Then
                ' Row f of the grid pairs newsdate(f) with the f-th title. This keeps the grid
                ' rows in the same order as linklist, which the cell click handler relies on.
                For Each value In titlelist
                    lister.Add(New Stringvalue5(newsdate(f), CStr(value)))
                    f += 1
                Next
            Else
                lister.Add(New Stringvalue5(Now.Date, titlelist(0)))
            End If
            SplitContainer1.Panel1Collapsed = False
            SplitContainer1.BringToFront()
            DataGridView2.BringToFront()
            DataGridView2.DataSource = lister
            DataGridView2.BackgroundColor = Color.White
            DataGridView2.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            DataGridView2.Columns(0).Width = 0.15 * DataGridView2.Width
            DataGridView2.ClearSelection()
            SplitContainer1.SplitterDistance = 200
            SplitContainer2.SplitterDistance = 30
            SplitContainer1.BorderStyle = BorderStyle.Fixed3D

            WebBrowser1.ScriptErrorsSuppressed = True
            ' The first article opens only when the browser is idle or never used; if a page is
            ' still loading, the list appears without navigating.
            If WebBrowser1.ReadyState = WebBrowserReadyState.Uninitialized Or WebBrowser1.ReadyState = WebBrowserReadyState.Complete Then
                ' Throws when the grid has no current row, which falls to the catch message.
                DataGridView2.CurrentRow.Selected = True
                WebBrowser1.Navigate(linklist(0))
            End If

            WebBrowser1.Focus()
        Catch ex As Exception
            ToolStripProgressBar2.Value = 100
            ToolStripProgressBar2.Visible = False
            MsgBox("Unable to load the RSS news channel. Please check internet connection and validity of the news link.", MsgBoxStyle.Information)
        End Try
    End Function

    Private Sub DataGridView2_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView2.CellContentClick

        Try

            Dim selectedRowIndex = DataGridView2.CurrentRow.Index
            ' The grid row index points straight into linklist, because both were built in the
            ' same item order.
            Dim selectedlink As String = linklist(selectedRowIndex)
            ' Links shorter than four characters make Substring throw and show the error message;
            ' links not starting with "http" are ignored, while "https" passes.
            Dim selector As String = selectedlink.Substring(0, 4)

            DataGridView2.CurrentRow.Selected = True

            If selector = "http" Then
                WebBrowser1.ScriptErrorsSuppressed = True
                WebBrowser1.Stop()
                ' Waits up to 10 seconds for the mutex and skips the navigation if it is not
                ' obtained; Finally releases it even if Navigate throws.
                If _navigationMutex.WaitOne(10000, False) Then
                    Try
                        WebBrowser1.Stop()
                        WebBrowser1.Navigate(selectedlink)
                    Finally
                        _navigationMutex.ReleaseMutex()
                    End Try
                End If
            End If

        Catch ex As Exception
            ToolStripProgressBar2.Value = 100
            ToolStripProgressBar2.Visible = False
            MsgBox("Error loading this page", MsgBoxStyle.Exclamation)
        End Try

    End Sub


    Private Sub WebBrowser1_DocumentCompleted(sender As Object, e As WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted
        ' Values of news other than 0 or 1 leave the panel order unchanged.
        If news = 1 Then
            SplitContainer1.BringToFront()
        ElseIf news = 0 Then
            SplitContainer1.SendToBack()
        End If
    End Sub

    ''' <summary>
    ''' True only during the programmatic selection in DocumentTitleChanged, and False at all other
    ''' times.
    ''' </summary>
    Private addresssync As Boolean = False

    ''' <summary>
    ''' Keeps the address combo box as a history of each visited URL without duplicates and shows
    ''' the current one.
    ''' </summary>
    Private Sub WebBrowser1_DocumentTitleChanged(sender As Object, e As EventArgs) Handles WebBrowser1.DocumentTitleChanged
        Try
            Dim curUrl As String = WebBrowser1.Url.ToString
            If Not ToolStripComboBox1.Items.Contains(curUrl) Then
                ToolStripComboBox1.Items.Add(curUrl)
            End If
            addresssync = True
            ToolStripComboBox1.SelectedItem = curUrl
            addresssync = False
        Catch ex As Exception

        End Try
    End Sub

End Class
