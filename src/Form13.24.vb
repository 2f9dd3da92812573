' Handlers on the form switch the chart browser to the portfolio view, refresh it on a timer, draw
' the chart once the generated page loads, and add or remove entries in watchlist.xml. The refresh
' paths set shared fields such as charttop, nextset and newset before assigning
' WebBrowser3.DocumentText, and the DocumentCompleted handler reads those fields to call the
' page's draw script. Watchlist entries are elements named by database(numbase), each found by
' comparing its symbol child to currentsymbol. Chart handlers swallow errors silently, while
' watchlist handlers report them in a message box.
Imports System.Xml
Imports Newtonsoft.Json
Imports XYChartNet
Imports System.Management

Partial Public Class Form13
    Inherits System.Windows.Forms.Form

    Private Sub ToolStripButton28_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton28.Click
        Try
            WebBrowser1.Stop()

            ' A click while BackgroundWorker3 is running is ignored and the view stays as it is.
            If BackgroundWorker3.IsBusy = True Then
                Exit Sub
            End If

            ' With charttop at 1, DocumentCompleted calls draw, and nextset 0 with newset equal to
            ' setsize starts from the first set.
            charttop = 1
            tabletop = 0
            selchart = 0
            tabControl(3, 1, 0)
            clearselect()
            filename = "portfolio.xml"
            nextset = 0
            newset = setsize
            allLines = "false"
            GetTradeData(0)

            ' Assigning DocumentText raises WebBrowser3_DocumentCompleted, which reads the fields
            ' set above, so they must be set before this line; the chart is sized 35 pixels
            ' narrower and 75 shorter than the browser.
            WebBrowser3.DocumentText = ChartPageBuilder.statuschart(WebBrowser3.Width - 35, WebBrowser3.Height - 75, 0, 0)

            ToolStripStatusLabel2.Text = "Last update " & Now.ToLocalTime
            DataGridView1.SendToBack()
            WebBrowser3.BringToFront()
            Panel13.BringToFront()


        Catch ex As Exception
        End Try
    End Sub

    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        Try
            ' The other timers are switched off before the reload and nothing in this tick turns
            ' them back on.
            Timer3.Enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False
            Timer7.Enabled = False
            Timer8.Enabled = False

            charttop = 1

            ' If Document is Nothing the call throws, and the empty Catch then skips the rest of
            ' the tick, including the reload.
            WebBrowser3.Document.InvokeScript("pageLoading")

            GetTradeData(0)

            WebBrowser3.DocumentText = ChartPageBuilder.statuschart(WebBrowser3.Width - 35, WebBrowser3.Height - 75, 0, 0)

            ToolStripStatusLabel2.Text = "Last update " & Now.ToLocalTime
        Catch ex As Exception
        End Try
    End Sub

    Private Sub WebBrowser3_DocumentCompleted(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowser3.DocumentCompleted
        Try
            WebBrowser3.Visible = True
            ' A page that loads while charttop is not 1 is shown without calling draw.
            If charttop = 1 Then
                WebBrowser3.Document.InvokeScript("draw", New Object() {nextset, newset})
            End If

            ' Assigning the white page raises this handler again.
            If fundamental = 1 And WebBrowser3.DocumentTitle = "" Then
                WebBrowser3.DocumentText = funda.whitePage(currentsymbol)
                WebBrowser3.BringToFront()
            End If

            ' Values of news other than 0 and 1 leave SplitContainer1's z-order unchanged.
            If news = 1 Then
                SplitContainer1.BringToFront()
            ElseIf news = 0 Then
                SplitContainer1.SendToBack()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ToolStripButton29_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton29.Click
        Try
            WebBrowser1.Stop()

            ' An empty currentsymbol means no chart is open, while zero totalrecords ends the add
            ' silently.
            If currentsymbol = "" Then
                MsgBox("Please open a chart. Then you can add it to watchlist.", MsgBoxStyle.Information, "Add to watchlist")
                Exit Sub
            ElseIf totalrecords = 0 Then
                Exit Sub
            End If

            Dim count As Integer
            ' count starts at 1 and rises by one per match, so any existing entry makes it greater
            ' than 1 and blocks a duplicate.
            count = 1
            _xmlDocument.Load("watchlist.xml")
            Dim xmlnode As XmlNodeList
            ' Each entry is an element named by database(numbase) and needs a "symbol" child.
            ' Without one, Item returns Nothing and the add stops with an error message.
            xmlnode = _xmlDocument.GetElementsByTagName(database(numbase))
            Dim xNode As XmlNode
            For Each xNode In xmlnode
                If String.Equals(currentsymbol, xNode.Item("symbol").InnerText) Then
                    count = count + 1
                End If
            Next
            If count > 1 Then
                MsgBox("This symbol already exists in watchlist. Please edit it Or delete it.", MsgBoxStyle.Information, "Add to watchlist")
                Exit Sub
            End If


            ' The new entry is handed to Form14 through its fields and is not written to the file
            ' here.
            filename = "watchlist.xml"
            Form14.dbase = ListBox4.SelectedItem
            Form14.currentname = currentname
            Form14.currentsymbol = currentsymbol
            Form14.Show()
        Catch ex As Exception
            MsgBox("Unable to add to the watchlist.", MsgBoxStyle.Critical, "Add to watchlist")
        End Try
    End Sub

    Private Sub ToolStripButton30_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton30.Click
        ' count becomes 1 when currentsymbol is in the watchlist and stays 0 otherwise, choosing
        ' between deleting that entry and deleting all entries.
        Dim count As Integer = 0
        Try
            WebBrowser1.Stop()

            _xmlDocument.Load("watchlist.xml")
            Dim xmlnode As XmlNodeList
            xmlnode = _xmlDocument.GetElementsByTagName(database(numbase))
            Dim xNode As XmlNode
            For Each xNode In xmlnode
                If String.Equals(currentsymbol, xNode.Item("symbol").InnerText) Then
                    count = 1
                    Exit For
                End If
            Next

            If ListBox6.Items.Count = 0 Then
                MsgBox("No stocks found in your watchlist", MsgBoxStyle.Exclamation, "Delete from watchlist")
                Exit Sub
            ElseIf count = 1 Then
                Dim msg As MsgBoxResult
                ' The style sums to 1 + 32 + 2 = 35, which is YesNoCancel with the question icon,
                ' so only Yes reaches the delete branch.
                msg = MsgBox("Do you wish to delete " & currentname & " from your watchlist?", CType(MsgBoxStyle.OkCancel + MsgBoxStyle.Question + MsgBoxStyle.AbortRetryIgnore, MsgBoxStyle))
                If msg = vbCancel Then
                    Exit Sub
                ElseIf msg = MsgBoxResult.No Then
                    Exit Sub
                Else

                    _xmlDocument.Load("watchlist.xml")
                    Dim xmlnode2 As XmlNodeList
                    xmlnode2 = _xmlDocument.GetElementsByTagName(database(numbase))
                    Dim xNode2 As XmlNode
                    For Each xNode2 In xmlnode2
                        If String.Equals(currentsymbol, xNode2.Item("symbol").InnerText) Then
                            xNode2.ParentNode.RemoveChild(xNode2)
                            ' The file is saved after the first match is removed, and the loop
                            ' exits at once so the live node list is not enumerated after it
                            ' changes.
                            _xmlDocument.Save("watchlist.xml")
                            Exit For
                        End If
                    Next

                    refreshlist()
                End If
            ElseIf count = 0 Then
                Dim msg As MsgBoxResult
                msg = MsgBox("Do you wish to delete all stocks in watchlist?", CType(MsgBoxStyle.OkCancel + MsgBoxStyle.Question + MsgBoxStyle.AbortRetryIgnore, MsgBoxStyle))
                If msg = vbCancel Then
                    Exit Sub
                ElseIf msg = MsgBoxResult.No Then
                    Exit Sub
                Else

                    _xmlDocument.Load("watchlist.xml")
                    Dim xmlnode2 As XmlNodeList
                    xmlnode2 = _xmlDocument.GetElementsByTagName(database(numbase))
                    ' Entries are removed from the last index down so earlier indices stay valid
                    ' in the live list; with three entries, items 2, 1 and 0 go in turn, and the
                    ' file is saved after each.
                    Dim i As Integer = xmlnode2.Count
                    While i > 0
                        Dim xNode2 = xmlnode2.Item(i - 1)
                        xNode2.ParentNode.RemoveChild(xNode2)
                        _xmlDocument.Save("watchlist.xml")
                        i = i - 1
                    End While

                    refreshlist()
                End If
            End If

            ' The table or chart view that is on top is rebuilt by calling its toolbar handler so
            ' it reflects the changed watchlist.
            If tabletop = 1 Then
                ToolStripButton31_Click(Me, e)
            End If
            If charttop = 1 Then
                ToolStripButton32_Click(Me, e)
            End If


        Catch ex As Exception
            MsgBox("Unable to delete the watchlist.", MsgBoxStyle.Critical)
        End Try
    End Sub
End Class
