' Adds the current stock to the watchlist, buy list or portfolio XML file named by
' Form13.filename, or sells part or all of a portfolio lot. Callers set dbase, currentname,
' currentsymbol, lastclose and trade before the form loads, because Load reads them to fill in the
' labels, price, date and held quantity. Button1 checks the input and builds each record as an XML
' string whose element name is dbase. It appends that record under the file's root element, then
' calls Form13.refreshlist and closes the form. A sale may also append a record to tradebook.xml
' and then delete the portfolio lot or lower its quantity.
Imports System.Xml
Public Class Form14
    ''' <summary>
    ''' One document object serves both handlers; it is reloaded from disk before each read, so
    ''' nothing cached in it carries over between loads.
    ''' </summary>
    Dim xd As New XmlDocument
    ''' <summary>
    ''' Tag name used both to find existing records with GetElementsByTagName and as the element
    ''' name of every record written.
    ''' </summary>
    Public dbase As String
    Public currentname, currentsymbol
    ''' <summary>
    ''' Zero means no price was passed in, so Load falls back to the ichart lists; a value above
    ''' zero also makes a completed sale call Form13.ToolStripButton27_Click.
    ''' </summary>
    Public lastclose As Decimal = 0
    Dim price As Decimal
    Dim quantity As Integer = 0
    Dim book As String
    Dim filename As String
    ''' <summary>
    ''' Read only when the file is portfolio.xml; "buy" adds a lot and "sell" removes shares from
    ''' one.
    ''' </summary>
    Public trade As String = "buy"
    Private Sub Form14_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Label5.Visible = False
            TextBox2.Visible = False
            ' If the file name matches none of the three below, book stays Nothing and the
            ' captions end with "to ".
            filename = Form13.filename
            If filename = "portfolio.xml" Then
                book = "Portfolio"
            End If
            If filename = "watchlist.xml" Then
                book = "Watchlist"
            End If
            If filename = "buylist.xml" Then
                book = "Buy list"
            End If
            Label1.Text = "Add " & currentname & " to " & book

            Me.Text = "Add to " & book
            If lastclose = 0 Then
                Try
                    ' Takes the low-list entry at index countlist(0) - 1, rounded to two places;
                    ' when the lists are empty that index is -1, it throws, and the empty Catch
                    ' leaves the price box as it was.
                    TextBox1.Text = Decimal.Round(CDec(ichart.lowlst(CInt(ichart.countlist(0) - 1))), 2)
                Catch ex As Exception

                End Try
            Else
                TextBox1.Text = lastclose
            End If
            If filename = "portfolio.xml" Then
                book = "Portfolio"
                ' The quantity field is shown only for the portfolio, since only portfolio records
                ' store a quantity.
                Label5.Visible = True
                TextBox2.Visible = True
                If trade = "sell" Then
                    Label1.Text = "Delete " & currentname & " from " & book
                    Me.Text = "Delete from " & book
                    Label3.Text = "Date of sale"
                    Label4.Text = "Sale price"
                    Label5.Text = "Sale quantity"
                    xd.Load("portfolio.xml")
                    Dim previousnodelist As XmlNodeList = xd.GetElementsByTagName(dbase)
                    For Each previousnode As XmlNode In previousnodelist
                        ' Lots are matched by name, not symbol, because later lots of one symbol
                        ' carry a "[n]" prefix on the name; the first match fills in the held
                        ' quantity.
                        If Equals(currentname, previousnode.Item("name").InnerText) Then
                            TextBox2.Text = previousnode.Item("quantity").InnerText
                            Exit For
                        End If
                    Next
                    If lastclose = 0 Then
                        Try
                            ' A sale defaults to the high-list entry rather than the low one used
                            ' for buys.
                            TextBox1.Text = Decimal.Round(CDec(ichart.highlst(CInt(ichart.countlist(0) - 1))), 2)
                        Catch ex As Exception

                        End Try
                    Else
                        TextBox1.Text = lastclose
                    End If
                End If
            End If
            Try
                ' The date also comes from the ichart lists; if they are empty, the picker keeps
                ' its current value.
                DateTimePicker1.Value = CDate(ichart.datelst(CInt(ichart.countlist(0) - 1)))
            Catch ex As Exception

            End Try
            ' Puts the caret after the pre-filled price.
            TextBox1.SelectionStart = TextBox1.Text.Length
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Any exception, such as a missing file or element, ends the handler with a message.
        Try
            If Not IsNumeric(TextBox1.Text) Then
                MsgBox("Invalid input. The price should be a number.", vbExclamation)
                Exit Sub
            End If
            If TextBox1.Text = Nothing Then
                MsgBox("Invalid input. The price should be a number.", vbExclamation)
                Exit Sub
            End If
            price = CDec(TextBox1.Text)
            ' Month/day/year with no zero padding, so a day in March is written as 3/7/ followed
            ' by the year.
            Dim dt As String = DateTimePicker1.Value.Month & "/" & DateTimePicker1.Value.Day & "/" & DateTimePicker1.Value.Year
            If filename = "watchlist.xml" Then
                Dim i As Integer = 1
                xd.Load("watchlist.xml")
                ' Only & is escaped, so that the string below parses as XML; the fields themselves
                ' are overwritten with the escaped text.
                currentsymbol = currentsymbol.Replace("&", "&amp;")
                currentname = currentname.Replace("&", "&amp;")
                Dim writeout As Object = "<" & dbase & ">" & vbNewLine & vbTab & "<symbol>" & currentsymbol & "</symbol>" & vbNewLine & vbTab & _
                            "<name>" & currentname & "</name>" & vbNewLine & vbTab & _
                            "<date>" & dt & "</date>" & vbNewLine & vbTab & _
                            "<price>" & price & "</price>" & vbNewLine & vbTab & _
                            "  </" & dbase & ">"
                xd.Load(filename)
                Dim descriptions As XmlDocumentFragment = xd.CreateDocumentFragment()
                ' Setting InnerXml parses the string into nodes; if the markup is malformed it
                ' throws, and the outer Catch shows the message.
                descriptions.InnerXml = writeout
                Dim root As XmlNode = xd.DocumentElement
                ' The new record goes after the last child of the root element, so records stay in
                ' the order they were added.
                root.AppendChild(descriptions)
                xd.Save(filename)
                Form13.refreshlist()
                Me.Close()
                ' The name is unescaped again for display.
                MsgBox(currentname.Replace("&amp;", "&") & " has been added to your " & book, vbInformation)
                Exit Sub
            End If
            ' Same steps as the watchlist branch, written to buylist.xml.
            If filename = "buylist.xml" Then
                Dim i As Integer = 1
                xd.Load("buylist.xml")
                currentsymbol = currentsymbol.Replace("&", "&amp;")
                currentname = currentname.Replace("&", "&amp;")
                Dim writeout As Object = "<" & dbase & ">" & vbNewLine & vbTab & "<symbol>" & currentsymbol & "</symbol>" & vbNewLine & vbTab & _
                            "<name>" & currentname & "</name>" & vbNewLine & vbTab & _
                            "<date>" & dt & "</date>" & vbNewLine & vbTab & _
                            "<price>" & price & "</price>" & vbNewLine & vbTab & _
                            "  </" & dbase & ">"
                xd.Load(filename)
                Dim descriptions As XmlDocumentFragment = xd.CreateDocumentFragment()
                descriptions.InnerXml = writeout
                Dim root As XmlNode = xd.DocumentElement
                root.AppendChild(descriptions)
                xd.Save(filename)
                Form13.refreshlist()
                Me.Close()
                MsgBox(currentname.Replace("&amp;", "&") & " has been added to your " & book, vbInformation)
                Exit Sub
            End If
            If filename = "portfolio.xml" Then
                If Not IsNumeric(TextBox2.Text) Then
                    MsgBox("Invalid input. The quantity should be an Integer.", vbExclamation)
                    Exit Sub
                End If
                If TextBox2.Text = Nothing Then
                    MsgBox("Invalid input. The quantity cannot be empty.", vbExclamation)
                    Exit Sub
                End If
                ' CInt rounds a fractional entry to the nearest even integer, so "2.5" is stored
                ' as 2.
                quantity = CInt(TextBox2.Text)
                If trade = "buy" Then
                    Dim i As Integer = 1
                    xd.Load("portfolio.xml")
                    Dim nodelist As XmlNodeList = xd.GetElementsByTagName(dbase)
                    ' i ends as one more than the number of lots with this symbol, for example 3
                    ' when two lots exist.
                    For Each node As XmlNode In nodelist
                        If Equals(currentsymbol, node.Item("symbol").InnerText) Then
                            i += 1
                        End If
                    Next
                    ' If a lot with that number is still held, the next free number is used.
                    Dim taken As Boolean = True
                    ' If a lot named "[3]Name" already exists, i goes up to 4 and the scan
                    ' restarts, until a free number is found.
                    While i > 1 AndAlso taken
                        taken = False
                        For Each node As XmlNode In nodelist
                            If Equals("[" & CStr(i) & "]" & currentname, node.Item("name").InnerText) Then
                                taken = True
                                i += 1
                                Exit For
                            End If
                        Next
                    End While
                    ' The first lot of a symbol keeps its plain name; each later lot gets the
                    ' "[i]" prefix, which makes names unique so that a sale can find one lot.
                    If i > 1 Then
                        currentname = "[" & CStr(i) & "]" & currentname

                    End If
                    currentsymbol = currentsymbol.Replace("&", "&amp;")
                    currentname = currentname.Replace("&", "&amp;")
                    ' Portfolio records add a quantity field to the fields written for the other
                    ' lists.
                    Dim writeout As Object = "<" & dbase & ">" & vbNewLine & vbTab & "<symbol>" & currentsymbol & "</symbol>" & vbNewLine & vbTab & _
                                "<name>" & currentname & "</name>" & vbNewLine & vbTab & _
                                "<date>" & dt & "</date>" & vbNewLine & vbTab & _
                                "<price>" & price & "</price>" & vbNewLine & vbTab & _
                                "<quantity>" & quantity & "</quantity>" & vbNewLine & _
                                "  </" & dbase & ">"
                    xd.Load(filename)
                    Dim descriptions As XmlDocumentFragment = xd.CreateDocumentFragment()
                    descriptions.InnerXml = writeout
                    Dim root As XmlNode = xd.DocumentElement
                    root.AppendChild(descriptions)
                    xd.Save(filename)
                    Form13.refreshlist()
                    Me.Close()
                    MsgBox(currentname.Replace("&amp;", "&") & " has been added to your " & book, vbInformation)
                End If
                If trade = "sell" Then
                    ' Zero passes this check, and a zero sale is then recorded in the tradebook.
                    If quantity < 0 Then
                        MsgBox("Invalid input. The sale quantity cannot be negative.", vbExclamation)
                        Exit Sub
                    End If
                    xd.Load("portfolio.xml")
                    Dim nodelist As XmlNodeList = xd.GetElementsByTagName(dbase)
                    Dim bprice As Decimal
                    Dim bquantity As Integer
                    For Each node As XmlNode In nodelist
                        ' The name must match exactly, including any "[n]" prefix. With no match,
                        ' bquantity stays 0, so any positive sale ends in the "Only 0 stocks"
                        ' message.
                        If Equals(currentname, node.Item("name").InnerText) Then
                            dt = node.Item("date").InnerText
                            ' InnerText is converted implicitly to Decimal and Integer; text that
                            ' is not numeric throws, and the outer Catch reports it.
                            bprice = node.Item("price").InnerText
                            bquantity = node.Item("quantity").InnerText
                            Exit For
                        End If
                    Next
                    ' The trade book gets a record only when the lot covers the sale. buyquantity
                    ' and sellquantity are both the part sold.
                    If bquantity >= quantity Then
                        Dim dt2 As String = DateTimePicker1.Value.Month & "/" & DateTimePicker1.Value.Day & "/" & DateTimePicker1.Value.Year
                        ' buydate and buyprice come from the stored lot, because dt was
                        ' overwritten by the loop above; sellprice is the price entered in the
                        ' form.
                        Dim writeout2 As Object = "<" & dbase & ">" & vbNewLine & vbTab & "<symbol>" & currentsymbol.Replace("&", "&amp;") & "</symbol>" & vbNewLine & vbTab & _
                        "<name>" & currentname.Replace("&", "&amp;") & "</name>" & vbNewLine & vbTab & _
                        "<buydate>" & dt & "</buydate>" & vbNewLine & vbTab & _
                        "<buyprice>" & bprice & "</buyprice>" & vbNewLine & vbTab & _
                        "<buyquantity>" & quantity & "</buyquantity>" & vbNewLine & _
                        "<selldate>" & dt2 & "</selldate>" & vbNewLine & vbTab & _
                        "<sellprice>" & price & "</sellprice>" & vbNewLine & vbTab & _
                        "<sellquantity>" & quantity & "</sellquantity>" & vbNewLine & _
                        "  </" & dbase & ">"
                        ' tradebook.xml must already exist and have a root element, or Load or
                        ' AppendChild throws.
                        xd.Load("tradebook.xml")
                        Dim descriptions As XmlDocumentFragment = xd.CreateDocumentFragment()
                        descriptions.InnerXml = writeout2
                        Dim root As XmlNode = xd.DocumentElement
                        root.AppendChild(descriptions)
                        xd.Save("tradebook.xml")
                    End If
                    ' A sale of the whole lot removes its record; the comparison below uses
                    ' InnerText, which holds the unescaped name.
                    If bquantity = quantity Then
                        currentsymbol = currentsymbol.Replace("&amp;", "&")
                        currentname = currentname.Replace("&amp;", "&")
                        xd.Load("portfolio.xml")
                        Dim nodelist2 As XmlNodeList = xd.GetElementsByTagName(dbase)
                        For Each node2 As XmlNode In nodelist2
                            If Equals(currentname, node2.Item("name").InnerText) Then
                                Dim nd As XmlNode = node2
                                nd.ParentNode.RemoveChild(nd)
                                ' Saved inside the loop, then the loop exits, so only the first
                                ' matching lot is removed.
                                xd.Save("portfolio.xml")
                                Exit For
                            End If
                        Next
                        Form13.refreshlist()
                        Me.Close()
                        MsgBox("The stock " & currentname.Replace("&amp;", "&") & " removed from your portfolio and updated in your tradebook", vbInformation)
                        ' Runs only when a closing price was passed in.
                        If lastclose > 0 Then
                            Form13.ToolStripButton27_Click(Me, e)
                        End If
                    ElseIf bquantity > quantity Then
                        xd.Load("portfolio.xml")
                        Dim nodelist2 As XmlNodeList = xd.GetElementsByTagName(dbase)
                        For Each node2 As XmlNode In nodelist2
                            If Equals(currentname, node2.Item("name").InnerText) Then
                                node2.Item("quantity").InnerText = CStr(bquantity - quantity)
                                xd.Save("portfolio.xml")
                                Exit For
                            End If
                        Next
                        Form13.refreshlist()
                        Me.Close()
                        MsgBox(quantity & " stocks of " & currentname.Replace("&amp;", "&") & " removed from portfolio and moved to tradebook.", vbInformation)
                        If lastclose > 0 Then
                            Form13.ToolStripButton27_Click(Me, e)
                        End If
                    ElseIf bquantity < quantity Then
                        MsgBox("Only " & bquantity & " stocks of " & currentname.Replace("&amp;", "&") & " available in your portfolio. Please check the quantity.", vbInformation)
                    End If
                End If
            End If

        Catch ex As Exception
            ' Every failure in the handler, including file and parse errors, ends here as a
            ' message box.
            MsgBox(ex.Message, vbExclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Closes the form without writing to any file.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Try
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub
End Class
