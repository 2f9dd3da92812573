' Reloads every symbol list on the form for the currently selected data source. It first reads
' database.xml to list the exchanges, find the default exchange file and flag icon, and list the
' database names that numbase indexes into. The selected database decides where stocks come from:
' a comma-separated exchange file for YAHOO, or a MetaStock directory through _metaLib for any
' other. It then fills the index, portfolio, watchlist, tradebook and buylist lists from their XML
' files. Any exception at any step shows one message and ends the application.
Imports System.IO
Imports System.Xml
Imports TradingTools
Imports System.Security.Permissions
Partial Public Class Form13
    Inherits Form

    ''' <summary>
    ''' Works only through form fields and controls, and must run after numbase, pdata, eoddir and
    ''' realdir are set, because each later step reads them.
    ''' </summary>
    Function createlist()
        ' Holds the name of the default exchange. If no exchange has default 1, it stays Nothing,
        ' so no Select Case branch matches and the icon is left unchanged.
        Dim slect123 As String = Nothing
        Dim i As Integer = 0
        Try
            ComboBox1.Enabled = True
            ComboBox1.Items.Clear()
            ComboBox1.Focus()
            ComboBox1.SelectedText = ""
            ' The same _xmlDocument is reloaded for each file, and each Load replaces its
            ' contents, so every node list is walked before the next Load.
            _xmlDocument.Load("database.xml")
            Dim xNode As XmlNodeList = _xmlDocument.GetElementsByTagName("exchange")
            For Each xN As XmlNode In xNode
                ComboBox1.Items.Add(xN.Item("name").InnerText)
                ' CDbl throws on a non-numeric default, which ends the program through the Catch.
                ' If several exchanges have default 1, the last one read sets exchange and
                ' slect123.
                Dim df = CDbl(xN.Item("default").InnerText)
                If df = 1 Then
                    exchange = xN.Item("file").InnerText
                    ComboBox1.SelectedText = xN.Item("name").InnerText
                    slect123 = xN.Item("name").InnerText
                End If
            Next
            ' Maps the default exchange name to a flag image. Several names share one image, for
            ' example NSE-ALL, NSE-100 and BSE-ALL all show India.
            Select Case slect123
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
                Case "S&P 500-US"
                    ToolStripButton13.Image = My.Resources.US
                Case "NASDAQ-US"
                    ToolStripButton13.Image = My.Resources.US
                Case "AMEX-US"
                    ToolStripButton13.Image = My.Resources.US
            End Select

            ' exchange is only assigned when a default is found, so without one it keeps its
            ' previous value. The NSE fallback applies only while it is still empty.
            If exchange = "" Then
                exchange = "Database\NSE.txt"
                ComboBox1.SelectedText = "NSE-ALL"
                ToolStripButton13.Image = My.Resources.India
            End If
            ' Each child element name under database becomes one entry, in document order. Its
            ' position is the index that numbase later uses into both database and ListBox4.
            database.Clear()
            ListBox4.Items.Clear()
            _xmlDocument.Load("database.xml")
            Dim xNode2 As XmlNodeList = _xmlDocument.GetElementsByTagName("database")
            Dim j As Integer = 0
            For Each xN As XmlNode In xNode2
                Do While j < xN.ChildNodes.Count
                    ListBox4.Items.Add(xN.ChildNodes.Item(j).Name)
                    database.Add(xN.ChildNodes.Item(j).Name)
                    j += 1
                Loop
            Next
            ' numbase must be a valid position in ListBox4. An out-of-range value throws and ends
            ' the program through the Catch.
            ListBox4.SelectedItem = ListBox4.Items.Item(numbase)

            stocksymbol.Clear()
            stockname.Clear()
            ListBox1.Items.Clear()
            franklinrank.Clear()
            ToolStripTextBox1.AutoCompleteCustomSource.Clear()
            TextBox1.AutoCompleteCustomSource.Clear()
            ' The selected database name picks the stock source. YAHOO reads the exchange text
            ' file, and any other name reads MetaStock data.
            If database.Item(numbase) = "YAHOO" Then
                Dim list As Windows.Forms.AutoCompleteStringCollection = New Windows.Forms.AutoCompleteStringCollection
                ' Uses file number 1. Each line is split on commas into symbol and name, for
                ' example "ABC,Abc Ltd" gives symbol ABC and name Abc Ltd. A line without a comma
                ' throws when line(1) is read.
                FileOpen(1, exchange, OpenMode.Input)
                Do While Not EOF(1)
                    Dim line() As String = LineInput(1).Split(","c)
                    ' A line whose first field is empty, such as a blank line, is treated as a
                    ' corrupted list and stops the program at once.
                    If line(0) <> "" Then
                        ListBox1.Items.Add(line(1))
                        stocksymbol.Add(line(0))
                        stockname.Add(line(1))
                        list.Add(line(1))
                    Else
                        MsgBox("The default stocklist, " + exchange + " is not found or is corrupted. This is a critical file." + vbCrLf + "This program needs to close. Please check the program directory.", MsgBoxStyle.Critical)
                        End
                    End If
                Loop
                ' One collection is shared by both text boxes, so both autocomplete from the same
                ' names as ListBox1.
                ToolStripTextBox1.AutoCompleteCustomSource = list
                TextBox1.AutoCompleteCustomSource = list
                FileClose(1)
            Else
                ' The exchange choice only applies to the YAHOO source, so the combo box is
                ' blanked and disabled here.
                ComboBox1.SelectedText = ""
                ComboBox1.Enabled = False
                Dim list As Windows.Forms.AutoCompleteStringCollection = New Windows.Forms.AutoCompleteStringCollection
                ' Daily reads eoddir and Intraday reads realdir. Any other pdata value, or a
                ' folder that is not a MetaStock directory, leaves the stock lists empty.
                If pdata = "Daily" Then
                    If _metaLib.IsMetaStockDirectory(eoddir) Then
                        _metaLib.OpenDirectory(eoddir, IO.FileAccess.Read)
                        For Each s As Security In _metaLib.Securities
                            Dim name As String
                            ' Shows whichever of Name and Symbol is longer, and a tie goes to
                            ' Name. For example, Name "" with Symbol "XYZ" gives "XYZ".
                            ' stocksymbol and stockname stay index-aligned with ListBox1.
                            If s.Name.Length >= s.Symbol.Length Then
                                name = s.Name
                            Else
                                name = s.Symbol
                            End If

                            ListBox1.Items.Add(name)
                            stocksymbol.Add(s.Symbol)
                            stockname.Add(name)
                            list.Add(name)
                        Next
                        ' An exception inside the loop skips CloseDirectory and goes straight to
                        ' the Catch, which ends the program.
                        _metaLib.CloseDirectory()
                    End If
                ElseIf pdata = "Intraday" Then
                    If _metaLib.IsMetaStockDirectory(realdir) Then
                        _metaLib.OpenDirectory(realdir, IO.FileAccess.Read)
                        For Each s As Security In _metaLib.Securities
                            Dim name As String
                            If s.Name.Length >= s.Symbol.Length Then
                                name = s.Name
                            Else
                                name = s.Symbol
                            End If
                            ListBox1.Items.Add(name)
                            stocksymbol.Add(s.Symbol)
                            stockname.Add(name)
                            list.Add(name)
                        Next
                        _metaLib.CloseDirectory()
                    End If
                End If
                ToolStripTextBox1.AutoCompleteCustomSource = list
                TextBox1.AutoCompleteCustomSource = list
            End If

            indexsymbol.Clear()
            indexname.Clear()
            'INDEX SYMBOLS
            _xmlDocument.Load("index.xml")
            Dim xNode3 As XmlNodeList = _xmlDocument.GetElementsByTagName("YAHOO")
            ' Index entries are always read from YAHOO elements, whatever database is selected.
            ' With none, the program ends.
            If xNode3.Count = 0 Then
                MsgBox("The file index.xml cannot be empty. This is a critical file." + vbCrLf + "This program needs to close. Please check the program directory.", MsgBoxStyle.Critical)
                End
            End If
            For Each xN As XmlNode In xNode3
                indexsymbol.Add(xN.Item("symbol").InnerText)
                indexname.Add(xN.Item("name").InnerText)
            Next

            portsymbol.Clear()
            portname.Clear()
            ListBox5.Items.Clear()
            'PORTFOLIO SYMBOLS
            _xmlDocument.Load("portfolio.xml")
            ' Portfolio entries are grouped under an element named after the selected database, so
            ' changing numbase changes which entries load. A missing name or symbol child returns
            ' Nothing, and reading its InnerText throws.
            Dim xNode4 As XmlNodeList = _xmlDocument.GetElementsByTagName(database.Item(numbase))
            For Each xN As XmlNode In xNode4
                ListBox5.Items.Add(xN.Item("name").InnerText)
                portsymbol.Add(xN.Item("symbol").InnerText)
                portname.Add(xN.Item("name").InnerText)
            Next

            watchsymbol.Clear()
            watchname.Clear()
            ListBox6.Items.Clear()
            'WATCHLIST SYMBOLS
            _xmlDocument.Load("watchlist.xml")
            ' Same per-database grouping as the portfolio. watchsymbol and watchname stay aligned
            ' with the ListBox6 rows.
            Dim xNode5 As XmlNodeList = _xmlDocument.GetElementsByTagName(database.Item(numbase))
            For Each xN As XmlNode In xNode5
                ListBox6.Items.Add(xN.Item("name").InnerText)
                watchsymbol.Add(xN.Item("symbol").InnerText)
                watchname.Add(xN.Item("name").InnerText)
            Next

            tbook.Clear()
            tname.Clear()
            ListBox7.Items.Clear()
            _xmlDocument.Load("tradebook.xml")
            ' tbook and tname are filled in the same order as ListBox7, so a list box index maps
            ' to the same trade in both lists.
            Dim xNode9 As XmlNodeList = _xmlDocument.GetElementsByTagName(database.Item(numbase))
            For Each xN As XmlNode In xNode9
                tbook.Add(xN.Item("symbol").InnerText)
                tname.Add(xN.Item("name").InnerText)
                ListBox7.Items.Add(xN.Item("name").InnerText)
            Next

            buylist.Clear()
            buyname.Clear()
            ' ListBox2 and ListBox3 are only cleared here. The buylist entries go into buylist and
            ' buyname without being shown.
            ListBox2.Items.Clear()
            ListBox3.Items.Clear()
            'BUYLIST SYMBOLS
            _xmlDocument.Load("buylist.xml")
            Dim xNode7 As XmlNodeList = _xmlDocument.GetElementsByTagName(database.Item(numbase))
            For Each xN As XmlNode In xNode7
                buylist.Add(xN.Item("symbol").InnerText)
                buyname.Add(xN.Item("name").InnerText)
            Next

            ' Clears all chart state after the symbol lists change. ndata restarts as the opening
            ' text of a script array, and the four split chart end lists are emptied.
            normalchart.ndata = "var data = ["
            normalchart.normallist.Clear()
            compare = 0
            ncharts = -1
            clearsplitchart()
            splitchart1.endList.Clear()
            splitchart2.endList.Clear()
            splitchart3.endList.Clear()
            splitchart4.endList.Clear()
        Catch ex As Exception
            ' Every exception from any step lands here, including parse and index errors as well
            ' as missing files. The same message is always shown, and End then terminates the
            ' application.
            MsgBox("Missing files. Files index.txt, stock list, portfolio.xml, watchlist.xml and tradebook.xml" + vbCrLf + "are critical files. One or more of these are missing from the program directory." + vbCrLf + "This program needs to close. Please check the program directory.", MsgBoxStyle.Critical)
            End
        End Try
    End Function
End Class
