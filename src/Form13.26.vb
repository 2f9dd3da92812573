' Drives the form's RSS news view and embedded web browser, plus toolbar buttons that route to
' portfolio, watchlist or tradebook handlers. ToolStripButton18 reads news.xml into two parallel
' lists, with channel names in ToolStripComboBox2 and feed links in newschannel, and then selects
' a channel. That selection fires ToolStripComboBox2_SelectedIndexChanged, which calls newsreader,
' which in turn calls ProcessRSSItem to fill titlelist, linklist, descrip and newsdate with one
' entry per feed item at matching indexes. newsreader binds dates and titles to DataGridView2, and
' clicking a row opens the link at the same index in WebBrowser1. Visited URLs collect in
' ToolStripComboBox1 as a back/forward history, and addresssync suppresses navigation while the
' browser itself updates that box; grid, address-box and reload navigations wait on InstanceMutex
' before calling Navigate.
Imports System.Xml
Imports System.IO
Imports System.Net
Imports System.Object
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Imports XYChartNet
Imports System.Runtime.InteropServices
Imports System.Security.Permissions
Imports System.Threading
Imports System.Text.RegularExpressions
Imports System.Dynamic

Partial Public Class Form13
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Routes to a per-file handler for the list open in the table (tabletop = 1) or, failing that,
    ''' in the chart (charttop = 1); filename picks among portfolio, watchlist and tradebook. Any
    ''' other name, or both flags at 0, does nothing, and exceptions from the called handlers are
    ''' swallowed.
    ''' </summary>
    Private Sub ToolStripButton5_Click(sender As Object, e As EventArgs) Handles ToolStripButton5.Click
        Try
            If tabletop = 1 Then
                If filename = "portfolio.xml" Then
                    ToolStripButton27_Click(Me, e)
                ElseIf filename = "watchlist.xml" Then
                    ToolStripButton31_Click(Me, e)
                ElseIf filename = "tradebook.xml" Then
                    ToolStripButton35_Click(Me, e)
                End If
            ElseIf charttop = 1 Then
                If filename = "portfolio.xml" Then
                    ToolStripButton28_Click(Me, e)
                ElseIf filename = "watchlist.xml" Then
                    ToolStripButton32_Click(Me, e)
                ElseIf filename = "tradebook.xml" Then
                    ToolStripButton36_Click(Me, e)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same routing as ToolStripButton5, but one set of handlers serves both table and chart modes.
    ''' </summary>
    Private Sub ToolStripButton6_Click(sender As Object, e As EventArgs) Handles ToolStripButton6.Click
        Try
            If tabletop = 1 Or charttop = 1 Then
                If filename = "portfolio.xml" Then
                    ToolStripButton26_Click(Me, e)
                ElseIf filename = "watchlist.xml" Then
                    ToolStripButton30_Click(Me, e)
                ElseIf filename = "tradebook.xml" Then
                    ToolStripButton34_Click(Me, e)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Switches the form into news mode: it resets the mode flags, stops the other timers, fills
    ''' the channel list and selects a starting channel, and that selection triggers the feed load
    ''' through ToolStripComboBox2_SelectedIndexChanged.
    ''' </summary>
    Private Sub ToolStripButton18_Click(sender As Object, e As EventArgs) Handles ToolStripButton18.Click
        Try
            clearselect()
            ToolStripComboBox2.Items.Clear()
            ' Cleared together with ToolStripComboBox2 because the two are filled below as
            ' parallel lists, so combo item n matches feed link n.
            newschannel.Clear()
            compare = 0
            splitchart = 0
            charttop = 0
            fundamental = 0
            demo = 0
            tabletop = 0
            Timer2.Enabled = False
            Timer3.Enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False
            Timer7.Enabled = False
            Timer8.Enabled = False

            If Not Timer9.Enabled Then
                Timer9.Enabled = True
            End If

            DataGridView1.SendToBack()
            tabControl(5, 1, 0)
            WebBrowser3.DocumentText = newstab(WebBrowser3.Width - 35, WebBrowser3.Height - 75)
            WebBrowser3.BringToFront()

            ' _xmlDocument is shared, and loading index.xml below replaces this content, which is
            ' why news.xml is loaded again in the fallback branch.
            _xmlDocument.Load("news.xml")
            Dim listchannels As Xml.XmlNodeList = _xmlDocument.GetElementsByTagName("channel")
            For Each selectchannel As XmlNode In listchannels
                ToolStripComboBox2.Items.Add(selectchannel.Item("section").InnerText)
                newschannel.Add(selectchannel.Item("link").InnerText)
            Next

            Dim lsection As String = ""
            ' news.xml may hold an element named after the current database; when several exist,
            ' the section of the last one wins.
            Dim prdb As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
            For Each prdbs As XmlNode In prdb
                lsection = prdbs.Item("section").InnerText
            Next

            If lsection <> "" Then
                ' Setting the selection raises SelectedIndexChanged, which loads that channel's
                ' feed.
                ToolStripComboBox2.SelectedItem = lsection
            Else
                Try
                    _xmlDocument.Load("index.xml")
                    Dim indexsymbol As XmlNodeList = _xmlDocument.GetElementsByTagName("DEFAULT")
                    ' With no DEFAULT element nothing is selected, so no feed loads.
                    If indexsymbol.Count > 0 Then
                        Dim indexSym As XmlNode = indexsymbol(0)
                        Dim symbol As String = indexSym.Item("symbol").InnerText
                        Dim instance1 As New Regex("NSEI")
                        Dim instance2 As New Regex("BSESN")
                        ' The search starts at the second character, so a symbol with one prefix
                        ' character before NSEI or BSESN matches. An empty symbol makes the start
                        ' position out of range, which lands in the Catch and selects the first
                        ' channel.
                        Dim nseMatch As Match = instance1.Match(symbol, 1)
                        Dim match1 As Match = instance2.Match(symbol, 1)
                        ' An index symbol of either kind picks the first channel in news.xml; any
                        ' other symbol prefers the channel whose section is CNBC Finance News.
                        If nseMatch.Success Or match1.Success Then
                            ToolStripComboBox2.SelectedIndex = 0
                        Else
                            _xmlDocument.Load("news.xml")
                            Dim listchannels1 As Xml.XmlNodeList = _xmlDocument.GetElementsByTagName("channel")
                            For Each selectchannel1 As XmlNode In listchannels1
                                If String.Equals("CNBC Finance News", selectchannel1.Item("section").InnerText) Then
                                    ToolStripComboBox2.SelectedItem = "CNBC Finance News"
                                    Exit For
                                End If
                            Next
                            ' With no match SelectedItem is Nothing, which VB compares equal to an
                            ' empty string, so the first channel is chosen.
                            If ToolStripComboBox2.SelectedItem = "" Then
                                ToolStripComboBox2.SelectedIndex = 0
                            End If
                        End If
                    End If
                Catch ex As Exception
                    ToolStripComboBox2.SelectedIndex = 0
                End Try
            End If
        Catch ex As Exception
            MsgBox("Unable to load the RSS news channel. Please check if the news feed link Is valid.")
        End Try
    End Sub

    ''' <summary>
    ''' Downloads the feed at rssURL and appends each rss/channel/item's title, link, description
    ''' and pubDate to titlelist, linklist, descrip and newsdate, stepping ToolStripProgressBar2
    ''' through 20, 60 and 100. Callers must clear those lists first, as newsreader does, and the
    ''' function returns Nothing.
    ''' </summary>
    Public Function ProcessRSSItem(ByVal rssURL As String)
        Dim request As HttpWebRequest
        Dim response As HttpWebResponse = Nothing
        Dim statusCode As Integer = 0
        ToolStripProgressBar2.Minimum = 0
        ToolStripProgressBar2.Maximum = 100
        ToolStripProgressBar2.Value = 0
        ToolStripProgressBar2.Visible = True
        ToolStripProgressBar2.Value = 20
        Try
            request = DirectCast(HttpWebRequest.Create(rssURL), HttpWebRequest)
            request.UserAgent = "Mozilla/5.0 (Windows NT 5.1; rv:2.0.1) Gecko/20100101 Firefox/4.0.1"
            request.Accept = "*/*"
            ' No proxy is used, and the request fails after 15 seconds.
            request.Proxy = Nothing
            request.Timeout = 15000
            response = request.GetResponse()
            If (Not (response Is Nothing)) Then
                statusCode = CInt(response.StatusCode)
            End If

            ' GetResponse throws for error statuses, so this Else sees only other codes that raise
            ' no exception; a throw goes to the Catch, which aborts without a message.
            If (statusCode = 200) Then
                ToolStripProgressBar2.Value = 60
                Dim responseStream As Stream = response.GetResponseStream()
                Dim xdoc As XmlDocument = New XmlDocument()
                xdoc.Load(responseStream)
                Dim nodelist As XmlNodeList = xdoc.SelectNodes("rss/channel/item")

                Dim titles As String = ""
                Dim links As String = ""
                Dim descript As String = ""
                Dim pubdate As Date

                ' Each item adds one entry to each of the four lists, with an empty string or
                ' today's date standing in for a missing element, so index i names the same item
                ' in all four.
                For i As Integer = 0 To nodelist.Count - 1
                    Dim nodess As XmlNode = nodelist.Item(i).SelectSingleNode("title")
                    If nodess IsNot Nothing Then
                        titles = nodess.InnerText
                        titlelist.Add(titles)
                    Else
                        titles = ""
                        titlelist.Add(titles)
                    End If

                    nodess = nodelist.Item(i).SelectSingleNode("link")
                    If nodess IsNot Nothing Then
                        links = nodess.InnerText
                        linklist.Add(links)
                    Else
                        links = ""
                        linklist.Add(links)
                    End If

                    nodess = nodelist.Item(i).SelectSingleNode("description")
                    If nodess IsNot Nothing Then
                        descript = nodess.InnerText
                        descrip.Add(descript)
                    Else
                        descript = ""
                        descrip.Add(descript)
                    End If

                    nodess = nodelist.Item(i).SelectSingleNode("pubDate")
                    If nodess IsNot Nothing Then
                        ' The text converts to Date implicitly; text that will not convert throws
                        ' and ends the loop, leaving this item's title, link and description added
                        ' but no date.
                        pubdate = nodess.InnerText
                        newsdate.Add(pubdate)
                    Else
                        pubdate = Now.Date
                        newsdate.Add(pubdate)
                    End If

                    ToolStripProgressBar2.Value = 100
                    ToolStripProgressBar2.Visible = False
                Next
            Else
                MsgBox("Unable to connect to remote server. Please check your internet connection And try again")
            End If
            request.Abort()
        Catch ex As Exception
            request.Abort()
        End Try
    End Function

    ''' <summary>
    ''' newschannel is filled in the same order as this combo, so the selected index picks the feed
    ''' link; an index of -1 or one out of range throws and is ignored.
    ''' </summary>
    Private Sub ToolStripComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ToolStripComboBox2.SelectedIndexChanged
        Try
            If news = 1 Then
                WebBrowser1.Stop()
            End If
            newsreader(newschannel(ToolStripComboBox2.SelectedIndex))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Resets the four item lists and fetches the feed, then binds date and title rows to
    ''' DataGridView2 and opens the first item's link in WebBrowser1.
    ''' </summary>
    Public Function newsreader(ByVal rssURL As String)
        Dim tempindex As Integer = 0
        Dim tempdata As New List(Of Stringvalue5)
        Try
            news = 1
            Timer2.Enabled = False
            Timer3.Enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False
            splitTimeroff()
            titlelist.Clear()
            linklist.Clear()
            descrip.Clear()
            newsdate.Clear()

            Panel14.BringToFront()
            DataGridView2.Visible = True
            DataGridView2.Enabled = True
            SplitContainer1.Panel1Collapsed = 0

            ProcessRSSItem(rssURL)
            ' These reads throw when the feed yielded no items, sending control to the Catch,
            ' which hides the progress bar and shows the message.
            Dim firsttitle As Object = titlelist(0)
            Dim firstlink As Object = linklist(0)
            Dim firstdescrip As Object = descrip(0)

            Try
                ' Appends a copy of the first date. If a date conversion stopped the feed early,
                ' titlelist held one more entry than newsdate, and this copy keeps
                ' newsdate(tempindex) in range for the last title. With no dates at all, the read
                ' throws and is ignored.
                newsdate.Add(newsdate(0))
            Catch ex As Exception
            End Try
            ToolStripStatusLabel2.Text = ""
            ToolStripComboBox1.Width = ToolStrip1.Width * 0.45
            ToolStripButton1.Enabled = False
            ToolStripButton2.Enabled = False

            ' Example: 3 items give 4 dates after the copy, and the rows pair dates 0 to 2 with
            ' titles 0 to 2. A count of 0 falls to the Else, which dates the first title today.
            If newsdate.Count > 1 Then
                For Each selecttitle In titlelist
                    tempdata.Add(New Stringvalue5(newsdate(tempindex), selecttitle))
                    tempindex += 1
                Next
            Else
                tempdata.Add(New Stringvalue5(Now.Date, titlelist(0)))
            End If

            SplitContainer1.Panel1Collapsed = 0
            DataGridView2.BringToFront()
            DataGridView2.DataSource = tempdata
            DataGridView2.BackgroundColor = Color.White
            DataGridView2.AutoSizeColumnsMode = (DataGridViewAutoSizeColumnsMode.Fill)
            DataGridView2.Columns(0).Width = 0.15 * DataGridView2.Width
            DataGridView2.ClearSelection()
            SplitContainer1.SplitterDistance = 200
            SplitContainer2.SplitterDistance = 30
            SplitContainer1.BorderStyle = BorderStyle.Fixed3D

            WebBrowser1.ScriptErrorsSuppressed = True
            ' The first article opens only when the browser is untouched or idle; during a load
            ' the grid is shown but the browser keeps its current page.
            If (WebBrowser1.ReadyState = WebBrowserReadyState.Uninitialized Or WebBrowser1.ReadyState = WebBrowserReadyState.Complete) Then
                DataGridView2.CurrentRow.Selected = True
                WebBrowser1.Navigate(linklist(0))
            End If
            WebBrowser1.Focus()
            WebBrowser2.SendToBack()
            WebBrowser4.SendToBack()
        Catch ex As Exception
            ToolStripProgressBar2.Value = 100
            ToolStripProgressBar2.Visible = False
            MsgBox("Unable to load the RSS news channel. Please check internet connection And validity of the news link.", MsgBoxStyle.Information)
        End Try
    End Function

    ''' <summary>
    ''' Grid rows follow titlelist order, which matches linklist, so the row index selects the link.
    ''' Links shorter than four characters make Substring throw and show the error message, and only
    ''' links starting with http (which includes https) are opened.
    ''' </summary>
    Private Sub DataGridView2_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView2.CellContentClick
        Try
            Dim index As Integer = DataGridView2.CurrentRow.Index
            Dim links As String = linklist(index)
            Dim findlink As String = links.Substring(0, 4)
            DataGridView2.CurrentRow.Selected = True

            If findlink = "http" Then
                WebBrowser1.ScriptErrorsSuppressed = True
                WebBrowser1.Stop()
                ' Navigation happens only if InstanceMutex is acquired within 10 seconds; the
                ' Finally releases it even if Navigate throws.
                If InstanceMutex.WaitOne(10000, False) Then
                    Try
                        WebBrowser1.Stop()
                        WebBrowser1.Navigate(links)
                    Finally
                        InstanceMutex.ReleaseMutex()
                    End Try
                End If
            End If

            WebBrowser1.Focus()
            WebBrowser2.SendToBack()
            WebBrowser4.SendToBack()
        Catch ex As Exception
            ToolStripProgressBar2.Visible = False
            MsgBox("Error loading this page.", MsgBoxStyle.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' True while WebBrowser1_DocumentTitleChanged selects the current URL, so
    ''' ToolStripComboBox1_SelectedIndexChanged updates the back and forward buttons without
    ''' stopping or re-navigating the browser.
    ''' </summary>
    Private addresssync As Boolean = False

    Private Sub WebBrowser1_DocumentTitleChanged(sender As Object, e As EventArgs) Handles WebBrowser1.DocumentTitleChanged
        Try
            ' Each distinct URL is added once, building the history that the back and forward
            ' buttons step through.
            Dim m As String = WebBrowser1.Url.ToString
            If Not ToolStripComboBox1.Items.Contains(m) Then
                ToolStripComboBox1.Items.Add(m)
            End If
            addresssync = True
            ToolStripComboBox1.SelectedItem = m
            addresssync = False
        Catch ex As Exception
        End Try
    End Sub

    Private Sub WebBrowser1_ProgressChanged(sender As Object, e As WebBrowserProgressChangedEventArgs) Handles WebBrowser1.ProgressChanged
        Try
            ' Maximum is set before Value so the new value falls within range; a value still out
            ' of range is clamped to the bar's range.
            ToolStripProgressBar2.Maximum = e.MaximumProgress
            ToolStripProgressBar2.Value = Math.Min(Math.Max(e.CurrentProgress, ToolStripProgressBar2.Minimum), ToolStripProgressBar2.Maximum)
            ' A progress value of zero hides the bar.
            If ToolStripProgressBar2.Value = 0 Then
                ToolStripProgressBar2.Visible = False
            Else
                ToolStripProgressBar2.Visible = True
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ToolStripComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ToolStripComboBox1.SelectedIndexChanged
        Try
            If Not addresssync Then WebBrowser1.Stop()
            ' Back (ToolStripButton1) is enabled past the first history entry, and forward
            ' (ToolStripButton2) before the last one.
            If ToolStripComboBox1.SelectedIndex > 0 Then
                ToolStripButton1.Enabled = True
            Else
                ToolStripButton1.Enabled = False
            End If

            If ToolStripComboBox1.SelectedIndex < ToolStripComboBox1.Items.Count - 1 Then
                ToolStripButton2.Enabled = True
            Else
                ToolStripButton2.Enabled = False
            End If

            WebBrowser1.ScriptErrorsSuppressed = True
            If addresssync Then Exit Sub
            WebBrowser1.Stop()
            Try
                InstanceMutex.WaitOne(10000, False)
                WebBrowser1.Navigate(ToolStripComboBox1.SelectedItem)
                InstanceMutex.ReleaseMutex()
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        Try
            ' The index change raises ToolStripComboBox1_SelectedIndexChanged, which navigates to
            ' that history entry.
            ToolStripComboBox1.SelectedIndex = ToolStripComboBox1.SelectedIndex - 1
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ToolStripButton2_Click(sender As Object, e As EventArgs) Handles ToolStripButton2.Click
        Try
            ' Stepping past the last entry throws and is ignored; the button is disabled at that
            ' point.
            ToolStripComboBox1.SelectedIndex = ToolStripComboBox1.SelectedIndex + 1
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ToolStripButton3_Click(sender As Object, e As EventArgs) Handles ToolStripButton3.Click
        Try
            ' Reloads the URL shown in the address box, under the same mutex as the other
            ' navigations.
            WebBrowser1.Stop()
            WebBrowser1.Stop()
            WebBrowser1.ScriptErrorsSuppressed = True
            Try
                InstanceMutex.WaitOne(10000, False)
                WebBrowser1.Navigate(ToolStripComboBox1.SelectedItem)
                InstanceMutex.ReleaseMutex()
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ToolStripButton4_Click(sender As Object, e As EventArgs) Handles ToolStripButton4.Click
        WebBrowser1.Stop()
        ToolStripProgressBar2.Value = 0
        ToolStripProgressBar2.Visible = False
    End Sub

    ''' <summary>
    ''' Opens Form7 with the current database and, when news.xml has a section for it, sets that
    ''' section as the default channel; as in ToolStripButton18, the last matching element wins.
    ''' </summary>
    Private Sub ToolStripButton23_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton23.Click
        Try
            If news = 1 Then
                WebBrowser1.Stop()
            End If

            Dim lsection As String = ""
            _xmlDocument.Load("news.xml")
            Dim prdb As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
            For Each prdbs As XmlNode In prdb
                lsection = prdbs.Item("section").InnerText
            Next
            If lsection <> "" Then
                Form7.defchannel = lsection
            End If
            Form7.dbase = database(numbase)
            Form7.Show()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ToolStripButton19_Click(sender As Object, e As EventArgs) Handles ToolStripButton19.Click
        ' Same action as ToolStripButton23.
        ToolStripButton23_Click(Me, e)
    End Sub

End Class
