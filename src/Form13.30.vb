' Runs the stock scanner form's scan cycle: finishing a background scan, repeating it on a timer,
' stopping it, and ranking the results. It also adds stocks to, and removes them from, a buy list
' kept in buylist.xml. When the worker finishes, the buy and sell names are shown and the buy list
' is written to the file. Each entry is an element named after the current database,
' database(numbase). The timer is then re-armed if auto-scan is on, and rankresult rebuilds the
' ranked lists from checkme's tables. The handlers share form-level fields such as buylist,
' buyname, autoscan, pstop, scanlist and buystat, and one _xmlDocument that each reloads from the
' file before use.
Imports System.Xml
Partial Public Class Form13
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on the UI thread once the scan worker ends, whether it finished or was cancelled, so
    ''' form controls can be updated directly.
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted

        Try


            ListBox2.Items.Clear()
            ListBox3.Items.Clear()

            ' buyname and sellname hold display names, and are listed in the order the scan
            ' produced them.
            For Each p In buyname
                ListBox2.Items.Add(p)
            Next
            For Each p In sellname
                ListBox3.Items.Add(p)
            Next

            ToolStripButton15.Enabled = True
            ToolStripButton14.Enabled = False
            ToolStripProgressBar1.Visible = False
            ToolStripProgressBar1.Value = 0
            ' pstop is set to 1 by the stop button, so a user-stopped scan keeps its "Process
            ' stopped" status instead of a completion message.
            If pstop = 0 Then
                If autoscan = True Then
                    ToolStripStatusLabel1.Text = "Last scan " & Now.ToLocalTime
                Else
                    ToolStripStatusLabel1.Text = "Scanning complete"
                End If

            End If
            ' The progress bar was hidden just above, so the label width comes from the Else
            ' branch. For example, a client width of 800 gives 800 / 2 + 150 = 550.
            With ToolStripStatusLabel1
                If ToolStripProgressBar1.Visible = True Then
                    .Width = ((Me.ClientRectangle.Width - ToolStripProgressBar1.Width) / 2) + (50)
                Else
                    .Width = (Me.ClientRectangle.Width / 2) + (150)
                End If
            End With

            ' The buy list is written only for a manual scan that found buys. Otherwise the Else
            ' branch clears this database's entries from the file.
            If buylist.Count > 0 And autoscan = False Then
                Timer6.Enabled = False
                Select Case MsgBoxResult.Yes
                    Case MsgBoxResult.No
                        buystat = 1
                    Case MsgBoxResult.Yes

                        ' The document is reloaded from disk so edits made by other handlers are
                        ' not lost or duplicated.
                        _xmlDocument.Load("buylist.xml")
                        Dim deletenodes As XmlNodeList
                        deletenodes = _xmlDocument.GetElementsByTagName(database(numbase))
                        Dim n As Integer
                        n = deletenodes.Count
                        ' The loop walks from the last index down, so removing a node does not
                        ' shift the positions of nodes still to be removed.
                        Do While n > 0
                            Dim node As XmlNode = deletenodes.Item(n - 1)
                            node.ParentNode.RemoveChild(node)
                            n -= 1
                        Loop

                        For i As Integer = 0 To buylist.Count - 1
                            ' A raw "&" would make the InnerXml parse below throw, so it is
                            ' escaped first, e.g. "A&B" becomes "A&amp;B". This rewrites buylist
                            ' and buyname in place.
                            buylist(i) = buylist(i).Replace("&", "&amp;")
                            buyname(i) = buyname(i).Replace("&", "&amp;")
                            ' Entries are tagged with the current database name, so several
                            ' databases share one file and only this database's entries are
                            ' replaced. buylist, buyname, buydate and buyprice must stay
                            ' index-aligned.
                            ' The file is saved once every entry is appended, so a failure
                            ' leaves the old buy list in the file.
                            Dim entryxml = "<" & database(numbase) & ">" & vbCrLf & vbTab & "<symbol>" & buylist(i) & "</symbol>" & vbCrLf & vbTab & "<name>" & buyname(i) & "</name>" & vbCrLf & vbTab & "<date>" & buydate(i) & "</date>" & vbCrLf & vbTab & "<price>" & buyprice(i) & "</price>" & vbCrLf & vbTab & "  </" & database(numbase) & ">"
                            Dim fragment As XmlDocumentFragment = _xmlDocument.CreateDocumentFragment()
                            fragment.InnerXml = entryxml
                            Dim root As XmlNode = _xmlDocument.DocumentElement
                            'Add the node to Document
                            root.AppendChild(fragment)
                        Next
                        _xmlDocument.Save("buylist.xml")

                        ' buystat 0 marks the buy list as saved. It is set back to 1 below if the
                        ' file does not read back correctly.
                        buystat = 0

                        ' The file is read again to check the write. The number of entries for
                        ' this database must equal buylist.Count, or the save counts as failed.
                        Dim savedsymbols As New ArrayList
                        _xmlDocument.Load("buylist.xml")
                        Dim buynodes As XmlNodeList
                        buynodes = _xmlDocument.GetElementsByTagName(database(numbase))
                        For Each sym As XmlNode In buynodes
                            ' sym("symbol") is the first <symbol> child element. An entry without
                            ' one throws, which the outer Catch turns into buystat = 1.
                            savedsymbols.Add(sym("symbol").InnerText)
                        Next

                        If savedsymbols.Count <> buylist.Count Then
                            buystat = 1
                            MsgBox("Error. Unable to save data to buylist. It will again attempt to save it when you close the application.", MsgBoxStyle.Critical, Nothing)
                        Else

                        End If

                End Select

            Else
                ' This runs when there are no buys, or when auto-scan is on. Both cases remove
                ' every entry for the current database and leave entries for other databases
                ' untouched.
                _xmlDocument.Load("buylist.xml")
                Dim deletenodes As XmlNodeList
                deletenodes = _xmlDocument.GetElementsByTagName(database(numbase))
                Dim n As Integer
                n = deletenodes.Count
                Do While n > 0
                    Dim node As XmlNode = deletenodes.Item(n - 1)
                    node.ParentNode.RemoveChild(node)
                    _xmlDocument.Save("buylist.xml")
                    n -= 1
                Loop
            End If

            If autoscan = True Then
                ' scaninterval is in minutes and Interval is in milliseconds. For example, 5
                ' minutes becomes 5 * 60000 = 300000.
                Timer6.Interval = scaninterval * 60000
                Timer6.Enabled = True
            Else
                Timer6.Enabled = False
            End If

            ' Intraday data is always ranked, whatever rankstocks was before.
            If pdata = "Intraday" Then rankstocks = True
            If rankstocks = True Then Call rankresult()


            Button14.Image = My.Resources.run

        Catch ex As Exception
            ' Any failure while refreshing or saving leaves buystat at 1, the unsaved state that
            ' the message above says is saved again on close.
            buystat = 1
        End Try
    End Sub

    ''' <summary>
    ''' A progress bar value above zero means a scan is still running, so this tick is skipped
    ''' rather than starting a second scan.
    ''' </summary>
    Private Sub Timer6_Tick(sender As Object, e As System.EventArgs) Handles Timer6.Tick
        Try
            If ToolStripProgressBar1.Value > 0 Then Exit Sub
            Call scannersetup(filter1, filter2)
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Rebuilds the ranked stock or watch list and the buy and sell lists from checkme's tables. It
    ''' returns no value.
    ''' </summary>
    Public Function rankresult()
        Try

            ' For intraday data on database 0, scanlist becomes -1, so neither list-rebuild branch
            ' below runs.
            If scanlist = 0 And numbase = 0 And pdata = "Intraday" Then scanlist = -1

            ' The main list is rebuilt only when the table has one row per ListBox1 item. This
            ' keeps franklinrank, stocksymbol and stockname index-aligned with the list box.
            If scanlist = 0 And checkme.StockList.Rows.Count = ListBox1.Items.Count Then
                ListBox1.Items.Clear()
                stocksymbol.Clear()
                stockname.Clear()
                franklinrank.Clear()
                ToolStripTextBox1.AutoCompleteCustomSource.Clear()
                TextBox1.AutoCompleteCustomSource.Clear()
                ' One collection is built and given to both text boxes, so their autocomplete
                ' always offers the same names.
                Dim codes As New AutoCompleteStringCollection()
                ' Rows are taken in descending "franklin" order, so index 0 of every parallel list
                ' is the highest-ranked stock.
                checkme.StockList.DefaultView.Sort = "franklin Desc"
                For Each line As DataRowView In checkme.StockList.DefaultView
                    franklinrank.Add(line("franklin"))
                    ListBox1.Items.Add(line("name"))
                    stocksymbol.Add(line("symbol"))
                    stockname.Add(line("name"))
                    codes.Add(line("name"))
                Next
                ToolStripTextBox1.AutoCompleteCustomSource = codes
                TextBox1.AutoCompleteCustomSource = codes
            ElseIf scanlist = 1 And checkme.StockList.Rows.Count = ListBox6.Items.Count Then
                ListBox6.Items.Clear()
                watchsymbol.Clear()
                watchname.Clear()
                franklinrank.Clear()
                checkme.StockList.DefaultView.Sort = "franklin Desc"
                For Each line As DataRowView In checkme.StockList.DefaultView
                    franklinrank.Add(line("franklin"))
                    ListBox6.Items.Add(line("name"))
                    watchsymbol.Add(line("symbol"))
                    watchname.Add(line("name"))
                Next
            End If

            ' buylist and buyname are cleared and refilled together in the uparrow table's "buy"
            ' order, which keeps them index-aligned for saving to the file.
            ListBox2.Items.Clear()
            buylist.Clear()
            buyname.Clear()
            checkme.uparrow.DefaultView.Sort = "buy"
            For Each line As DataRowView In checkme.uparrow.DefaultView
                ListBox2.Items.Add(line("name"))
                buylist.Add(line("symbol"))
                buyname.Add(line("name"))
            Next

            ' selllist and sellname are rebuilt the same way from the downarrow table, sorted by
            ' "sell".
            ListBox3.Items.Clear()
            selllist.Clear()
            sellname.Clear()
            checkme.downarrow.DefaultView.Sort = "sell"
            For Each line As DataRowView In checkme.downarrow.DefaultView
                ListBox3.Items.Add(line("name"))
                selllist.Add(line("symbol"))
                sellname.Add(line("name"))
            Next

            ' scanlist -2 marks a scan where some stocks had too few days of data. The user is
            ' told only once the lists are built.
            If scanlist = -2 Then MsgBox("Not all stocks have the required days of data to run this scan. Only stocks with necessary data will be scanned.", MsgBoxStyle.Information, Nothing)

        Catch ex As Exception

        End Try
    End Function


    ''' <summary>
    ''' Setting pstop before cancelling lets the completion handler see that the user stopped the
    ''' scan. Turning off autoscan and the timer keeps a new scan from starting.
    ''' </summary>
    Private Sub ToolStripButton14_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButton14.Click
        Try
            pstop = 1
            BackgroundWorker1.CancelAsync()
            Timer6.Enabled = False
            autoscan = False

            ListBox2.Items.Clear()
            ListBox3.Items.Clear()
            ' buylist and selllist hold symbols, so after a stop the list boxes show symbols
            ' rather than names.
            For Each p In buylist
                ListBox2.Items.Add(p)
            Next
            For Each p In selllist
                ListBox3.Items.Add(p)
            Next

            ToolStripButton15.Enabled = True
            ToolStripButton14.Enabled = False
            ToolStripStatusLabel1.Text = "Process stopped"

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The side-panel scanner button stops a running scan, otherwise it starts one.
    ''' </summary>
    Private Sub Button14_Click(sender As Object, e As EventArgs) Handles Button14.Click
        If BackgroundWorker1.IsBusy Then ToolStripButton14_Click(sender, e) Else ToolStripButton15_Click(sender, e)
    End Sub

    Private Sub ToolStripButton41_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButton41.Click
        Try
            WebBrowser1.Stop()

            ' With no chart open there is no current symbol to add, so the user is told how the
            ' buy list is filled instead.
            If currentsymbol = "" Then
                MsgBox("Buylist is created by running the stock filter. But you can open a chart and then click and add it to buylist.", MsgBoxStyle.Information, "Add to buylist")
                Exit Sub
            Else

            End If

            ' If there are no records loaded, nothing is added and no message is shown.
            If totalrecords = 0 Then Exit Sub

            ' nodecount starts at 1, so a value above 1 means the symbol already appears at least
            ' once for this database.
            Dim nodecount As Integer = 1
            _xmlDocument.Load("buylist.xml")
            Dim buynodes As XmlNodeList
            buynodes = _xmlDocument.GetElementsByTagName(database(numbase))
            For Each sym As XmlNode In buynodes
                ' The match is exact and case-sensitive against the stored <symbol> text.
                If String.Equals(currentsymbol, sym("symbol").InnerText) Then
                    nodecount += 1
                Else
                End If
            Next


            If nodecount > 1 Then
                MsgBox("This symbol already exists in buylist. Please edit it or delete it.", MsgBoxStyle.Information, "Add to buylist")
                Exit Sub
            Else
                ' Form14 receives the file name, the selected database, and the chart's name and
                ' symbol to create the new entry.
                filename = "buylist.xml"
                Form14.dbase = ListBox4.SelectedItem
                Form14.currentname = currentname
                Form14.currentsymbol = currentsymbol
                Form14.Show()
            End If

        Catch ex As Exception
        End Try
    End Sub

    Private Sub ToolStripButton42_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButton42.Click
        ' found stays 0 unless the current symbol is in the file for this database.
        Dim found As Integer = 0
        Try
            WebBrowser1.Stop()

            _xmlDocument.Load("buylist.xml")
            Dim buynodes As XmlNodeList
            buynodes = _xmlDocument.GetElementsByTagName(database(numbase))
            For Each sym As XmlNode In buynodes
                If String.Equals(currentsymbol, sym("symbol").InnerText) Then
                    found = 1
                    Exit For
                Else
                End If
            Next


            ' The check uses the on-screen buy list, not the file, so an empty list box stops the
            ' delete even if the file still has entries.
            If ListBox2.Items.Count = 0 Then
                MsgBox("No stocks found in your buylist", MsgBoxStyle.Exclamation, "Delete from buylist")
                Exit Sub
            End If

            ' found is 1 only when the current symbol is in the file; then just that stock is
            ' removed, otherwise the user is offered deletion of every entry for this database.
            If found = 1 Then

                Select Case MsgBox("Do you wish to delete " & currentname & " from your buylist?", MsgBoxStyle.OkCancel + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.Question, Nothing)
                    Case vbNo
                        Exit Sub
                    Case vbCancel
                        Exit Sub
                End Select
                _xmlDocument.Load("buylist.xml")
                Dim deletenodes As XmlNodeList
                deletenodes = _xmlDocument.GetElementsByTagName(database(numbase))
                ' Only the first matching entry is removed. The loop exits right after changing
                ' the document, so iteration does not continue over the altered list.
                For Each stk As XmlNode In deletenodes
                    If String.Equals(currentsymbol, stk("symbol").InnerText) = True Then
                        stk.ParentNode.RemoveChild(stk)
                        _xmlDocument.Save("buylist.xml")
                        Exit For
                    Else
                    End If
                Next

                ' The visible list is refreshed only outside auto-scan.
                If autoscan = False Then refreshlist()
                MsgBox("The stock " & currentname & " removed from your buylist")

            ElseIf found = 0 Then
                Select Case MsgBox("Do you wish to delete all stocks in buylist?", MsgBoxStyle.OkCancel + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.Question, Nothing)
                    Case vbNo
                        Exit Sub
                    Case vbCancel
                        Exit Sub
                End Select
                _xmlDocument.Load("buylist.xml")
                Dim deletenodes As XmlNodeList
                deletenodes = _xmlDocument.GetElementsByTagName(database(numbase))
                Dim n As Integer
                n = deletenodes.Count
                Do While n > 0
                    Dim node As XmlNode = deletenodes.Item(n - 1)
                    node.ParentNode.RemoveChild(node)
                    _xmlDocument.Save("buylist.xml")
                    n -= 1
                Loop
                If autoscan = False Then refreshlist()
            End If


            ' When tabletop is 1, the table view is refreshed through ToolStripButton43's handler
            ' so it matches the edited file.
            If tabletop = 1 Then ToolStripButton43_Click(Me, e)

        Catch ex As Exception
            ' Any failure while loading, editing or saving the file ends in this single message.
            MsgBox("Unable to delete the buylist.", MsgBoxStyle.Critical, Nothing)
        End Try
    End Sub


End Class
