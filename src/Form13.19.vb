' Handles the shared data grid on this form: it decorates rows and the corner header cell, exports
' the grid or chart data to Excel or a comma-separated text file, checks in-place edits and writes
' them back into an XML file. Form-level state ties the handlers together. The filename field
' decides which XML file, which columns are checked and which refresh handler runs after an edit.
' The tabletop and charttop flags decide what the export button writes. Each edit follows a fixed
' order: validate the cells, rewrite the matching XML node, save the file, then call the refresh
' handler.
Imports XYChartNet
Imports System.Xml
Imports System.IO
Imports System.Text.RegularExpressions
Imports Newtonsoft.Json
Imports System.Math

Partial Public Class Form13
    Inherits System.Windows.Forms.Form

    Private Sub DataGridView1_RowPostPaint(sender As Object, e As System.Windows.Forms.DataGridViewRowPostPaintEventArgs) Handles DataGridView1.RowPostPaint
        Try
            ' Column 2 holds the date in every table handled below; a row whose value there is
            ' exactly a single space gets no icon in its header.
            Dim check As String = DataGridView1.Rows(e.RowIndex).Cells(2).Value
            If check <> " " Then
                ' The icon sits a sixth of the way into the row header and is centred vertically
                ' by assuming a 16-pixel icon height, e.g. a 22-pixel row puts it 3 pixels below
                ' the row top.
                e.Graphics.DrawIcon(My.Resources.row, e.RowBounds.X + DataGridView1.RowHeadersWidth / 6, e.RowBounds.Y + (DataGridView1.Rows(e.RowIndex).Height - 16) / 2)

            End If
            ' Any error while painting, such as a missing resource, is swallowed so painting never
            ' stops the grid.
            DataGridView1.RowHeadersDefaultCellStyle.Padding = New Padding(3)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub DataGridView1_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs) Handles DataGridView1.CellPainting
        Try
            ' Column and row both -1 is the top-left corner cell; setting Handled suppresses the
            ' default painting so only the background and the 16x16 image appear.
            If e.ColumnIndex = -1 And e.RowIndex = -1 Then
                e.Handled = True

                e.PaintBackground(e.CellBounds, True)
                e.Graphics.DrawImage(My.Resources.msexcel, New Rectangle(e.CellBounds.Left + 4, e.CellBounds.Top + 2, 16, 16))
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub DataGridView1_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridView1.CellMouseClick
        ' A click on the same corner cell that shows the image starts the export.
        If e.ColumnIndex = -1 And e.RowIndex = -1 Then
            OpenInExcel()
        Else
            Return
        End If
    End Sub
    ''' <summary>
    ''' Tries Excel through late-bound COM first and falls back to a comma-separated text file
    ''' opened with its associated program. The grid is disabled during the export and re-enabled on
    ''' every exit path.
    ''' </summary>
    Function OpenInExcel()
        Try
            If DataGridView1.Rows.Count > 0 Then
                DataGridView1.Enabled = False
                Try
                    'creating  a new Excel instance

                    'creating a new instance for the application
                    Dim xL As Object = CreateObject("Excel.Application")
                    xL.Visible = True

                    'adding workbooks 
                    Dim xB As Object = xL.Workbooks.Add()

                    'adding data to the first sheet
                    Dim xS As Object = xB.ActiveSheet

                    'setting up the column 
                    For j As Integer = 0 To DataGridView1.Columns.Count - 1
                        ' Excel indexes cells from 1, so headers go in row 1 and grid cell (column
                        ' j, row k) lands at Excel (k+2, j+1); grid cell (0,0) becomes Excel cell
                        ' (2,1).
                        xS.Cells(1, j + 1).Value = DataGridView1.Columns(j).HeaderText
                        xS.Cells(1, j + 1).font.bold = True
                    Next

                    'setting up the data to be displayed in the gridview
                    For k As Integer = 0 To DataGridView1.Rows.Count - 1
                        For j As Integer = 0 To DataGridView1.Columns.Count - 1
                            Try
                                ' A Nothing cell value makes ToString throw, so the catch writes
                                ' an empty string instead.
                                xS.Cells(k + 2, j + 1).value = DataGridView1(j, k).Value.ToString()
                            Catch ex As Exception
                                xS.Cells(k + 2, j + 1).value = ""
                                'in case the cell has empty value
                            End Try
                        Next
                    Next
                    DataGridView1.Enabled = True
                    xS.Columns.AutoFit()
                    ' Clearing the references drops this code's hold on the COM objects; the
                    ' visible Excel window stays open for the user.
                    xS = Nothing
                    xB = Nothing
                    xL = Nothing
                Catch ex As Exception
                    MsgBox("Unable to open Microsoft Excel. Please check if it is installed and configured correctly. It will be opened in Notepad instead.", 48)
                    ' A relative path, so the file is written to the process's current directory.
                    Dim wpath As String = "export.txt"
                    Dim i, j As Integer
                    Dim tab As String = ""
                    Dim data As String
                    If Not File.Exists(wpath) Then
                        ' Both branches open the file for writing and truncate it, so any previous
                        ' export is emptied before the header is appended below.
                        Using sw As StreamWriter = File.CreateText(wpath)
                            For j = 0 To DataGridView1.Columns.Count - 1
                                tab = tab & DataGridView1.Columns(j).HeaderText & ","
                            Next
                        End Using
                    Else
                        Using sw As New StreamWriter(wpath)
                            For j = 0 To DataGridView1.Columns.Count - 1
                                tab = tab & DataGridView1.Columns(j).HeaderText & ","
                            Next
                        End Using
                    End If
                    ' Removes the trailing comma, e.g. "Name,Date," becomes "Name,Date".
                    tab = tab.Remove(tab.Length - 1, 1)
                    Using sw As StreamWriter = File.AppendText(wpath)
                        sw.WriteLine(tab)
                    End Using
                    data = ""
                    For i = 0 To DataGridView1.Rows.Count - 1
                        For j = 0 To DataGridView1.Columns.Count - 1
                            ' Cells whose text is exactly one space are skipped, so such a row has
                            ' fewer fields than the header.
                            If Convert.ToString(DataGridView1(j, i).Value) <> " " Then
                                data = data & Convert.ToString(DataGridView1(j, i).Value) & ","
                            End If
                        Next
                        ' Drops the row's last comma before the line break is added.
                        data = data.Remove(data.Length - 1, 1)
                        data = data + vbCrLf
                    Next
                    Using sw As StreamWriter = File.AppendText(wpath)
                        sw.WriteLine(data)
                    End Using
                    If File.Exists(wpath) Then
                        Process.Start(wpath)
                    End If
                End Try
            Else
                ' Style 64 shows an information icon; 48 elsewhere shows an exclamation icon.
                MsgBox("No records to export", 64)
            End If
            DataGridView1.Enabled = True
        Catch ex As Exception
            MsgBox("Unable to export data to excel or notepad.", 48)
            DataGridView1.Enabled = True
        End Try
    End Function


    Private Sub ToolStripButton8_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButton8.Click
        Try
            ' The flags record which view is in front; when neither is 1 nothing is exported.
            If tabletop = 1 Then
                OpenInExcel()


            ElseIf charttop = 1 Then
                Dim wpath As String = "export.txt"
                ' As in the fallback export, either writer leaves the file holding just this
                ' header line, and the elements of chartdata are then appended one per line.
                If Not File.Exists(wpath) Then
                    Using sw As StreamWriter = File.CreateText(wpath)
                        sw.WriteLine("Name,Traded days,Total change")
                    End Using
                Else
                    Using sw As New StreamWriter(wpath)
                        sw.WriteLine("Name,Traded days,Total change")
                    End Using
                End If
                Using sw As StreamWriter = File.AppendText(wpath)
                    For Each element In chartdata
                        sw.WriteLine(element)
                    Next
                End Using
                If File.Exists(wpath) Then
                    ' Opens export.txt with whatever program the system associates with .txt
                    ' files.
                    Process.Start(wpath)

                End If

            End If

        Catch ex As Exception
            MsgBox("Unable to export chart data to notepad.", 48)
        End Try
    End Sub

    Private Sub ToolStripButton9_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButton9.Click
        Try
            ' Sends the grid, browser and chart panel behind the other controls and clears both
            ' flags, so the export button does nothing until a view sets a flag again.
            DataGridView1.SendToBack()
            WebBrowser3.SendToBack()
            Panel13.SendToBack()
            tabletop = 0
            charttop = 0
            ListBox1.SelectedIndex = 0
        Catch ex As Exception

        End Try
    End Sub

    Private Sub DataGridView1_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellValueChanged
        ' Columns are checked from index 2 (the date) up to but not including col. portfolio
        ' checks 2 to 4, tradebook checks 2 to 7, and watchlist and buylist check 2 to 4 as well.
        Dim tcol = 2
        Dim col
        Try
            ' Edits in column 0 are ignored, so the symbol used to find the XML node below is
            ' never changed through this path.
            If DataGridView1.CurrentCellAddress.X > 0 Then
                Dim ms As Match
                ' Matches any character other than a digit, '.' or '/'. A match means the value is
                ' rejected. Every character of the value is tested, starting with the first.
                Dim r As New Regex("[^/\.0-9]")
                If filename = "portfolio.xml" Then
                    col = 5
                End If
                If filename = "watchlist.xml" Then
                    col = 5
                End If
                If filename = "tradebook.xml" Then
                    col = 8
                End If
                If filename = "buylist.xml" Then
                    col = 5
                End If
                While tcol < col
                    ' "N/A" is accepted by testing the digit "0" in its place, which always
                    ' passes.
                    If DataGridView1.CurrentRow.Cells(tcol).Value <> "N/A" Then
                        ms = r.Match(DataGridView1.CurrentRow.Cells(tcol).Value)

                    Else
                        ms = r.Match("0")
                    End If
                    If ms.Success Then
                        MsgBox("The input value is not valid. The date must be in MM/dd/yyyy format, price should be a decimal number and quantity should be an integer.", 48)
                        If filename = "tradebook.xml" Then
                            tradebook_table()
                        End If

                        DataGridView1.CurrentCell.Selected = False
                        Return
                    End If
                    tcol = tcol + 1
                End While

                ' The character check alone lets through values like "1//2", so the date is
                ' reordered from month/day/year to year-month-day and tested with IsDate. A value
                ' with fewer than three parts throws and is reported by the outer catch.
                Dim arr As String() = DataGridView1.CurrentRow.Cells(2).Value.Split("/")
                Dim arr1 As String = arr(2) + "-" + arr(0) + "-" + arr(1)
                If Not IsDate(arr1) Then

                    MsgBox("The date should be in MM/dd/yyyy format", 48)
                    If filename = "tradebook.xml" Then
                        tradebook_table()
                    End If

                    Return
                End If
                If filename = "tradebook.xml" Then
                    ' The start index of 1 means the first character of the sell date is not
                    ' tested, unlike the loop above.
                    Dim ms1 = r.Match(DataGridView1.CurrentRow.Cells(5).Value, 1)
                    If ms1.Success Then
                        MsgBox("The input value is not valid. The date must be in MM/dd/yyyy format.", 48)
                        tradebook_table()
                        Return
                    Else
                        Dim arr2 As String() = DataGridView1.CurrentRow.Cells(5).Value.Split("/")
                        Dim arr3 As String = arr2(2) + "-" + arr2(0) + "-" + arr2(1)
                        If Not IsDate(arr3) Then
                            MsgBox("The date should be in MM/dd/yyyy format", 64)
                            tradebook_table()
                            Return

                        End If
                    End If
                End If
                If filename = "portfolio.xml" Then
                    _xmlDocument.Load("portfolio.xml")
                    ' Nodes are the elements named database(numbase); the first one whose symbol
                    ' equals column 0 is updated, the file is saved and the loop stops, so later
                    ' nodes with the same symbol are untouched.
                    For Each book As XmlNode In _xmlDocument.GetElementsByTagName(database(numbase))
                        If Object.Equals(DataGridView1.CurrentRow.Cells(0).Value, book("symbol").InnerText) Then
                            book("date").InnerText = DataGridView1.CurrentRow.Cells(2).Value
                            book("price").InnerText = DataGridView1.CurrentRow.Cells(3).Value
                            book("quantity").InnerText = DataGridView1.CurrentRow.Cells(4).Value
                            ' Grid values are written as they appear, in the order date, price and
                            ' quantity taken from columns 2, 3 and 4.
                            _xmlDocument.Save("portfolio.xml")
                            Exit For
                        End If
                    Next

                End If
                If filename = "watchlist.xml" Then
                    _xmlDocument.Load("watchlist.xml")

                    For Each book1 As XmlNode In _xmlDocument.GetElementsByTagName(database(numbase))
                        If Object.Equals(DataGridView1.CurrentRow.Cells(0).Value, book1("symbol").InnerText) Then
                            book1("date").InnerText = DataGridView1.CurrentRow.Cells(2).Value
                            book1("price").InnerText = DataGridView1.CurrentRow.Cells(3).Value
                            _xmlDocument.Save("watchlist.xml")
                            Exit For
                        End If
                    Next
                End If
                If filename = "tradebook.xml" Then
                    Dim tn = 0
                    _xmlDocument.Load("tradebook.xml")
                    For Each book2 As XmlNode In _xmlDocument.GetElementsByTagName(database(numbase))
                        ' A symbol can appear in several trades, so the node must also sit at the
                        ' same position as the grid row. tn counts the nodes already passed, e.g.
                        ' row 2 matches the third node only if its symbol agrees.
                        If Object.Equals(DataGridView1.CurrentRow.Cells(0).Value, book2("symbol").InnerText) And tn = DataGridView1.CurrentRow.Index Then
                            book2("buydate").InnerText = DataGridView1.CurrentRow.Cells(2).Value
                            book2("buyprice").InnerText = DataGridView1.CurrentRow.Cells(3).Value
                            book2("buyquantity").InnerText = DataGridView1.CurrentRow.Cells(4).Value
                            book2("selldate").InnerText = DataGridView1.CurrentRow.Cells(5).Value
                            book2("sellprice").InnerText = DataGridView1.CurrentRow.Cells(6).Value
                            book2("sellquantity").InnerText = DataGridView1.CurrentRow.Cells(7).Value
                            _xmlDocument.Save("tradebook.xml")
                            Exit For
                        End If
                        tn = tn + 1
                    Next
                End If
                If filename = "buylist.xml" Then
                    _xmlDocument.Load("buylist.xml")
                    For Each bbook As XmlNode In _xmlDocument.GetElementsByTagName(database(numbase))
                        If Object.Equals(DataGridView1.CurrentRow.Cells(0).Value, bbook("symbol").InnerText) Then
                            bbook("date").InnerText = DataGridView1.CurrentRow.Cells(2).Value
                            bbook("price").InnerText = DataGridView1.CurrentRow.Cells(3).Value
                            _xmlDocument.Save("buylist.xml")
                            Exit For
                        End If
                    Next
                End If

                ' Each file gets its own refresh step after the save. The tradebook calls
                ' tradebook_table; the other files call the handler of their toolbar button.
                If filename = "tradebook.xml" Then
                    tradebook_table()
                End If
                If filename = "portfolio.xml" Then
                    ToolStripButton27_Click(Me, e)
                End If
                If filename = "watchlist.xml" Then
                    ToolStripButton31_Click(Me, e)
                End If
                If filename = "buylist.xml" Then
                    ToolStripButton43_Click(Me, e)
                End If
                DataGridView1.CurrentCell.Selected = False
            End If
        Catch ex As Exception
            ' Style 16 shows a critical icon. Missing XML elements, bad date parts and Nothing
            ' cells all end here.
            MsgBox("Error! The data is likely corrupted", 16)

        End Try
    End Sub

    Private Sub DataGridView1_RowHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridView1.RowHeaderMouseClick
        Try
            ' For the watchlist a header click does not delete. It records the row's symbol and
            ' name in currentsymbol and currentname, then runs the button-30 handler.
            If filename = "watchlist.xml" Then
                currentsymbol = DataGridView1.CurrentRow.Cells(0).Value
                currentname = DataGridView1.CurrentRow.Cells(1).Value
                ToolStripButton30_Click(Me, e)
                Return
            End If
            ' Every other file goes through DeleteFromTable. Only the buylist then calls its
            ' refresh handler from here.
            DeleteFromTable()
            If filename = "buylist.xml" Then
                ToolStripButton43_Click(Me, e)
            End If

        Catch ex As Exception

        End Try
    End Sub

End Class
