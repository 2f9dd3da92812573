' Removes the stock selected in DataGridView1 from whichever XML list `filename` names, with a
' separate path for the watchlist, portfolio, tradebook and buy list. Watchlist removal is handed
' to the watchlist delete handler. Portfolio removal asks for a sell date, price and quantity,
' prefilled from ichart's latest one-month quote, appends a combined buy and sell record to
' tradebook.xml, then removes or shrinks the portfolio entry. Tradebook and buy-list removal
' delete the entry at the selected row's position. All paths share `_xmlDocument`, reloading it
' from the relevant file before each read or write, and most finish by redrawing the table through
' the matching menu handler.
Imports System.Xml
Imports System.Text.RegularExpressions


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Any exception inside the Try, such as a missing child element or a sell input with fewer
    ''' than three comma-separated parts, ends in the single Catch at the bottom.
    ''' </summary>
    Private Sub DeleteFromTradebookToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DeleteFromTradebookToolStripMenuItem.Click
        Dim purchasename As String
        Dim purchasedate As String
        Dim purchaseprice As String
        Dim purchasequantity As String
        Dim delete As Integer = 0
        Dim respcode As Integer
        Dim count1 As Integer = 0
        Dim found As Integer = 0
        Dim sellinput As String
        Dim str As String
        Dim i1 As Integer = 100
        Try
            Dim dbase As String = filename
            ' `dbase` is only used in messages; for example "portfolio.xml" becomes "portfolio".
            dbase = dbase.Replace(".xml", "")
            _xmlDocument.Load(filename)
            ' `database(numbase)` is the element name of one entry, so `nodelist` holds every
            ' entry of the open file.
            Dim nodelist As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
            Dim listcount As Integer
            ' found becomes 1 only when the selected row's symbol is present in the open file.
            ' Otherwise the user is asked to select a stock.
            For Each node As XmlNode In nodelist

                ' `Equals(Object, Object)` compares the cell value with the node text, so a match
                ' needs the cell to hold an equal string.
                If Equals(DataGridView1.CurrentRow.Cells(0).Value, node.Item("symbol").InnerText) = True Then
                    found = 1
                    Exit For
                End If
            Next
            ' The count taken before any deletion lets the watchlist path tell afterwards whether
            ' an entry actually went away.
            listcount = nodelist.Count
            If found = 1 Then
                If filename = "watchlist.xml" Then
                    currentsymbol = DataGridView1.CurrentRow.Cells(0).Value
                    currentname = DataGridView1.CurrentRow.Cells(1).Value
                    ' The selected symbol and name are passed through `currentsymbol` and
                    ' `currentname` for the watchlist handler to use.
                    DeleteFromWatchlistToolStripMenuItem_Click(Me, e)

                    _xmlDocument.Load("watchlist.xml")
                    Dim nodelist1 As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
                    ' The table is redrawn only when the reloaded file has fewer entries than
                    ' before, for example 5 before and 4 after.
                    If nodelist1.Count < listcount Then
                        TableToolStripMenuItem1_Click(Me, e)
                    End If
                    Exit Sub
                Else
                    ' Yes falls through to the file-specific branches below; No and Cancel both
                    ' restore the grid and leave.
                    Dim result = MsgBox("Do you want to delete stock " & DataGridView1.CurrentRow.Cells(0).Value & " from your " & dbase & "?", vbYesNoCancel + vbQuestion)
                    If result = vbNo Then
                        DataGridView1.Enabled = True
                        Exit Sub
                    ElseIf result = vbCancel Then
                        DataGridView1.Enabled = True
                        Exit Sub

                    End If
                End If
                If filename = "portfolio.xml" Then
                    Dim symbol As String = DataGridView1.CurrentRow.Cells(0).Value
                    _xmlDocument.Load("portfolio.xml")
                    Dim nodelist1 As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
                    ' Copies the held purchase details of the first entry whose symbol matches,
                    ' for prefilling the input and building the tradebook record.
                    For Each node1 As XmlNode In nodelist
                        If String.Equals(symbol, node1.Item("symbol").InnerText) = True Then
                            purchasename = node1.Item("name").InnerText
                            purchasedate = node1.Item("date").InnerText
                            purchaseprice = node1.Item("price").InnerText
                            purchasequantity = node1.Item("quantity").InnerText
                            Exit For
                        End If
                    Next
                    ToolStripStatusLabel2.Text = ""
                    ToolStripProgressBar2.Minimum = 0
                    ToolStripProgressBar2.Maximum = 100
                    ToolStripProgressBar2.Value = 0
                    ToolStripProgressBar2.Visible = True
                    ToolStripProgressBar2.Value = 10
                    ' The symbol goes into a quote request, so `&` is encoded as `%26` before
                    ' `ichart.Onemonth` is called.
                    symbol = symbol.Replace("&", "%26")
                    respcode = ichart.Onemonth(symbol)
                    ' A 200 result is taken to mean the quote lists were filled; any other code
                    ' ends with the failure message in the Else below.
                    If respcode = 200 Then
                        Dim date1 As Date
                        Dim date2 As String
                        ' Index `countlist(0) - 1` is the last entry, so the default sell date and
                        ' price are the most recent close.
                        date1 = ichart.datelst(ichart.countlist(0) - 1)
                        Dim lastprice = ichart.closelst(ichart.countlist(0) - 1)
                        ' Month and day are not zero-padded, which the later checks accept because
                        ' they split on `/` and hand the parts to `IsDate`.
                        date2 = date1.Month & "/" & date1.Day & "/" & date1.Year
                        ToolStripProgressBar2.Value = 50
                        ' The default text has the form "date,price,quantity", with the whole held
                        ' quantity proposed for sale.
                        sellinput = InputBox("Please enter the selling date in MM/dd/yyyy format, selling price and stock quantity separated by commas", "Delete from portfolio", date2 & "," & lastprice & "," & purchasequantity)

                        ' `InputBox` returns an empty string when cancelled, so cancelling and
                        ' clearing the box are treated the same.
                        If sellinput = "" Then
                            ContextMenuStrip2.Items(1).Enabled = False
                            ToolStripProgressBar2.Value = 100
                            ToolStripProgressBar2.Visible = False
                            DataGridView1.Enabled = True
                            Exit Sub
                        End If
                        ' Any character other than digits, `/`, `,` or `.` rejects the input, so
                        ' letters, spaces and minus signs never reach the parsing below.
                        Dim regexcheck1 As New Regex("[^/,\.0-9]")
                        Dim match = regexcheck1.Match(sellinput)
                        If match.Success = True Then
                            MsgBox("Invalid input. The date must be in MM/dd/yyyy format, price should be a decimal number and quantity should be an integer.")
                            ToolStripProgressBar2.Value = 100
                            ToolStripProgressBar2.Visible = False
                            DataGridView1.Enabled = True
                            Exit Sub
                        End If
                        Dim values As String() = {}
                        ' Parts are taken by position: 0 is the date, 1 the price and 2 the
                        ' quantity; extra parts are ignored.
                        values = sellinput.Split(New Char() {","c})
                        ' A slash typed in the price or quantity is dropped, so "12/5" becomes
                        ' "125".
                        values(1) = System.Text.RegularExpressions.Regex.Replace(values(1), "/", "")
                        values(2) = System.Text.RegularExpressions.Regex.Replace(values(2), "/", "")
                        Dim strDate As String() = {}
                        Dim strFormattedDate As String
                        strDate = values(0).Split(New Char() {"/"c})
                        ' The date is reordered from month/day/year into year-month-day before the
                        ' `IsDate` check; fewer than three date parts throws and ends in the
                        ' Catch.
                        strFormattedDate = strDate(2) & "-" & strDate(0) & "-" & strDate(1)

                        If IsDate(strFormattedDate) = False Then
                            MsgBox("The entered date is not valid. It should be in MM/dd/yyyy format")
                            ToolStripProgressBar2.Value = 100
                            ToolStripProgressBar2.Visible = False
                            DataGridView1.Enabled = True
                            Exit Sub
                        End If
                        If IsNumeric(values(2)) = False Then
                            MsgBox("Invalid input. The quantity should be an integer.")
                            ToolStripProgressBar2.Value = 100
                            ToolStripProgressBar2.Visible = False
                            DataGridView1.Enabled = True
                            Exit Sub
                        End If
                        ' `Val` compares numerically: with 100 held, 150 is rejected and 40 is
                        ' accepted.
                        If Val(values(2)) > Val(purchasequantity) Then
                            MsgBox("The quantity cannot be larger than the held quantity of " & purchasequantity & ".")
                            ToolStripProgressBar2.Value = 100
                            ToolStripProgressBar2.Visible = False
                            DataGridView1.Enabled = True
                            Exit Sub
                        End If
                        ' `str` is parsed as markup when assigned to `InnerXml`, so a raw `&` in
                        ' the symbol or name would make that assignment throw.
                        symbol = symbol.Replace("&", "&amp;")
                        purchasename = purchasename.Replace("&", "&amp;")
                        ' The tradebook record keeps the original purchase fields under buy names
                        ' next to the new sell fields, so one trade is stored as one entry.
                        str = "<" & database(numbase) & ">" & ControlChars.NewLine & ControlChars.Tab & "<symbol>" & symbol & "</symbol>" & ControlChars.NewLine & ControlChars.Tab & "<name>" & purchasename & "</name>" & ControlChars.NewLine & ControlChars.Tab & "<buydate>" & purchasedate & "</buydate>" & ControlChars.NewLine & ControlChars.Tab & "<buyprice>" & purchaseprice & "</buyprice>" & ControlChars.NewLine & ControlChars.Tab & "<buyquantity>" & purchasequantity & "</buyquantity>" & ControlChars.NewLine & "<selldate>" & values(0) & "</selldate>" & ControlChars.NewLine & ControlChars.Tab & "<sellprice>" & values(1) & "</sellprice>" & ControlChars.NewLine & ControlChars.Tab & "<sellquantity>" & values(2) & "</sellquantity>" & ControlChars.NewLine & "  </" & database(numbase) & ">"
                        _xmlDocument.Load("tradebook.xml")
                        Dim xfrag As XmlDocumentFragment = _xmlDocument.CreateDocumentFragment
                        xfrag.InnerXml = str
                        Dim root As XmlNode = _xmlDocument.DocumentElement
                        ' The fragment is appended as the last child of the tradebook root, so new
                        ' trades go to the end of the file.
                        root.AppendChild(xfrag)
                        _xmlDocument.Save("tradebook.xml")
                        ToolStripProgressBar2.Value = 100
                        ' The test compares strings, so only a quantity typed exactly as the
                        ' stored one counts as selling the whole holding.
                        If values(2) = purchasequantity Then
                            ' The portfolio symbol and name lists and ListBox5 are cleared before
                            ' the entry is removed, and refreshlist is called afterwards.
                            portsymbol.Clear()
                            portname.Clear()
                            ListBox5.Items.Clear()
                            symbol = symbol.Replace("&amp;", "&")
                            _xmlDocument.Load("portfolio.xml")
                            Dim nodelist2 As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
                            For Each node2 As XmlNode In nodelist2
                                If String.Equals(symbol, node2.Item("symbol").InnerText) = True Then
                                    node2.ParentNode.RemoveChild(node2)
                                    _xmlDocument.Save("portfolio.xml")
                                    Exit For
                                End If
                            Next
                            refreshlist()
                            MsgBox("The stock " + symbol + " removed from your portfolio and updated in your tradebook")


                        Else
                            _xmlDocument.Load("portfolio.xml")
                            Dim nodelist2 As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
                            For Each node2 As XmlNode In nodelist2
                                If String.Equals(currentsymbol, node2.Item("symbol").InnerText) = True Then
                                    ' The string operands are converted implicitly, so a held
                                    ' quantity of 100 minus a sold quantity of 40 stores "60".
                                    node2.Item("quantity").InnerText = purchasequantity - values(2)
                                    _xmlDocument.Save("portfolio.xml")
                                    Exit For
                                End If
                            Next
                            refreshlist()
                            MsgBox(values(2) + " stocks of " + symbol + " removed from portfolio and moved to tradebook.", vbInformation)

                        End If
                    Else
                        ContextMenuStrip2.Items(1).Enabled = False
                        MsgBox("Unable to delete this stock. Please try again later")
                        ToolStripProgressBar2.Value = 100
                        ToolStripProgressBar2.Visible = False
                        DataGridView1.Enabled = True
                        Exit Sub
                    End If
                    ' Runs after either successful portfolio branch so the grid shows the updated
                    ' portfolio.
                    TableToolStripMenuItem_Click(Me, e)
                End If
                If filename = "tradebook.xml" Then
                    Dim pridx As Integer = 0
                    _xmlDocument.Load("tradebook.xml")
                    Dim nodelist1 As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
                    For Each node1 As XmlNode In nodelist1
                        ' Tradebook entries can repeat a symbol, so an entry is removed only when
                        ' its position in the file also equals the selected row index; this relies
                        ' on the grid listing entries in file order.
                        If Equals(DataGridView1.CurrentRow.Cells(0).Value, node1.Item("symbol").InnerText) = True And pridx = DataGridView1.CurrentRow.Index Then
                            node1.ParentNode.RemoveChild(node1)
                            _xmlDocument.Save("tradebook.xml")
                            Exit For
                        End If
                        ' `pridx` counts every entry, matched or not, so it tracks the file
                        ' position.
                        pridx += 1

                    Next
                    refreshlist()
                    TableToolStripMenuItem2_Click(Me, e)
                    Exit Sub
                End If
                If filename = "buylist.xml" Then
                    Dim pridx As Integer = 0
                    _xmlDocument.Load("buylist.xml")
                    Dim nodelist1 As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
                    For Each node1 As XmlNode In nodelist1
                        ' Same position check as the tradebook, since the buy list can also hold a
                        ' symbol more than once.
                        If Equals(DataGridView1.CurrentRow.Cells(0).Value, node1.Item("symbol").InnerText) = True And pridx = DataGridView1.CurrentRow.Index Then
                            node1.ParentNode.RemoveChild(node1)
                            _xmlDocument.Save("buylist.xml")
                            Exit For
                        End If
                        pridx += 1

                    Next
                    ' The count checked here is the one taken before this deletion. The in-memory
                    ' lists are rebuilt when it held at least one entry.
                    If buylist.Count > 0 Then
                        buylist.Clear()
                        buyname.Clear()
                        buydate.Clear()
                        buyprice.Clear()
                        ListBox2.Items.Clear()
                        ' `_xmlDocument` still holds buylist.xml after the removal, so the rebuilt
                        ' lists and ListBox2 no longer contain the deleted entry.
                        Dim nodelist2 As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))

                        For Each nodex As XmlNode In nodelist2
                            ListBox2.Items.Add(nodex.Item("name").InnerText)
                            buylist.Add(nodex.Item("symbol").InnerText)
                            buyname.Add(nodex.Item("name").InnerText)
                            buydate.Add(nodex.Item("date").InnerText)
                            buyprice.Add(nodex.Item("price").InnerText)

                        Next
                    End If
                    ' Redraws the grid from the buy list after the deletion.
                    TableToolStripMenuItem3_Click(Me, e)
                    Exit Sub
                End If


            Else
                MsgBox("Please select a stock to remove from " + dbase, MsgBoxStyle.Information)
                ' When no entry matches, the context menu's second item is disabled before the
                ' grid is re-enabled.
                ContextMenuStrip2.Items(1).Enabled = False
                DataGridView1.Enabled = True
                Exit Sub
            End If
        Catch ex As Exception
            ' Every failure in the Try gets this one message, whatever its cause; the first item
            ' of ContextMenuStrip1 is disabled and the progress bar is hidden.
            MsgBox("Error! The data is likely corrupted", MsgBoxStyle.Critical)
            ContextMenuStrip1.Items(0).Enabled = False
            ToolStripProgressBar2.Value = 100
            ToolStripProgressBar2.Visible = False
        End Try
    End Sub
End Class
