' Handles the Form4 menu and grid clicks that chart or delete stocks in whichever XML list is
' open, as named by the shared field filename. A chart request goes to createcharts for one
' selected symbol, or to the graph handler for the open list. A delete first checks that the
' selected row's symbol exists among elements tagged database(numbase). It then hands off to the
' portfolio or watchlist delete handler, or removes the node itself for the tradebook and buylist.
' After a change, the table handler for that list is called to redraw the grid.
Imports System.Xml

Partial Public Class Form4
    Inherits System.Windows.Forms.Form

    Private Sub ShowGraphToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowGraphToolStripMenuItem.Click
        Try
            DataGridView1.Enabled = False
            ' Column 0 with a row above 0, or the selected first row, charts that one symbol, with
            ' column 1 passed as the second argument. Any other cell charts the whole current list.
            If DataGridView1.CurrentCellAddress.X = 0 AndAlso (DataGridView1.CurrentCellAddress.Y > 0 Or DataGridView1.CurrentCell.Selected) Then
                createcharts(DataGridView1.CurrentCell.Value, DataGridView1.CurrentRow.Cells(1).Value)
            ElseIf filename = "tradebook.xml" Then
                DataGridView1.Enabled = False
                GraphToolStripMenuItem2_Click(Me, e)
                DataGridView1.Enabled = True
            ElseIf filename = "portfolio.xml" Then
                DataGridView1.Enabled = False
                GraphToolStripMenuItem_Click(Me, e)
                DataGridView1.Enabled = True
            ElseIf filename = "watchlist.xml" Then
                DataGridView1.Enabled = False
                GraphToolStripMenuItem1_Click(Me, e)
                DataGridView1.Enabled = True
            ElseIf filename = "buylist.xml" Then
                DataGridView1.Enabled = False
                GraphToolStripMenuItem3_Click(Me, e)
                DataGridView1.Enabled = True
            End If
            DataGridView1.Enabled = True
        Catch ex As Exception
            DataGridView1.Enabled = True
            MsgBox("Error! The chart could not be shown: " & ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' A row-header click enables item 1 of ContextMenuStrip2 and calls the delete handler
    ''' directly, so clicking a header starts deleting that row's stock.
    ''' </summary>
    Private Sub DataGridView1_RowHeaderMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridView1.RowHeaderMouseClick
        ContextMenuStrip2.Items.Item(1).Enabled = True
        DeleteFromTradebookToolStripMenuItem_Click(Me, e)
    End Sub

    ''' <summary>
    ''' An ordinary cell click disables that menu item again. A click on the top-left corner cell,
    ''' where column and row are both -1, opens the list in Excel instead.
    ''' </summary>
    Private Sub DataGridView1_CellMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridView1.CellMouseClick
        ContextMenuStrip2.Items.Item(1).Enabled = False
        If e.ColumnIndex = -1 And e.RowIndex = -1 Then
            OpenInExcelToolStripMenuItem_Click(Me, e)
            Exit Sub
        End If
    End Sub

    Private Sub DeleteFromTradebookToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeleteFromTradebookToolStripMenuItem.Click
        ' found stays 0 unless the current row's symbol matches a stored entry. A 0 leads to the
        ' "Please select" message.
        Dim found As Integer = 0
        Try
            Dim filestring As String = filename
            ' The file name without ".xml" is used in messages, so "buylist.xml" is shown as
            ' "buylist".
            filestring = filestring.Replace(".xml", "")
            _xmlDocument.Load(filename)
            Dim xnList As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
            For Each xn As XmlNode In xnList
                If Object.Equals(DataGridView1.CurrentRow.Cells(0).Value, xn("symbol").InnerText) Then
                    found = 1
                    Exit For
                End If
            Next
            If found = 1 Then
                Dim res As MsgBoxResult
                ' The portfolio and watchlist branches set currentsymbol for their own delete
                ' handlers and skip this method's prompt. They then redraw the matching table
                ' view.
                If filename = "portfolio.xml" Then
                    currentsymbol = DataGridView1.CurrentRow.Cells(0).Value
                    DeleteFromPortfolioToolStripMenuItem_Click(Me, e)

                    TableToolStripMenuItem_Click(Me, e)

                ElseIf filename = "watchlist.xml" Then
                    currentsymbol = DataGridView1.CurrentRow.Cells(0).Value
                    DeleteFromWatchlistToolStripMenuItem_Click(Me, e)

                    TableToolStripMenuItem1_Click(Me, e)

                Else
                    ' Only the tradebook and buylist reach this prompt. Both No and Cancel leave
                    ' without touching the file.
                    res = MsgBox("Do you want to delete stock " & DataGridView1.CurrentRow.Cells(0).Value & " from your " & filestring & "?", MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question)
                    If res = MsgBoxResult.No Then
                        DataGridView1.Enabled = True
                        Exit Sub
                    End If

                    If res = MsgBoxResult.Cancel Then
                        DataGridView1.Enabled = True
                        Exit Sub
                    End If

                    If filename = "tradebook.xml" Then
                        ' An entry is removed only if both its symbol and its position match. j
                        ' counts the nodes seen, so selecting grid row 2 deletes the third node,
                        ' and only if that node holds the same symbol.
                        Dim j As Integer = 0
                        _xmlDocument.Load("tradebook.xml")
                        Dim xnList2 As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
                        For Each xn As XmlNode In xnList2
                            If Object.Equals(DataGridView1.CurrentRow.Cells(0).Value, xn("symbol").InnerText) And j = DataGridView1.CurrentRow.Index Then
                                xn.ParentNode.RemoveChild(xn)
                                ' The file is saved before the loop exits. If no node matches both
                                ' conditions, nothing is removed or saved.
                                _xmlDocument.Save("tradebook.xml")
                                Exit For
                            Else
                                j = j + 1
                            End If
                        Next
                        refreshlist()
                        TableToolStripMenuItem2_Click(Me, e)

                    ElseIf filename = "buylist.xml" Then
                        ' Uses the same match on symbol and position as the tradebook branch, with
                        ' k as the counter.
                        Dim k As Integer = 0
                        _xmlDocument.Load("buylist.xml")
                        Dim xnList2 As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
                        For Each xn As XmlNode In xnList2
                            If Object.Equals(DataGridView1.CurrentRow.Cells(0).Value, xn("symbol").InnerText) And k = DataGridView1.CurrentRow.Index Then
                                xn.ParentNode.RemoveChild(xn)
                                _xmlDocument.Save("buylist.xml")
                                Exit For
                            Else
                                k = k + 1
                            End If
                        Next
                        ' The four parallel buy lists and ListBox2 are rebuilt from the
                        ' already-updated document, which keeps them aligned index by index. If
                        ' buylist was empty beforehand, they are left as they are.
                        If buylist.Count > 0 Then
                            buylist.Clear()
                            buyname.Clear()
                            buydate.Clear()
                            buyprice.Clear()
                            ListBox2.Items.Clear()
                            Dim xnList3 As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
                            For Each xn3 As XmlNode In xnList3
                                ListBox2.Items.Add(xn3("symbol").InnerText)
                                buylist.Add(xn3("symbol").InnerText)
                                buyname.Add(xn3("name").InnerText)
                                buydate.Add(xn3("date").InnerText)
                                buyprice.Add(xn3("price").InnerText)
                            Next
                        End If
                        TableToolStripMenuItem3_Click(Me, e)
                    End If
                End If
            Else
                ' No stored entry matched the selected cell. Menu item 1 is disabled again, so the
                ' delete option stays off until a row header is clicked.
                MsgBox("Please select a stock to remove from " & filestring, MsgBoxStyle.OkOnly + MsgBoxStyle.Information)
                ContextMenuStrip2.Items.Item(1).Enabled = False
                DataGridView1.Enabled = True
                Exit Sub
            End If
        Catch ex As Exception
            ' Any exception lands here, such as a file that fails to load or a node with no symbol
            ' child, whose InnerText access throws. Item 0 of ContextMenuStrip1 is disabled and
            ' the progress bar is hidden.
            MsgBox("Error! The data is likely corrupted", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical)
            ContextMenuStrip1.Items.Item(0).Enabled = False
            ToolStripProgressBar2.Value = 100
            ToolStripProgressBar2.Visible = False
        End Try
    End Sub


End Class
