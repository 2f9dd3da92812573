' Handles edits, chart requests and header clicks on the grid of this form. The shared filename
' field names the XML file the grid shows, and it decides which columns are checked, which XML
' fields are written and which table or graph handler runs. An edited row has its characters
' checked first. Then its buy date (and for the tradebook its sell date) is rebuilt as
' year-month-day and tested with IsDate. A failure shows a message, runs the table handler for the
' file again and stops; a valid row is written into the matching XML node and saved, and then the
' table handler runs.
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Math
Imports System.DirectoryServices
Imports System.Management
Imports System.Security.Permissions
Imports Microsoft.Win32
Imports Newtonsoft.Json

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Compared against "portfolio.xml", "watchlist.xml", "tradebook.xml" and "buylist.xml" to
    ''' choose column ranges, XML fields and which handlers to call.
    ''' </summary>
    Dim filename As String

    ''' <summary>
    ''' Any exception lands in the single Catch and shows the corruption message. This includes a
    ''' date with fewer than two slashes or a matched node lacking an expected child element.
    ''' </summary>
    Private Sub DataGridView1_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellValueChanged
        Dim colend As Object
        Dim colindex As Integer = 2
        Try
            ' Only edits in columns after the first are checked and saved, so editing column 0
            ' does nothing here.
            If DataGridView1.CurrentCellAddress.X > 0 Then
                ' Flags any character other than a digit, '/' or '.'; a successful match means the
                ' cell is invalid. Matching starts at index 0, so every character is checked.
                Dim reg As New Regex("[^/\.0-9]")
                If filename = "portfolio.xml" Then colend = 5 'portfolio
                If filename = "watchlist.xml" Then colend = 5 'watchlist
                If filename = "tradebook.xml" Then colend = 8 'tradebook
                ' Checks columns 2 up to colend - 1: columns 2-4 for the portfolio and
                ' watchlist, columns 2-7 for the tradebook.
                While colindex < colend
                    Dim match As Match
                    ' A cell holding "N/A" is instead matched from index 1 of the one-character
                    ' string "0". That leaves nothing to scan, so the match fails and "N/A" is
                    ' accepted.
                    If DataGridView1.CurrentRow.Cells(colindex).Value <> "N/A" Then
                        match = reg.Match(CStr(DataGridView1.CurrentRow.Cells(colindex).Value))
                    Else
                        match = reg.Match("0", 1)
                    End If
                    If match.Success = True Then
                        MsgBox("The input value is not valid. The date must be in MM/dd/yyyy format, price should be a decimal number and quantity should be an integer.")
                        ' On a bad character the table handler for the open file runs again and
                        ' the current cell is deselected before leaving, so nothing is written to
                        ' the XML.
                        If filename = "tradebook.xml" Then TableToolStripMenuItem2_Click(Me, e)
                        If filename = "portfolio.xml" Then TableToolStripMenuItem_Click(Me, e)
                        If filename = "watchlist.xml" Then TableToolStripMenuItem1_Click(Me, e)
                        DataGridView1.CurrentCell.Selected = False
                        Exit Sub
                    End If
                    colindex = colindex + 1
                End While

                ' Example: "03/15/2024" splits into "03", "15" and "2024" and becomes "2024-03-15"
                ' for IsDate. Text without two slashes, such as "2024", yields fewer than three
                ' parts, so dateparts(2) throws and the Catch reports corruption.
                Dim dateparts As String() = DataGridView1.CurrentRow.Cells(2).Value.Split("/")
                Dim given_date As String = dateparts(2) + "-" + dateparts(0) + "-" + dateparts(1)

                If Not IsDate(given_date) Then

                    MsgBox("The date should be in MM/dd/yyyy format")
                    If filename = "tradebook.xml" Then TableToolStripMenuItem2_Click(Me, e)
                    If filename = "portfolio.xml" Then TableToolStripMenuItem_Click(Me, e)
                    If filename = "watchlist.xml" Then TableToolStripMenuItem1_Click(Me, e)
                    Exit Sub

                Else

                    ' In the tradebook, column 5 holds the sell date and goes through the same
                    ' character check, reassembly and IsDate test as column 2.
                    If filename = "tradebook.xml" Then
                        Dim match As Match = reg.Match(CStr(DataGridView1.CurrentRow.Cells(5).Value), 1)
                        If match.Success = True Then
                            MsgBox("The input value is not valid. The date must be in MM/dd/yyyy format.")
                            TableToolStripMenuItem2_Click(Me, e)
                            Exit Sub
                        End If
                        Dim selldateparts As String() = DataGridView1.CurrentRow.Cells(5).Value.Split("/")
                        Dim sell_date As String = selldateparts(2) + "-" + selldateparts(0) + "-" + selldateparts(1)

                        If Not IsDate(sell_date) Then
                            MsgBox("The date should be in MM/dd/yyyy format")
                            TableToolStripMenuItem2_Click(Me, e)
                            Exit Sub
                        End If
                    End If

                End If
                If filename = "portfolio.xml" Then
                    ' The file is loaded from disk again before the change, so the save writes its
                    ' current contents plus this row's values. Nodes come from the tag name
                    ' database(numbase). The first node whose symbol child equals column 0 gets
                    ' columns 2 to 4 as date, price and quantity, and Exit For stops after that
                    ' one save.
                    _xmlDocument.Load("portfolio.xml")
                    Dim nodes As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
                    For Each node As XmlNode In nodes
                        If Equals(DataGridView1.CurrentRow.Cells(0).Value, node.Item("symbol").InnerText) Then
                            node.Item("date").InnerText = DataGridView1.CurrentRow.Cells(2).Value
                            node.Item("price").InnerText = DataGridView1.CurrentRow.Cells(3).Value
                            node.Item("quantity").InnerText = DataGridView1.CurrentRow.Cells(4).Value

                            _xmlDocument.Save("portfolio.xml")
                            Exit For
                        End If
                    Next
                End If

                If filename = "watchlist.xml" Then
                    _xmlDocument.Load("watchlist.xml")
                    ' Same lookup as for the portfolio, but only columns 2 and 3 are written, as
                    ' date and price.
                    Dim nodes As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
                    For Each node As XmlNode In nodes
                        If Equals(DataGridView1.CurrentRow.Cells(0).Value, node.Item("symbol").InnerText) Then
                            node.Item("date").InnerText = DataGridView1.CurrentRow.Cells(2).Value
                            node.Item("price").InnerText = DataGridView1.CurrentRow.Cells(3).Value

                            _xmlDocument.Save("watchlist.xml")
                            Exit For
                        End If
                    Next
                End If

                If filename = "tradebook.xml" Then
                    ' nodecount is the node's position in the list. A tradebook row matches only
                    ' when the symbol agrees and its grid row index equals that position, which
                    ' tells apart several trades of one symbol. This relies on grid rows following
                    ' document order. Example: row 1 matches only the node at 0-based position 1.
                    Dim nodecount As Integer = 0
                    _xmlDocument.Load("tradebook.xml")
                    Dim nodes As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
                    For Each node As XmlNode In nodes
                        If Equals(DataGridView1.CurrentRow.Cells(0).Value, node.Item("symbol").InnerText) And nodecount = DataGridView1.CurrentRow.Index Then
                            node.Item("buydate").InnerText = DataGridView1.CurrentRow.Cells(2).Value
                            node.Item("buyprice").InnerText = DataGridView1.CurrentRow.Cells(3).Value
                            node.Item("buyquantity").InnerText = DataGridView1.CurrentRow.Cells(4).Value
                            node.Item("selldate").InnerText = DataGridView1.CurrentRow.Cells(5).Value
                            node.Item("sellprice").InnerText = DataGridView1.CurrentRow.Cells(6).Value
                            node.Item("sellquantity").InnerText = DataGridView1.CurrentRow.Cells(7).Value
                            _xmlDocument.Save("tradebook.xml")
                            Exit For
                        End If
                        nodecount = nodecount + 1
                    Next
                End If
                ' After a successful save the table handler for the open file runs again and the
                ' current cell is deselected.
                If filename = "tradebook.xml" Then TableToolStripMenuItem2_Click(Me, e)
                If filename = "portfolio.xml" Then TableToolStripMenuItem_Click(Me, e)
                If filename = "watchlist.xml" Then TableToolStripMenuItem1_Click(Me, e)
                DataGridView1.CurrentCell.Selected = False
            End If
        Catch ex As Exception
            MsgBox("Error! The data is likely corrupted", MsgBoxStyle.Critical)
        End Try

    End Sub

    Private Sub ShowGraphToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ShowGraphToolStripMenuItem.Click
        Try
            ' The grid stays disabled while a chart is built. It is re-enabled at the end and also
            ' in the Catch, so a failed chart does not leave it disabled.
            DataGridView1.Enabled = False
            ' With the current cell in column 0, and either below the first row or selected, a
            ' chart is made from that cell and column 1 of its row. Otherwise the graph handler
            ' for the open file runs, and no chart is made when filename matches none of the four
            ' names.
            If DataGridView1.CurrentCellAddress.X = 0 AndAlso (DataGridView1.CurrentCellAddress.Y > 0 Or DataGridView1.CurrentCell.Selected) Then
                createcharts(DataGridView1.CurrentCell.Value, DataGridView1.CurrentRow.Cells(1).Value)
            Else

                If filename = "tradebook.xml" Then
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
            End If

            DataGridView1.Enabled = True
        Catch ex As Exception
            DataGridView1.Enabled = True
            MsgBox("Error! The graph could not be created", MsgBoxStyle.Critical)
        End Try

    End Sub

    ''' <summary>
    ''' A row-header click enables item 1 of ContextMenuStrip2 and then calls the tradebook delete
    ''' handler directly.
    ''' </summary>
    Private Sub DataGridView1_RowHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridView1.RowHeaderMouseClick
        ContextMenuStrip2.Items(1).Enabled = True
        DeleteFromTradebookToolStripMenuItem_Click(Me, e)
    End Sub

    Private Sub DataGridView1_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridView1.CellMouseClick
        ' ColumnIndex and RowIndex are both -1 only for the top-left header cell, and a click
        ' there runs the open-in-Excel handler.
        If e.ColumnIndex = -1 And e.RowIndex = -1 Then
            OpenInExcelToolStripMenuItem_Click(Me, e)
        End If
        ' Every cell click disables item 1 of ContextMenuStrip2, whatever else it does.
        ContextMenuStrip2.Items(1).Enabled = False
    End Sub
End Class
