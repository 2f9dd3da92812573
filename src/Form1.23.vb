' Handles the main form's toolbar and stock-list behaviour: it enables or disables toolbar buttons
' and sizes the side panel, looks up typed stock names, reloads the stock list when another
' exchange is picked, and draws a marker icon in grid row headers. The exchange combo box handler
' is the one that fills the shared stocksymbol and stockname lists, ListBox1 and the autocomplete
' sources, all in the same row order. The search button relies on that order, because it turns a
' stockname position straight into a ListBox1 index. The combo box handler also charts a default
' index for the chosen exchange and refuses to switch while the stock filter's progress bar is
' visible.
Imports System.IO
Imports System.IO.Compression
Imports System.Xml
Imports MetaLib
Imports System.Runtime.InteropServices
Imports System.Security.Permissions
Imports System.DirectoryServices
Imports System.Drawing.Printing
Imports XYChartNet
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ToolStripDropDownButton1 As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ToolStripDropDownButton2 As System.Windows.Forms.ToolStripDropDownButton
    ''' <summary>
    ''' Index of the last exchange the combo box handler accepted, used to put the selection back
    ''' when a switch is refused; -1 means none has been accepted yet, so nothing is restored.
    ''' </summary>
    Private lastExchangeIndex As Integer = -1

    ''' <summary>
    ''' Mode 1 greys out the action buttons, mode 2 re-enables them together with ToolStripButton13,
    ''' and mode 3 also disables the chart and DataGridView2; any other n only recolours and
    ''' resizes. Errors are swallowed and the function returns Nothing.
    ''' </summary>
    Public Function showstrip(ByVal n As Integer)
        Try
            ToolStrip2.BackColor = Color.FromArgb(211, 211, 211)
            Panel1.BackColor = Color.FromArgb(211, 211, 211)
            If n = 1 Then
                ToolStripButton25.Enabled = False
                ToolStripButton29.Enabled = False
                ToolStripButton33.Enabled = False
                ToolStripButton40.Enabled = False
                ToolStripButton41.Enabled = False
                ToolStripDropDownButton1.Enabled = False
                ToolStripDropDownButton2.Enabled = False
                ' The panel sits 230 pixels right of ListBox1's right edge; with ListBox1.Left 10
                ' and Width 200 it lands at 440.
                Panel1.Left = ListBox1.Left + ListBox1.Width + 230
                Panel1.BringToFront()
            ElseIf n = 2 Then
                ToolStripButton13.Enabled = True
                ToolStripButton25.Enabled = True
                ToolStripButton29.Enabled = True
                ToolStripButton33.Enabled = True
                ToolStripButton40.Enabled = True
                ToolStripButton41.Enabled = True
                ToolStripDropDownButton1.Enabled = True
                ToolStripDropDownButton2.Enabled = True
                Panel1.Left = ListBox1.Left + ListBox1.Width + 230
                Panel1.BringToFront()
            ElseIf n = 3 Then
                ToolStripButton25.Enabled = False
                ToolStripButton29.Enabled = False
                ToolStripButton33.Enabled = False
                ToolStripButton40.Enabled = False
                ToolStripButton41.Enabled = False
                ToolStripDropDownButton1.Enabled = False
                ToolStripDropDownButton2.Enabled = False
                Panel1.Left = ListBox1.Left + ListBox1.Width + 230
                XyChartNETCtl.Enabled = False
                DataGridView2.Enabled = False
                Panel1.BringToFront()
            End If
            ' Runs for every n and stretches the panel up to ListBox5 with 10 and 15 pixel gaps;
            ' for a client width of 1200, Left 440 and ListBox5 width 150 this gives
            ' 1200-440-10-150-15 = 585.
            Panel1.Width = Me.ClientRectangle.Width - Panel1.Left - 10 - ListBox5.Width - 15
        Catch ex As Exception
        End Try
    End Function


    ''' <summary>
    ''' Searches stockname in order for an exact, case-sensitive match of the typed text. Because
    ''' ListBox1 was filled in the same order, the match position doubles as the list index; with
    ''' stockname A, B, C and the text "C", m stops at 2.
    ''' </summary>
    Private Sub ToolStripButton22_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton22.Click
        Dim position As Object
        Dim found As Integer = 0
        Dim m As Integer = 0

        Try
            For Each stockItem As Object In stockname
                If Object.Equals(ToolStripTextBox1.Text, stockItem) Then
                    ' position is only assigned here, so it is read only when found is 1.
                    position = m
                    found = 1
                    Exit For
                Else
                    m = m + 1
                End If
            Next

            If found = 1 Then
                ToolStripTextBox1.Text = ""
                ' Selecting the row raises ListBox1's own selection handling; the text box is
                ' cleared first so it is empty afterwards.
                ListBox1.SelectedIndex = position

            Else
                ' No match hands the text and the current exchange to Form2 so the name can be
                ' looked up there.
                Form2.TextBox1.Text = ToolStripTextBox1.Text
                Form2.exch = ComboBox1.SelectedItem
                Form2.Show()
                Form2.BringToFront()
            End If
        Catch ex As Exception
        End Try
    End Sub


    Private Sub ToolStripTextBox1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripTextBox1.GotFocus
        ToolStripTextBox1.ForeColor = Color.Black
        ' Focusing the box always wipes its text, including anything typed earlier.
        ToolStripTextBox1.Text = Nothing
    End Sub


    Private Sub ToolStripTextBox1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ToolStripTextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter
                ' Enter runs the same search as the button, with the key event passed on as plain
                ' EventArgs.
                Call ToolStripButton22_Click(Me, e)
        End Select
    End Sub

    ''' <summary>
    ''' Reloads everything tied to the chosen exchange: the file path from database.xml, then the
    ''' symbol and name lists, ListBox1 and the autocomplete sources, then the default index chart.
    ''' Any exception is shown in a message box instead of being raised.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        Try
            Dim exchangename As String
            Dim default_symbol As String
            Dim default_name As String

            exchangename = ComboBox1.SelectedItem

            ' A visible progress bar means the stock filter is running, and the list it works from
            ' must not change under it.
            If ToolStripProgressBar1.Visible = True Then
                MsgBox("The stock filter is running. Please stop the stock filter or wait for it to complete before changing the stocklist.", MsgBoxStyle.Exclamation)
                ListBox4.SelectedIndex = 0
                ' The handler is detached while the old index is restored so that the restore does
                ' not re-enter this method and show the message again.
                RemoveHandler ComboBox1.SelectedIndexChanged, AddressOf ComboBox1_SelectedIndexChanged
                If lastExchangeIndex >= 0 Then ComboBox1.SelectedIndex = lastExchangeIndex
                AddHandler ComboBox1.SelectedIndexChanged, AddressOf ComboBox1_SelectedIndexChanged
                ComboBox1.Focus()
                ComboBox1.SelectedText = ""
                XyChartNETCtl.Focus()
                Exit Sub
            End If
            ' Recorded only after the running-filter check, so a refused switch never becomes the
            ' index to restore.
            lastExchangeIndex = ComboBox1.SelectedIndex
            _xmlDocument.Load("database.xml")
            Dim xmlNodes As XmlNodeList = _xmlDocument.GetElementsByTagName("exchange")
            For Each xmlNode As XmlNode In xmlNodes
                ' The first exchange element whose name child matches wins. With no match,
                ' exchange keeps the file of the previous exchange.
                If String.Equals(exchangename, xmlNode.Item("name").InnerText) Then
                    exchange = xmlNode.Item("file").InnerText
                    Exit For
                End If
            Next
            stocksymbol.Clear()
            stockname.Clear()
            ' franklinrank is emptied here but not refilled by this method.
            franklinrank.Clear()
            ListBox1.Items.Clear()
            ToolStripTextBox1.AutoCompleteCustomSource.Clear()
            ToolStripTextBox2.AutoCompleteCustomSource.Clear()

            Dim m_DataListCollection As New AutoCompleteStringCollection()
            ' File number 1 is fixed, so the Finally block must close it before any other code can
            ' reuse that number.
            FileOpen(1, exchange, OpenMode.Input)
            Try
            Do Until EOF(1)
                ' Each line is symbol,name. A line with no comma has no str(1), and the resulting
                ' exception reaches the outer Catch.
                Dim str() As String = LineInput(1).Split(",")
                If str(0) <> "" Then
                    ListBox1.Items.Add(str(1))

                    stocksymbol.Add(str(0))
                    stockname.Add(str(1))
                    m_DataListCollection.Add(str(1))

                Else
                    ' An empty line, or one beginning with a comma, ends the whole application
                    ' through End after this message.
                    MsgBox("The stocklist file, " + exchange + " is not found or is corrupted. This application needs to close.", MsgBoxStyle.Critical)
                    End
                End If

            Loop
            ' One collection object is shared by all five search boxes, so they offer identical
            ' suggestions.
            ToolStripTextBox1.AutoCompleteCustomSource = m_DataListCollection
            ToolStripTextBox2.AutoCompleteCustomSource = m_DataListCollection
            ToolStripTextBox3.AutoCompleteCustomSource = m_DataListCollection
            ToolStripTextBox4.AutoCompleteCustomSource = m_DataListCollection
            ToolStripTextBox5.AutoCompleteCustomSource = m_DataListCollection
            Finally
                FileClose(1)
            End Try

            'default symbol
            Select Case exchangename
                Case "ASX-Australia"
                    default_symbol = "^AXJO"
                    default_name = "S&P ASX 200"
                    ToolStripButton13.Image = My.Resources.Australia
                Case "VIENNA-Austria"
                    default_symbol = "^ATX"
                    default_name = "Austrian Traded Index"
                    ToolStripButton13.Image = My.Resources.Austria
                Case "BRUSSELS-Belgium"
                    default_symbol = "^BFX"
                    default_name = "EURONEXT BEL-20"
                    ToolStripButton13.Image = My.Resources.Belgium
                Case "SAO PAULO-Brazil"
                    default_symbol = "^BVSP"
                    default_name = "IBOVESPA"
                    ToolStripButton13.Image = My.Resources.Brazil
                Case "TORONTO-Canada"
                    default_symbol = "^GSPTSE"
                    default_name = "S&P/TSX Composite index"
                    ToolStripButton13.Image = My.Resources.Canada
                Case "SHANGHAI-China"
                    default_symbol = "000300.SS"
                    default_name = "CSI 300 Index"
                    ToolStripButton13.Image = My.Resources.China
                Case "COPENHAGEN-Denmark"
                    default_symbol = "OMXC20.CO"
                    default_name = "OMX COPENHAGEN"
                    ToolStripButton13.Image = My.Resources.Denmark
                Case "PARIS-France"
                    default_symbol = "^FCHI"
                    default_name = "CAC 40"
                    ToolStripButton13.Image = My.Resources.France
                Case "FRANKFURT-Germany"
                    default_symbol = "^GDAXI"
                    default_name = "DAX"
                    ToolStripButton13.Image = My.Resources.Germany
                Case "HKEX-Hong Kong"
                    default_symbol = "^HSI"
                    default_name = "HANG SENG INDEX"
                    ToolStripButton13.Image = My.Resources.Hong_Kong
                Case "NSE-ALL"
                    default_symbol = "^NSEI"
                    default_name = "CNX NIFTY"
                    ToolStripButton13.Image = My.Resources.India
                Case "JAKARTA-Indonesia"
                    default_symbol = "^JKSE"
                    default_name = "Composite Index"
                    ToolStripButton13.Image = My.Resources.Indonesia
                Case "TEL AVIV-Israel"
                    default_symbol = "^TA100"
                    default_name = "TEL AVIV TA-100 IND"
                    ToolStripButton13.Image = My.Resources.Israel
                Case "MILAN-Italy"
                    default_symbol = "ITSTAR.MI"
                    default_name = "FTSE ITALIA STAR"
                    ToolStripButton13.Image = My.Resources.Italy
                Case "KLS-Malaysia"
                    default_symbol = "^KLSE"
                    default_name = "FTSE BUR MAL KLCI"
                    ToolStripButton13.Image = My.Resources.Malaysia
                Case "AMSTERDAM-Netherlands"
                    default_symbol = "^AEX"
                    default_name = "AEX"
                    ToolStripButton13.Image = My.Resources.Netherlands
                Case "NZE-New Zealand"
                    default_symbol = "^NZ50"
                    default_name = "NZX 50 INDEX GROSS"
                    ToolStripButton13.Image = My.Resources.New_Zealand
                Case "OSLO-Norway"
                    default_symbol = "^OSEAX"
                    default_name = "OSLO EXCH ALL SHARE"
                    ToolStripButton13.Image = My.Resources.Norway
                Case "LISBON-Portugal"
                    default_symbol = "PSI20.LS"
                    default_name = "PSI 20"
                    ToolStripButton13.Image = My.Resources.Portugal
                Case "SES-Singapore"
                    default_symbol = "^STI"
                    default_name = "STI Index"
                    ToolStripButton13.Image = My.Resources.Singapore
                Case "MADRID-CATS"
                    default_symbol = "^IBEX"
                    default_name = "IBEX 35"
                    ToolStripButton13.Image = My.Resources.Spain
                Case "STOCKHOLM-Sweden"
                    default_symbol = "^OMXSPI"
                    default_name = "OMX Stockholm_PI"
                    ToolStripButton13.Image = My.Resources.Sweden
                Case "SWISS-Switzerland"
                    default_symbol = "^N100"
                    default_name = "EURONEXT 100"
                    ToolStripButton13.Image = My.Resources.Switzerland
                Case "TAIWAN"
                    default_symbol = "^TWII"
                    default_name = "TSEC weighted index"
                    ToolStripButton13.Image = My.Resources.Taiwan
                Case "LSE-UK"
                    default_symbol = "^FTSE"
                    default_name = "FTSE 100"
                    ToolStripButton13.Image = My.Resources.UK
                Case "NYSE-US"
                    default_symbol = "^NYA"
                    default_name = "NYSE COMPOSITE"
                    ToolStripButton13.Image = My.Resources.US
                Case "OTCBB-OTC Market"
                    default_symbol = "^NYA"
                    default_name = "NYSE COMPOSITE"
                    ToolStripButton13.Image = My.Resources.US
                Case "NSE-100"
                    default_symbol = "^NSEI"
                    default_name = "NIFTY 50"
                    ToolStripButton13.Image = My.Resources.India
                Case "BSE-ALL"
                    default_symbol = "^BSESN"
                    default_name = "BSE Sensitive"
                    ToolStripButton13.Image = My.Resources.India
                Case "S&P 500-US"
                    default_symbol = "^GSPC"
                    default_name = "S&P 500"
                    ToolStripButton13.Image = My.Resources.US
                Case "NASDAQ-US"
                    default_symbol = "^IXIC"
                    default_name = "NASDAQ Composite"
                    ToolStripButton13.Image = My.Resources.US
                Case "AMEX-US"
                    default_symbol = "^XAX"
                    default_name = "AMEX COMPOSITE INDEX"
                    ToolStripButton13.Image = My.Resources.US
                ' An unlisted exchange leaves default_symbol as Nothing. VB treats Nothing as
                ' equal to an empty string, so the test below fails and no chart is drawn.
                Case Else

            End Select
            If (default_symbol <> "") Then
                createcharts(default_symbol, default_name)
            End If

            XyChartNETCtl.Focus()
        Catch ex As Exception
            MsgBox("Unable to load the stocklist " & exchange & ". " & ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Paints a row icon in the header of each row whose third column is not a single space.
    ''' Painting errors are ignored so that one bad row cannot interrupt drawing the grid.
    ''' </summary>
    Private Sub DataGridView1_RowPostPaint(ByVal sender As Object, ByVal e As DataGridViewRowPostPaintEventArgs) Handles DataGridView1.RowPostPaint
        Try
            ' An empty cell gives Nothing, which VB compares as an empty string, so it differs
            ' from " " and still gets the icon.
            Dim Val As String = DataGridView1.Rows(e.RowIndex).Cells(2).Value
            If Val <> " " Then
                ' The 16-pixel icon sits a sixth of the header width in and is centred vertically;
                ' a 22-pixel row gives a top offset of (22-16)/2 = 3.
                e.Graphics.DrawIcon(My.Resources.row, e.RowBounds.X + DataGridView1.RowHeadersWidth / 6, e.RowBounds.Y + (DataGridView1.Rows(e.RowIndex).Height - 16) / 2)

            End If
            ' Reset on every row paint, so the header padding stays at 3 whatever else changes it.
            DataGridView1.RowHeadersDefaultCellStyle.Padding = New Padding(3)
        Catch ex As Exception

        End Try
    End Sub

End Class
