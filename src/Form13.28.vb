' Switches the active stock list when the user picks an exchange in ComboBox1, and opens other
' forms from toolbar buttons. The exchange handler finds the list file for the chosen name in
' database.xml and reloads the symbol and name lists and the autocomplete sources from that
' comma-separated file. It then picks a default index symbol and flag image, clears charts, alerts
' and selections, and selects the first stock. It refuses to switch while the progress bar is
' visible. The other handlers show Form2 on a fixed tab, Form8 with some tabs removed, or Form18.
Imports System.Math
Imports System.Drawing
Imports System.IO
Imports System.Xml
Imports Microsoft.VisualBasic

Partial Public Class Form13
    Inherits System.Windows.Forms.Form

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' Any exception is swallowed by the empty Catch, so a failure partway through leaves the
        ' lists cleared or partly loaded with no message.
        Try
            Dim selected As String = ComboBox1.SelectedItem

            ' A visible progress bar is the only signal checked for a running filter, and the
            ' handler returns before any list or file is touched.
            If ToolStripProgressBar1.Visible = True Then
                MsgBox("The stock filter is running. Please stop the stock filter or wait for it to complete before changing the stocklist.", MsgBoxStyle.Exclamation)
                ListBox4.SelectedIndex = 0
                ComboBox1.Focus()
                ComboBox1.SelectedText = ""
                Return
            End If
            ' The XML is reloaded from a relative path on every switch, so it resolves against the
            ' current working directory.
            _xmlDocument.Load("database.xml")
            Dim markets As XmlNodeList = _xmlDocument.GetElementsByTagName("exchange")
            For Each exchangenode As XmlNode In markets
                ' The comparison is exact and case-sensitive. If no exchange node matches,
                ' exchange keeps its previous value and the old file is read again.
                If String.Equals(selected, exchangenode("name").InnerText) = True Then
                    exchange = exchangenode("file").InnerText
                    Exit For
                End If
            Next
            ' franklinrank is emptied here but not refilled by this handler.
            stocksymbol.Clear()
            stockname.Clear()
            franklinrank.Clear()
            ListBox1.Items.Clear()
            ToolStripTextBox1.AutoCompleteCustomSource.Clear()
            TextBox1.AutoCompleteCustomSource.Clear()
            Dim MyCollection As New AutoCompleteStringCollection()
            ' File number 1 is fixed, so it must be closed before this handler can open it again.
            FileOpen(1, exchange, OpenMode.Input, OpenAccess.Default, OpenShare.Default)
            Try
            Do While Not EOF(1)
                ' Field 0 is the symbol and field 1 the name, so "ABC.AX,Abc Ltd" adds symbol
                ' "ABC.AX" and name "Abc Ltd". A line without a comma makes totalstring(1) throw,
                ' which closes the file in Finally and is then silently caught.
                Dim totalstring() As String = LineInput(1).Split(New Char() {","c})
                ' An empty first field, including a blank line, is treated as a corrupt file, and
                ' End terminates the whole application immediately.
                If totalstring(0) <> "" Then
                    ListBox1.Items.Add(totalstring(1))
                    ' ListBox1, stocksymbol and stockname are appended together so index i refers
                    ' to the same stock in all three.
                    stocksymbol.Add(totalstring(0))
                    stockname.Add(totalstring(1))
                    MyCollection.Add(totalstring(1))
                Else
                    MsgBox("The stocklist file, " & exchange & " is not found or is corrupted. This application needs to close.", MsgBoxStyle.Critical)
                    End
                End If
            Loop
            Finally
                ' Finally releases file number 1 even when parsing throws, so the next exchange
                ' switch can reopen it.
                FileClose(1)
            End Try
            ' Both text boxes get the same freshly built collection only after the whole file has
            ' loaded.
            ToolStripTextBox1.AutoCompleteCustomSource = MyCollection
            TextBox1.AutoCompleteCustomSource = MyCollection
            ' Both variables start as Nothing, and an exchange name with no matching Case leaves
            ' them that way.
            Dim defaultsymbol, defaultname As String
            ' Several exchanges share defaults: LISBON and SWISS both use ^N100, NYSE and OTCBB
            ' both use ^NYA, and NSE-ALL and NSE-100 both use ^NSEI.
            Select Case selected
                Case "ASX-Australia"
                    defaultsymbol = "^AXJO"
                    defaultname = "S&P ASX 200"
                    ToolStripButton13.Image = My.Resources.Australia
                Case "VIENNA-Austria"
                    defaultsymbol = "^ATX"
                    defaultname = "Austrian Traded Index"
                    ToolStripButton13.Image = My.Resources.Austria
                Case "BRUSSELS-Belgium"
                    defaultsymbol = "^BFX"
                    defaultname = "EURONEXT BEL-20"
                    ToolStripButton13.Image = My.Resources.Belgium
                Case "SAO PAULO-Brazil"
                    defaultsymbol = "^BVSP"
                    defaultname = "IBOVESPA"
                    ToolStripButton13.Image = My.Resources.Brazil
                Case "TORONTO-Canada"
                    defaultsymbol = "^GSPTSE"
                    defaultname = "S&P/TSX Composite index"
                    ToolStripButton13.Image = My.Resources.Canada
                Case "SHANGHAI-China"
                    defaultsymbol = "000001.SS"
                    defaultname = "SSE Composite Index"
                    ToolStripButton13.Image = My.Resources.China
                Case "COPENHAGEN-Denmark"
                    defaultsymbol = "^OMXCBPI"
                    defaultname = "OMX Copenhagen Benchmark"
                    ToolStripButton13.Image = My.Resources.Denmark
                Case "PARIS-France"
                    defaultsymbol = "^FCHI"
                    defaultname = "CAC 40"
                    ToolStripButton13.Image = My.Resources.France
                Case "FRANKFURT-Germany"
                    defaultsymbol = "^GDAXI"
                    defaultname = "DAX"
                    ToolStripButton13.Image = My.Resources.Germany
                Case "HKEX-Hong Kong"
                    defaultsymbol = "^HSI"
                    defaultname = "HANG SENG INDEX"
                    ToolStripButton13.Image = My.Resources.Hong_Kong
                Case "NSE-ALL"
                    defaultsymbol = "^NSEI"
                    defaultname = "NIFTY 50"
                    ToolStripButton13.Image = My.Resources.India
                Case "JAKARTA-Indonesia"
                    defaultsymbol = "^JKSE"
                    defaultname = "Composite Index"
                    ToolStripButton13.Image = My.Resources.Indonesia
                Case "TEL AVIV-Israel"
                    defaultsymbol = "^TA125.TA"
                    defaultname = "TEL AVIV TA-125 IND"
                    ToolStripButton13.Image = My.Resources.Israel
                Case "MILAN-Italy"
                    defaultsymbol = "FTSEMIB.MI"
                    defaultname = "FTSE MIB Index"
                    ToolStripButton13.Image = My.Resources.Italy
                Case "KLS-Malaysia"
                    defaultsymbol = "^KLSE"
                    defaultname = "FTSE BUR MAL KLCI"
                    ToolStripButton13.Image = My.Resources.Malaysia
                Case "AMSTERDAM-Netherlands"
                    defaultsymbol = "^AEX"
                    defaultname = "AEX"
                    ToolStripButton13.Image = My.Resources.Netherlands
                Case "NZE-New Zealand"
                    defaultsymbol = "^NZ50"
                    defaultname = "NZX 50 INDEX GROSS"
                    ToolStripButton13.Image = My.Resources.New_Zealand
                Case "OSLO-Norway"
                    defaultsymbol = "^OSEAX"
                    defaultname = "OSLO EXCH ALL SHARE"
                    ToolStripButton13.Image = My.Resources.Norway
                Case "LISBON-Portugal"
                    defaultsymbol = "^N100"
                    defaultname = "EURONEXT 100"
                    ToolStripButton13.Image = My.Resources.Portugal
                Case "SES-Singapore"
                    defaultsymbol = "^STI"
                    defaultname = "STI Index"
                    ToolStripButton13.Image = My.Resources.Singapore
                Case "MADRID-CATS"
                    defaultsymbol = "^IBEX"
                    defaultname = "IBEX 35"
                    ToolStripButton13.Image = My.Resources.Spain
                Case "STOCKHOLM-Sweden"
                    defaultsymbol = "^OMXSPI"
                    defaultname = "OMX Stockholm_PI"
                    ToolStripButton13.Image = My.Resources.Sweden
                Case "SWISS-Switzerland"
                    defaultsymbol = "^N100"
                    defaultname = "EURONEXT 100"
                    ToolStripButton13.Image = My.Resources.Switzerland
                Case "TAIWAN"
                    defaultsymbol = "^TWII"
                    defaultname = "TSEC weighted index"
                    ToolStripButton13.Image = My.Resources.Taiwan
                Case "LSE-UK"
                    defaultsymbol = "^FTSE"
                    defaultname = "FTSE 100"
                    ToolStripButton13.Image = My.Resources.UK
                Case "NYSE-US"
                    defaultsymbol = "^NYA"
                    defaultname = "NYSE COMPOSITE"
                    ToolStripButton13.Image = My.Resources.US
                Case "OTCBB-OTC Market"
                    defaultsymbol = "^NYA"
                    defaultname = "NYSE COMPOSITE"
                    ToolStripButton13.Image = My.Resources.US
                Case "NSE-100"
                    defaultsymbol = "^NSEI"
                    defaultname = "NIFTY 50"
                    ToolStripButton13.Image = My.Resources.India
                Case "BSE-ALL"
                    defaultsymbol = "^BSESN"
                    defaultname = "BSE Sensitive"
                    ToolStripButton13.Image = My.Resources.India
                Case "S&P 500-US"
                    defaultsymbol = "^GSPC"
                    defaultname = "S&P 500"
                    ToolStripButton13.Image = My.Resources.US
                Case "NASDAQ-US"
                    defaultsymbol = "^IXIC"
                    defaultname = "NASDAQ Composite"
                    ToolStripButton13.Image = My.Resources.US
                Case "AMEX-US"
                    defaultsymbol = "^XAX"
                    defaultname = "AMEX COMPOSITE INDEX"
                    ToolStripButton13.Image = My.Resources.US
                Case "Mutual Funds India"
                    defaultsymbol = "0P00005VDC.BO"
                    defaultname = "Franklin India Prima Fund Growth"
                    ToolStripButton13.Image = My.Resources.India
            End Select
            ' The old chart, alerts and selection are cleared before any new current symbol is
            ' set.
            clearnormallist(1) 'clear the normal list
            clearsplitchart()
            clearAlerts()
            clearselect()
            ' Both browsers are sized from WebBrowser2, so a 835 by 575 control gives a 800 by 500
            ' loading page.
            WebBrowser2.DocumentText = ChartPageBuilder.loading(WebBrowser2.Width - 35, WebBrowser2.Height - 75, chartcolor)
            WebBrowser4.DocumentText = ChartPageBuilder.loading(WebBrowser2.Width - 35, WebBrowser2.Height - 75, chartcolor)

            ' In Visual Basic, Nothing compares equal to "", so an unmatched exchange skips this
            ' block and no stock is selected.
            If defaultsymbol <> "" Then
                ' currentname and currentsymbol are set before the selection changes, so code
                ' reacting to the new selection sees the index values. If the file had no rows,
                ' index 0 throws and the outer Catch hides it.
                fundamental = 0
                currentname = defaultname
                currentsymbol = defaultsymbol
                ListBox1.SelectedIndex = 0
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Opens the shared Form2 instance on its fourth tab, since tab indices are zero-based.
    ''' </summary>
    Private Sub ToolStripButton11_Click(sender As Object, e As EventArgs) Handles ToolStripButton11.Click
        Try
            Form2.Show()
            Form2.TabControl1.SelectTab(3)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Same as the previous handler but selects the third tab of Form2.
    ''' </summary>
    Private Sub ToolStripButton12_Click(sender As Object, e As EventArgs) Handles ToolStripButton12.Click
        Try
            Form2.Show()
            Form2.TabControl1.SelectTab(2)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Clicking the flag image set for the exchange opens Form2 on its fifth tab.
    ''' </summary>
    Private Sub ToolStripButton13_Click(sender As Object, e As EventArgs) Handles ToolStripButton13.Click
        Try
            Form2.Show()
            Form2.TabControl1.SelectTab(4)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Form8 is shown first, then given the current database entry, and three tab pages are removed
    ''' on every click.
    ''' </summary>
    Private Sub ToolStripButton10_Click(sender As Object, e As EventArgs) Handles ToolStripButton10.Click
        Try
            Form8.Show()
            Form8.dbase = database(numbase)
            Form8.TabControl1.TabPages.Remove(Form8.TabPage1)
            Form8.TabControl1.TabPages.Remove(Form8.TabPage2)
            Form8.TabControl1.TabPages.Remove(Form8.TabPage5)
            ' The fourth tab page is removed only when numbase is 0.
            If numbase = 0 Then
                Form8.TabControl1.TabPages.Remove(Form8.TabPage4)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the other toolbar handlers, this call is not wrapped in Try, so an exception from
    ''' Form18 propagates.
    ''' </summary>
    Private Sub ToolStripButton15_Click(sender As Object, e As EventArgs) Handles ToolStripButton15.Click
        Form18.Show()
    End Sub
End Class
