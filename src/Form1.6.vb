' Fills the form's lists and lookup collections from the program's data files. createlist reads
' database.xml for the exchange choices and the default stock-list file, and sets the toolbar flag
' image from the default exchange's name. It then loads that comma-separated stock list into
' ListBox1, the symbol and name lists and the shared autocomplete source. Next come the index
' entries from index.xml, the database names from database.xml, and the portfolio, watchlist and
' trade-book entries from their XML files, each filtered by the currently selected database name.
' Any exception, and some checked conditions, end the whole program after a message box.
Imports System.IO
Imports System.Security.Permissions
Imports System.Xml
Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    Friend WithEvents ToolStripButton13 As System.Windows.Forms.ToolStripButton

    ''' <summary>
    ''' Rebuilds every list from disk, so it can be called again after the data files change; each
    ''' list is cleared before it is refilled, so entries do not pile up across calls.
    ''' </summary>
    Public Function createlist()

        Try

            ComboBox1.Items.Clear()
            ComboBox1.Focus()
            ComboBox1.SelectedText = ""
            ' _xmlDocument is reused for every file below, and each Load replaces its previous
            ' contents.
            _xmlDocument.Load("database.xml")
            Dim mlist As XmlNodeList
            Dim mListdatabase As XmlNodeList
            Dim exchangename As String
            mlist = _xmlDocument.GetElementsByTagName("exchange")

            For Each mynodes As XmlNode In mlist
                ComboBox1.Items.Add(mynodes.Item("name").InnerText)
                ' The text is converted to a number for this comparison, so "1" matches, while
                ' text that is not numeric throws and ends the program through the Catch. If
                ' several exchanges are marked default, the last one in document order wins.
                If mynodes.Item("default").InnerText = 1 Then
                    exchange = mynodes.Item("file").InnerText
                    ComboBox1.SelectedText = mynodes.Item("name").InnerText
                    exchangename = mynodes.Item("name").InnerText

                End If
            Next

            ' Sets the flag only for the names listed here. An unlisted name, or no default
            ' exchange at all, leaves the button's image unchanged.
            Select Case exchangename

                Case "ASX-Australia"
                    ToolStripButton13.Image = My.Resources.Australia
                Case "VIENNA-Austria"
                    ToolStripButton13.Image = My.Resources.Austria
                Case "BRUSSELS-Belgium"
                    ToolStripButton13.Image = My.Resources.Belgium
                Case "SAO PAULO-Brazil"
                    ToolStripButton13.Image = My.Resources.Brazil
                Case "TORONTO-Canada"
                    ToolStripButton13.Image = My.Resources.Canada
                Case "SHANGHAI-China"
                    ToolStripButton13.Image = My.Resources.China
                Case "COPENHAGEN-Denmark"
                    ToolStripButton13.Image = My.Resources.Denmark
                Case "PARIS-France"
                    ToolStripButton13.Image = My.Resources.France
                Case "FRANKFURT-Germany"
                    ToolStripButton13.Image = My.Resources.Germany
                Case "HKEX-Hong Kong"
                    ToolStripButton13.Image = My.Resources.Hong_Kong
                Case "NSE-ALL"
                    ToolStripButton13.Image = My.Resources.India
                Case "JAKARTA-Indonesia"
                    ToolStripButton13.Image = My.Resources.Indonesia
                Case "TEL AVIV-Israel"
                    ToolStripButton13.Image = My.Resources.Israel
                Case "MILAN-Italy"
                    ToolStripButton13.Image = My.Resources.Italy
                Case "KLS-Malaysia"
                    ToolStripButton13.Image = My.Resources.Malaysia
                Case "AMSTERDAM-Netherlands"
                    ToolStripButton13.Image = My.Resources.Netherlands
                Case "NZE-New Zealand"
                    ToolStripButton13.Image = My.Resources.New_Zealand
                Case "OSLO-Norway"
                    ToolStripButton13.Image = My.Resources.Norway
                Case "LISBON-Portugal"
                    ToolStripButton13.Image = My.Resources.Portugal
                Case "SES-Singapore"
                    ToolStripButton13.Image = My.Resources.Singapore
                Case "MADRID-CATS"
                    ToolStripButton13.Image = My.Resources.Spain
                Case "STOCKHOLM-Sweden"
                    ToolStripButton13.Image = My.Resources.Sweden
                Case "SWISS-Switzerland"
                    ToolStripButton13.Image = My.Resources.Switzerland
                Case "TAIWAN"
                    ToolStripButton13.Image = My.Resources.Taiwan
                Case "LSE-UK"
                    ToolStripButton13.Image = My.Resources.UK
                Case "NYSE-US"
                    ToolStripButton13.Image = My.Resources.US
                Case "OTCBB-OTC Market"
                    ToolStripButton13.Image = My.Resources.US
                Case "NSE-100"
                    ToolStripButton13.Image = My.Resources.India
                Case "BSE-ALL"
                    ToolStripButton13.Image = My.Resources.India
                Case "S&P 500-US" ' S&P 500
                    ToolStripButton13.Image = My.Resources.US

                Case "NASDAQ-US" ' NASDAQ
                    ToolStripButton13.Image = My.Resources.US

                Case "AMEX-US" ' AMEX
                    ToolStripButton13.Image = My.Resources.US

            End Select


            ' If no exchange was marked default, exchange keeps whatever value it held before this
            ' call. The NSE list is used only when that value is empty.
            If exchange = "" Then
                exchange = "Database\NSE.txt"
                ComboBox1.SelectedText = "NSE-ALL"
                ToolStripButton13.Image = My.Resources.India
            End If


            stocksymbol.Clear()
            stockname.Clear()
            ListBox1.Items.Clear()
            franklinrank.Clear()
            ToolStripTextBox1.AutoCompleteCustomSource.Clear()
            ToolStripTextBox2.AutoCompleteCustomSource.Clear()
            ' A single collection is filled once and then given to all five toolbar text boxes.
            Dim MyCollection As New AutoCompleteStringCollection()

            ' File number 1 must be free here, and it is closed only after the whole loop
            ' finishes.
            FileOpen(1, exchange, OpenMode.Input)
            Do While Not EOF(1)

                Dim MyString As String = LineInput(1)
                ' The symbol comes before the first comma and the name after it. For example,
                ' "ABC,Alpha Corp" gives symbol ABC and name Alpha Corp. Any text after a second
                ' comma is ignored.
                Dim part() As String = MyString.Split(",")
                ' A blank line splits to a single empty field, so it ends the program here. A line
                ' with no comma has no part(1) and throws, which also ends the program through the
                ' Catch.
                If Not part(0) = "" Then
                    ListBox1.Items.Add(part(1))
                    stocksymbol.Add(part(0))
                    stockname.Add(part(1))
                    MyCollection.Add(part(1))
                Else
                    MsgBox("The default stocklist, " & exchange & " is not found or is corrupted. This is a critical file." & vbNewLine & "This program needs to close. Please check the program directory.", vbCritical)
                    End
                End If

            Loop
            ToolStripTextBox1.AutoCompleteCustomSource = MyCollection
            ToolStripTextBox2.AutoCompleteCustomSource = MyCollection
            ToolStripTextBox3.AutoCompleteCustomSource = MyCollection
            ToolStripTextBox4.AutoCompleteCustomSource = MyCollection
            ToolStripTextBox5.AutoCompleteCustomSource = MyCollection
            FileClose(1)
            indexsymbol.Clear()
            indexname.Clear()
            _xmlDocument.Load("index.xml")
            Dim mListindex As XmlNodeList
            mListindex = _xmlDocument.GetElementsByTagName("YAHOO")
            ' The check runs before any entry is read, so a file with no YAHOO elements stops the
            ' program instead of leaving the index lists empty.
            If mListindex.Count = 0 Then
                MsgBox("The file index.xml cannot be empty. This is a critical file." & vbNewLine & "This program needs to close. Please check the program directory.", vbCritical)
                End
            End If

            For Each mynodes As XmlNode In mListindex
                indexsymbol.Add(mynodes.Item("symbol").InnerText)
                indexname.Add(mynodes.Item("name").InnerText)
            Next
            database.Clear()
            ListBox4.Items.Clear()
            _xmlDocument.Load("database.xml")
            mListdatabase = _xmlDocument.GetElementsByTagName("database")
            ' num is set once before the outer loop, not once per database element. After the
            ' first element, a later element's children are read only from the index where the
            ' count stopped.
            Dim num As Integer = 0

            ' display database lists
            For Each node As XmlNode In mListdatabase
                Do While num < node.ChildNodes.Count
                    ' The element names under a database node become the database names. Their
                    ' order sets the positions that numbase picks from below.
                    ListBox4.Items.Add(node.ChildNodes.Item(num).Name)
                    database.Add(node.ChildNodes.Item(num).Name)
                    num = num + 1
                Loop
            Next

            ' display portfolio list
            portsymbol.Clear()
            portname.Clear()
            ListBox5.Items.Clear()
            _xmlDocument.Load("portfolio.xml")
            Dim mListportfolio As XmlNodeList
            ' Portfolio entries are stored under elements named after the selected database, so
            ' only that database's entries are loaded. An empty database list makes this index
            ' throw.
            mListportfolio = _xmlDocument.GetElementsByTagName(database(numbase))
            For Each node As XmlNode In mListportfolio
                ListBox5.Items.Add(node.Item("name").InnerText)
                portsymbol.Add(node.Item("symbol").InnerText)
                portname.Add(node.Item("name").InnerText)
            Next

            ' display watchlist
            watchsymbol.Clear()
            watchname.Clear()
            ListBox6.Items.Clear()
            _xmlDocument.Load("watchlist.xml")
            Dim mListwatch As XmlNodeList
            ' The watchlist is filtered the same way, and each entry needs both name and symbol
            ' children.
            mListwatch = _xmlDocument.GetElementsByTagName(database(numbase))
            For Each node As XmlNode In mListwatch
                ListBox6.Items.Add(node.Item("name").InnerText)
                watchsymbol.Add(node.Item("symbol").InnerText)
                watchname.Add(node.Item("name").InnerText)
            Next

            ' display trade book
            tbook.Clear()
            tname.Clear()
            ListBox7.Items.Clear()
            _xmlDocument.Load("tradebook.xml")
            Dim mListtrade As XmlNodeList
            ' Trade-book entries are filtered by the same database name. The symbol and name lists
            ' stay index-aligned with ListBox7.
            mListtrade = _xmlDocument.GetElementsByTagName(database(numbase))
            For Each node As XmlNode In mListtrade
                tbook.Add(node.Item("symbol").InnerText)
                tname.Add(node.Item("name").InnerText)
                ListBox7.Items.Add(node.Item("name").InnerText)
            Next

        Catch ex As Exception
            ' Every failure in the method lands here, whatever its cause, and End stops the
            ' program at once without the usual form closing.
            MsgBox("Missing files. Files index.txt, stock list, portfolio.xml, watchlist.xml and tradebook.xml" & vbNewLine & "are critical files. One or more of these are missing from the program directory." & vbNewLine & "This program needs to close. Please check the program directory.", vbCritical)
            End

        End Try


    End Function

End Class
