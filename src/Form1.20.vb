' The partial Form1 loads an RSS feed into a grid beside an embedded web browser and drives that
' browser from a toolbar. newsreader stops the form's timers, empties the shared title, link,
' description and date lists, and fills them through ProcessRSSItem. It then binds date and title
' pairs to DataGridView2 and opens the first link. A grid click opens the link at the row's index
' in linklist, so the rows and the lists must stay in the same order. Each new page adds its URL
' to the address combo box, whose selection drives back, forward, reload and navigation;
' addresssync keeps a selection made in code from starting a new navigation.
Imports System.Math
Imports System.Threading
Imports System.Collections
Imports System.Threading.Thread
Imports System.Threading.Timer
Imports System.Net.Dns
Imports System.Net.Sockets
Imports System.Management
Imports System.Xml.XPath
Imports XYChartNet.XYChartNet
Imports System.DirectoryServices
Imports Newtonsoft
Imports Newtonsoft.Json

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Public Function newsreader(ByVal rssURL As String)
        Dim i As Integer = 0

        Dim values As New List(Of Stringvalue5)

        Try
            ' The news flag set to 1 makes WebBrowser1_DocumentCompleted bring the split view back
            ' to the front after each page load.
            news = 1
            Timer1.Enabled = False
            Timer2.Enabled = False
            Timer3.Enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False
            ' All five timers and the split timers are switched off before loading, and nothing in
            ' this method turns them back on.
            Call splitTimeroff()
            ' The lists are emptied so that only items added by ProcessRSSItem below are read, and
            ' index 0 is the new feed's first item.
            titlelist.Clear()
            linklist.Clear()
            descrip.Clear()
            newsdate.Clear()
            DataGridView2.Visible = True
            DataGridView2.Enabled = True
            SplitContainer1.Panel1Collapsed = False

            Call ProcessRSSItem(rssURL)

            ' An empty feed makes Item(0) throw here, and the catch shows the connection message.
            ' Only the dates get the first item again, so a one-item feed keeps two dates.
            Dim firsttitle As Object = titlelist.Item(0)
            Dim firstlink As Object = linklist.Item(0)
            Dim firstdescrip As Object = descrip.Item(0)
            newsdate.Add(newsdate.Item(0))
            ToolStripStatusLabel2.Text = ""
            ' The address box takes 45 percent of the toolbar, so a 600 pixel toolbar gives a 270
            ' pixel box.
            ToolStripComboBox1.Width = ToolStrip1.Width * 0.45
            ' The navigation buttons start disabled; ToolStripComboBox1_SelectedIndexChanged
            ' enables back and forward again once addresses are selected.
            ToolStripButton1.Enabled = False
            ToolStripButton2.Enabled = False
            ToolStripButton25.Enabled = False
            ToolStripButton29.Enabled = False
            ToolStripButton33.Enabled = False
            ToolStripButton40.Enabled = False
            ToolStripButton41.Enabled = False
            ' Each title is paired with the date at the same index. With three titles the dates
            ' list holds four entries after the extra add, and i runs 0 to 2, leaving the extra
            ' date unused. A date that CDate cannot parse, or fewer dates than titles, throws into
            ' the catch below.
            If newsdate.Count > 1 Then
                Dim s As Object
                For Each s In titlelist

                    values.Add(New Stringvalue5(CDate(newsdate.Item(i)), s))
                    i = i + 1
                Next

            Else
                values.Add(New Stringvalue5(Now.Date, titlelist.Item(0)))
            End If

            SplitContainer1.Panel1Collapsed = False
            SplitContainer1.BringToFront()
            DataGridView2.BringToFront()
            DataGridView2.DataSource = values
            DataGridView2.BackgroundColor = Color.White
            DataGridView2.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            ' The date column gets 15 percent of the grid width, so an 800 pixel grid gives it 120
            ' pixels.
            DataGridView2.Columns.Item(0).Width = 0.15 * DataGridView2.Width
            DataGridView2.ClearSelection()
            SplitContainer1.SplitterDistance = 200
            SplitContainer2.SplitterDistance = 30
            SplitContainer1.BorderStyle = BorderStyle.Fixed3D
            WebBrowser1.ScriptErrorsSuppressed = True
            ' The first link opens only when the browser has never loaded or has finished; a page
            ' still loading is left as it is.
            If WebBrowser1.ReadyState = WebBrowserReadyState.Uninitialized _
                Or WebBrowser1.ReadyState = WebBrowserReadyState.Complete Then
                DataGridView2.CurrentRow.Selected = True

                WebBrowser1.Navigate(linklist.Item(0))
            End If
            WebBrowser1.Focus()
        Catch ex As Exception
            ' On any failure the progress bar is filled and hidden before the message is shown.
            ToolStripProgressBar2.Value = 100
            ToolStripProgressBar2.Visible = False

            MsgBox("Unable to load the RSS news channel. Please check internet connection and validity of the news link.", MsgBoxStyle.Information)
        End Try

    End Function
    Private Sub DataGridView2_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView2.CellContentClick
        Try
            ' The current row index is used directly as the index into linklist, which relies on
            ' the grid rows being bound in the order the links were read.
            Dim rownumber As Integer = DataGridView2.CurrentRow.Index
            Dim strPath As String = linklist.Item(rownumber)
            ' A link shorter than four characters makes Substring throw, which the catch reports
            ' as a page error. Only links starting with "http", which includes https, are opened;
            ' others are ignored silently.
            Dim strProtocol As String = strPath.Substring(0, 4)
            DataGridView2.CurrentRow.Selected = True
            If strProtocol = "http" Then
                WebBrowser1.ScriptErrorsSuppressed = True
                WebBrowser1.Stop()

                ' The click waits up to ten seconds for the mutex. If the wait times out, nothing
                ' is opened, and the mutex is released only when it was taken.
                If _navigationMutex.WaitOne(10000, False) Then
                    Try
                        WebBrowser1.Stop()
                        WebBrowser1.Navigate(strPath)
                    Finally
                        _navigationMutex.ReleaseMutex()
                    End Try
                End If

            End If
        Catch ex As Exception
            ToolStripProgressBar2.Visible = False
            MsgBox("Error loading this page.", MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Private Sub WebBrowser1_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted

        ' Any news value other than 1 or 0 leaves the split view's order unchanged.
        If news = 1 Then
            SplitContainer1.BringToFront()
        ElseIf news = 0 Then
            SplitContainer1.SendToBack()
        End If
    End Sub

    ''' <summary>
    ''' True only while DocumentTitleChanged selects the current URL in code, so
    ''' SelectedIndexChanged updates the buttons but skips navigating.
    ''' </summary>
    Private addresssync As Boolean = False

    Private Sub WebBrowser1_DocumentTitleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles WebBrowser1.DocumentTitleChanged
        Try
            Dim webpage As String
            webpage = WebBrowser1.Url.ToString
            ' Each URL is added once, so the combo box keeps the order in which addresses were
            ' first visited. The back and forward buttons step through that order.
            If Not ToolStripComboBox1.Items.Contains(webpage) Then
                ToolStripComboBox1.Items.Add(webpage)
            End If
            addresssync = True
            ToolStripComboBox1.SelectedItem = webpage
            addresssync = False
        Catch ex As Exception

        End Try
    End Sub

    Private Sub WebBrowser1_ProgressChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserProgressChangedEventArgs) Handles WebBrowser1.ProgressChanged
        Try
            ' Maximum is set before Value so the new value fits the range. An out-of-range value
            ' is clamped to the bar's range.
            ToolStripProgressBar2.Maximum = e.MaximumProgress
            ToolStripProgressBar2.Value = Math.Min(Math.Max(e.CurrentProgress, ToolStripProgressBar2.Minimum), ToolStripProgressBar2.Maximum)
            ' A progress of zero hides the bar.
            If ToolStripProgressBar2.Value = 0 Then
                ToolStripProgressBar2.Visible = False
            Else
                ToolStripProgressBar2.Visible = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ToolStripComboBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripComboBox1.SelectedIndexChanged

        Try
            If Not addresssync Then WebBrowser1.Stop()
            ' Back is enabled when the selection is past the first item and forward when it is
            ' before the last. With three items and index 2, back is enabled and forward disabled.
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
            ' The button states above are updated on every change, but a selection made by
            ' DocumentTitleChanged stops here and does not reload the page.
            If addresssync Then Exit Sub
            WebBrowser1.Stop()

            Try
                _navigationMutex.WaitOne(10000, False)
                WebBrowser1.Navigate(ToolStripComboBox1.SelectedItem)

            Catch ex As Exception
            Finally
                _navigationMutex.ReleaseMutex()
            End Try

        Catch ex As Exception

        End Try
    End Sub

    Private Sub ToolStripButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        Try
            Dim temp As Integer = ToolStripComboBox1.SelectedIndex

            ' Stepping the index back raises SelectedIndexChanged, which performs the navigation.
            ToolStripComboBox1.SelectedIndex = temp - 1
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ToolStripButton2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
        Try
            Dim temp As Integer = ToolStripComboBox1.SelectedIndex

            ' At the last item the new index equals the item count and the setter throws; the
            ' empty catch swallows it.
            ToolStripComboBox1.SelectedIndex = temp + 1
        Catch ex As Exception

        End Try

    End Sub

    Private Sub ToolStripButton3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton3.Click
        Try
            WebBrowser1.Stop()
            WebBrowser1.Stop()
            WebBrowser1.ScriptErrorsSuppressed = True

            Try
                _navigationMutex.WaitOne(10000, False)
                ' Reloads whatever address is currently selected in the combo box.
                WebBrowser1.Navigate(ToolStripComboBox1.SelectedItem)

            Catch ex As Exception
            Finally
                _navigationMutex.ReleaseMutex()
            End Try

        Catch ex As Exception

        End Try
    End Sub

    Private Sub ToolStripButton4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton4.Click
        WebBrowser1.Stop()
        ' Stopping also resets and hides the progress bar, since no further ProgressChanged events
        ' may arrive to do it.
        ToolStripProgressBar2.Value = 0
        ToolStripProgressBar2.Visible = False
    End Sub

    Private Sub ToolStripButton5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton5.Click

        WebBrowser1.Stop()
        ToolStripButton20_Click(Me, e)
    End Sub

    Private Sub ToolStripButton45_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton45.Click
        ToolStripButton21_Click(Me, e)
    End Sub

    Private Sub ToolStripButton6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton6.Click
        WebBrowser1.Stop()
        ToolStripButton16_Click(Me, e)

    End Sub


    Private Sub ToolStripButton8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton8.Click
        WebBrowser1.Stop()
        createcharts(currentsymbol, currentname)
    End Sub

    Private Sub ToolStripButton9_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton9.Click
        ' Setting news to 0 makes later page loads send the split view to the back instead of the
        ' front.
        news = 0
        WebBrowser1.Stop()
        TableToolStripMenuItem_Click(Me, e)
    End Sub


End Class
