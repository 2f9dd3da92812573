' Handles one chart menu command and maintains a portfolio kept in portfolio.xml and a trade
' record kept in tradebook.xml, each holding entries named by database(numbase) under the root
' element. The add and delete handlers look up the current symbol, propose defaults from the last
' point of the loaded chart series, then read a comma-separated date, price and quantity from an
' InputBox. On bad input each handler shows a message and calls itself again. The single
' _xmlDocument is reloaded from disk before every read or write because the same instance serves
' both files.
Imports System.Xml
Imports System.Text.RegularExpressions

Partial Public Class Form1
    Inherits Form

#Region " Technical Indicators Menu Items "
    Private Sub ChaikinMoneyFlowToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ChaikinMoneyFlowToolStripMenuItem.Click
        Try
            ' The same selector 9 goes to the intraday path when intra is 1 and to the daily chart
            ' otherwise; any exception from either is swallowed, so a failed plot leaves the chart
            ' unchanged without a message.
            If intra = 1 Then plotintraday(9, nodintra, 1, Nothing) Else plotchart(9)
        Catch ex As Exception

        End Try
    End Sub
#End Region
#Region " Portfolio parameters"
#End Region
#Region " Add, Edit and Delete stocks from Portfolio "
    'add stock to portfolio
    Private Sub AddToPortfolioToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AddToPortfolioToolStripMenuItem.Click
        ' ct becomes 1 when any portfolio entry already has the current symbol and then routes the
        ' user to the edit handler instead of adding a duplicate.
        Dim ct As Integer = 0
        Dim words, portfolioentry As String
        Dim purchaseddate As Date
        Dim purchasedpricerawval As Double
        Dim purchasedqtyval As Integer = 100
        'check if the entry already exists in portfolio
        Try
            ' Reloaded from disk so the duplicate check sees the saved file, not whatever another
            ' handler last loaded into the shared document.
            _xmlDocument.Load("portfolio.xml")
            Dim nl As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
            For Each node As XmlNode In nl
                If String.Equals(currentsymbol, node("symbol").InnerText) Then
                    MsgBox("This stock " & currentname & " already exists in your portfolio." & vbNewLine & "Please edit the existing portfolio by averaging price and quantity.", MsgBoxStyle.Exclamation, Nothing)
                    ct = 1
                End If
            Next
            If ct = 1 Then
                ' Control passes to the edit handler and this handler returns without touching the
                ' file or the list.
                EditPortfolioToolStripMenuItem_Click(Me, e)
                Exit Sub
            End If
            If ct = 0 Then
                ' Defaults come from the last element of the chart series, index countlist(0) - 1,
                ' so an empty series throws and ends in the outer error message.
                purchaseddate = ichart.datelst(ichart.countlist(0) - 1)
                purchasedpricerawval = ichart.lowlst(ichart.countlist(0) - 1)
                ' Shortens the default price as text and converts it back, e.g. 123.456789 becomes
                ' "123.456" and then 123.456; the user can still type any price.
                If purchasedpricerawval.ToString.Length > 7 Then
                    purchasedpricerawval = purchasedpricerawval.ToString.Substring(0, 7)
                End If
                words = InputBox("Enter the purchase date in MM/dd/yyyy format, purchase price and purchase quantity separated by commas", "Add " & currentname & " to portfolio", purchaseddate.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "," & purchasedpricerawval & "," & purchasedqtyval)
                ' InputBox returns an empty string on Cancel as well as on an empty entry, and
                ' both end the handler.
                If words = "" Then
                    Exit Sub
                End If
                Dim regs As Regex
                Dim check As Match
                ' Matches any character other than slash, comma, dot or digit, so letters, spaces
                ' and minus signs all fail this check.
                regs = New Regex("[^/,\.0-9]")
                check = regs.Match(words)
                If check.Success Then
                    MsgBox("Invalid input. The date must be in MM/dd/yyyy format, price should be a decimal number and quantity should be an integer.", MsgBoxStyle.OkOnly, Nothing)
                    ' Restarts the whole handler, so the prompt is shown again with fresh defaults
                    ' rather than the rejected text.
                    AddToPortfolioToolStripMenuItem_Click(Me, e)
                    Exit Sub
                Else
                    ' Fewer than three comma-separated parts, or a date without two slashes, makes
                    ' the indexing below throw, which the outer Catch reports as corrupted data.
                    Dim parts As String() = words.Split(","c)
                    parts(1) = Regex.Replace(parts(1), "/", "")
                    parts(2) = Regex.Replace(parts(2), "/", "")
                    Dim subparts As String() = parts(0).Split("/"c)
                    ' Rebuilds MM/dd/yyyy as yyyy-MM-dd for IsDate, e.g. 02/30/2024 becomes
                    ' 2024-02-30 and is rejected.
                    Dim convdate As String = subparts(2) & "-" & subparts(0) & "-" & subparts(1)
                    If IsDate(convdate) = False Then
                        MsgBox("The entered date is not valid, the date must be in MM/dd/yyyy format.", MsgBoxStyle.OkOnly, Nothing)
                        AddToPortfolioToolStripMenuItem_Click(Me, e)
                        Exit Sub
                    Else
                        ' Ampersands are escaped before the values are placed into the XML text;
                        ' the same fields are restored on both the success and failure paths, so
                        ' the shared currentsymbol and currentname keep their plain form.
                        currentsymbol = currentsymbol.Replace("&", "&amp;")
                        currentname = currentname.Replace("&", "&amp;")
                        Try
                        portfolioentry = "<" & database(numbase) & ">" & vbNewLine & vbTab & "<symbol>" & currentsymbol & "</symbol>" & vbNewLine & vbTab & "<name>" & currentname & "</name>" & vbNewLine & vbTab & "<date>" & parts(0) & "</date>" & vbNewLine & vbTab & "<price>" & parts(1) & "</price>" _
                & vbNewLine & vbTab & "<quantity>" & parts(2) & "</quantity>" & vbNewLine & "  </" & database(numbase) & ">"
                        _xmlDocument.Load("portfolio.xml")
                        ' The built string becomes a fragment appended under the root element, so
                        ' the new entry lands after every existing one.
                        Dim xDocFrag As XmlDocumentFragment = _xmlDocument.CreateDocumentFragment()
                        xDocFrag.InnerXml = portfolioentry
                        Dim rootNode As XmlNode = _xmlDocument.DocumentElement
                        rootNode.AppendChild(xDocFrag)
                        _xmlDocument.Save("portfolio.xml")
                        Catch
                            currentsymbol = currentsymbol.Replace("&amp;", "&")
                            currentname = currentname.Replace("&amp;", "&")
                            ' Rethrows after restoring the names so the outer Catch shows its
                            ' message with the shared fields unchanged.
                            Throw
                        End Try
                        currentsymbol = currentsymbol.Replace("&amp;", "&")
                        currentname = currentname.Replace("&amp;", "&")
                        MsgBox("Stock " & currentname & " added to your portfolio")
                    End If
                End If
            End If
            ' Rebuilds the list box and the parallel portsymbol and portname lists from the saved
            ' file in document order, so index i refers to the same entry in all three.
            ListBox5.Items.Clear()
            portsymbol.Clear()
            portname.Clear()
            _xmlDocument.Load("portfolio.xml")
            Dim nl2 As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
            For Each node As XmlNode In nl2
                ListBox5.Items.Add(node("name").InnerText)
                portsymbol.Add(node("symbol").InnerText)
                portname.Add(node("name").InnerText)
            Next
        Catch ex As Exception
            MsgBox("Error! The data is likely corrupted", MsgBoxStyle.Critical, Nothing)
        End Try
    End Sub
    'delete stock from portfolio
    Private Sub DeleteFromPortfolioToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeleteFromPortfolioToolStripMenuItem.Click
        Dim words, tradeentry, purchaseddate As String
        ' Held values stay the text read from the file; the arithmetic and comparisons below
        ' convert them late-bound.
        Dim purchasedqty, purchasedprice
        Dim currentdate As Date
        Dim currentpriceraw
        ' found stays 0 until a matching entry is read.
        Dim found As Integer = 0
        Try
            _xmlDocument.Load("portfolio.xml")
            Dim nl As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
            ' Only the first entry with the current symbol is read; the updates below also act on
            ' the first match only.
            For Each node As XmlNode In nl
                If String.Equals(currentsymbol, node("symbol").InnerText) Then
                    found = 1
                    purchaseddate = node("date").InnerText
                    purchasedprice = node("price").InnerText
                    purchasedqty = node("quantity").InnerText
                    Exit For
                End If
            Next
            If found = 0 Then
                MsgBox("Stock " & currentname & " not found in your portfolio.", MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            Else
                If found = 1 Then
                    currentdate = ichart.datelst(ichart.countlist(0) - 1)
                    ' The default selling price is the last close and the default quantity is the
                    ' full held quantity, so accepting the defaults sells the whole position.
                    currentpriceraw = ichart.closelst(ichart.countlist(0) - 1)
                    words = InputBox("Please enter the selling date in MM/dd/yyyy format, selling price and stock quantity separated by commas", "Delete " & currentname & " from portfolio", currentdate.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "," & currentpriceraw & "," & purchasedqty)
                    If words = "" Then
                        Exit Sub
                    End If
                    Dim regs As Regex
                    Dim check As Match
                    regs = New Regex("[^/,\.0-9]")
                    check = regs.Match(words)
                    If check.Success Then
                        MsgBox("Invalid input. The date must be in MM/dd/yyyy format, price should be a decimal number and quantity should be an integer.", MsgBoxStyle.OkOnly, Nothing)
                        DeleteFromPortfolioToolStripMenuItem_Click(Me, e)
                        Exit Sub
                    Else
                        Dim parts As String() = words.Split(","c)
                        parts(1) = Regex.Replace(parts(1), "/", "")
                        parts(2) = Regex.Replace(parts(2), "/", "")
                        Dim subparts As String() = parts(0).Split("/"c)
                        Dim convdate As String = subparts(2) & "-" & subparts(0) & "-" & subparts(1)
                        ' Checked before the comparison with the held quantity so that Val never
                        ' silently reads non-numeric text as 0.
                        If IsNumeric(parts(2)) = False Then
                            MsgBox("Invalid input. The quantity should be an integer.", MsgBoxStyle.OkOnly, Nothing)
                            DeleteFromPortfolioToolStripMenuItem_Click(Me, e)
                            Exit Sub
                        End If
                        ' Val compares numerically, e.g. a held quantity of 100 rejects 150 and
                        ' accepts 40.
                        If Val(parts(2)) > Val(purchasedqty) Then
                            MsgBox("The quantity cannot be larger than the held quantity of " & purchasedqty & ".", MsgBoxStyle.OkOnly, Nothing)
                            DeleteFromPortfolioToolStripMenuItem_Click(Me, e)
                            Exit Sub
                        End If
                        If IsDate(convdate) = False Then
                            MsgBox("The entered date is not valid, the date must be in MM/dd/yyyy format.", MsgBoxStyle.OkOnly, Nothing)
                            DeleteFromPortfolioToolStripMenuItem_Click(Me, e)
                            Exit Sub
                        Else
                            currentsymbol = currentsymbol.Replace("&", "&amp;")
                            currentname = currentname.Replace("&", "&amp;")
                            ' The trade record carries the buy date and price from the portfolio
                            ' entry, with buyquantity set to the sold quantity rather than the
                            ' held one, so a partial sale records only the sold lot.
                            tradeentry = "<" & database(numbase) & ">" & vbNewLine & vbTab & "<symbol>" & currentsymbol & "</symbol>" & vbNewLine & vbTab & "<name>" & currentname & "</name>" & vbNewLine & vbTab & "<buydate>" & purchaseddate & "</buydate>" & vbNewLine & vbTab & "<buyprice>" & purchasedprice & "</buyprice>" & vbNewLine & vbTab & "<buyquantity>" & parts(2) & "</buyquantity>" & vbNewLine & "<selldate>" & parts(0) & "</selldate>" & vbNewLine & vbTab & "<sellprice>" & parts(1) & "</sellprice>" & vbNewLine & vbTab & "<sellquantity>" & parts(2) & "</sellquantity>" & vbNewLine & "  </" & database(numbase) & ">"
                            Try
                            ' The trade is written to tradebook.xml before the portfolio changes;
                            ' if a later portfolio step fails, the trade record stays in place.
                            _xmlDocument.Load("tradebook.xml")
                            Dim xDocFrag As XmlDocumentFragment = _xmlDocument.CreateDocumentFragment()
                            xDocFrag.InnerXml = tradeentry
                            Dim rootNode As XmlNode = _xmlDocument.DocumentElement
                            rootNode.AppendChild(xDocFrag)
                            _xmlDocument.Save("tradebook.xml")
                            Catch
                                currentsymbol = currentsymbol.Replace("&amp;", "&")
                                currentname = currentname.Replace("&amp;", "&")
                                Throw
                            End Try
                            ' Entered and held quantities are compared as they stand; when they
                            ' match, the whole entry is removed, otherwise only its quantity is
                            ' reduced.
                            If parts(2) = purchasedqty Then
                                portsymbol.Clear()
                                portname.Clear()
                                ListBox5.Items.Clear()
                                currentsymbol = currentsymbol.Replace("&amp;", "&")
                                currentname = currentname.Replace("&amp;", "&")
                                ' Reloads portfolio.xml because the shared document currently
                                ' holds tradebook.xml.
                                _xmlDocument.Load("portfolio.xml")
                                Dim nl2 As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
                                For Each node As XmlNode In nl2
                                    If String.Equals(currentsymbol, node("symbol").InnerText) Then
                                        ' Removing the node during the loop is followed at once by
                                        ' saving and leaving the loop, so the node list is not
                                        ' read again after the change.
                                        node.ParentNode.RemoveChild(node)
                                        _xmlDocument.Save("portfolio.xml")
                                        Exit For
                                    End If
                                Next
                                refreshlist()
                                MsgBox("The stock " & currentname & " removed from your portfolio and updated in your tradebook", MsgBoxStyle.Information, Nothing)
                            Else
                                currentsymbol = currentsymbol.Replace("&amp;", "&")
                                currentname = currentname.Replace("&amp;", "&")
                                _xmlDocument.Load("portfolio.xml")
                                Dim nl2 As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
                                For Each node As XmlNode In nl2
                                    If String.Equals(currentsymbol, node("symbol").InnerText) Then
                                        ' The two text values are converted for subtraction, e.g.
                                        ' held 100 less sold 40 writes 60 into the entry.
                                        node("quantity").InnerText = purchasedqty - parts(2)
                                        _xmlDocument.Save("portfolio.xml")
                                        Exit For
                                    End If
                                Next
                                refreshlist()
                                MsgBox(parts(2) & " stocks of " & currentname & " removed from portfolio and moved to tradebook.", MsgBoxStyle.Information, Nothing)
                            End If
                        End If
                    End If
                ElseIf found = 0 Then
                    MsgBox("Stock " & currentname & " not found in your portfolio", MsgBoxStyle.OkOnly, Nothing)
                End If
            End If
        Catch ex As Exception
            ' Any exception in this handler, including a rethrow from the tradebook write or a
            ' malformed entry missing an element, ends here with the same message.
            MsgBox("Error! The data is likely corrupted", MsgBoxStyle.Critical, Nothing)
        End Try
    End Sub
#End Region
End Class
