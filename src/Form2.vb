' Manages the stock list files and the default settings kept in database.xml and index.xml, with
' one tab per task: search and open a stock, delete stocks from the list, pick the default index,
' pick the default stock list, and pick a country that sets both defaults. createlist reads the
' current list file, whose path it keeps in newexch, into the parallel stocksymbol and stockname
' lists, which the local search matches against. The remote search sends the typed text to the
' Yahoo Finance search service and turns its JSON reply into XML rows. The open, add and delete
' handlers read the file named by newexch, so createlist must have run first. Each handler then
' pushes its result into Form1 or Form13, whichever is visible, and the single XmlDocument xd is
' reloaded from disk before every use.
Imports System.IO
Imports System.IO.DirectoryInfo
Imports System.Net
Imports System.Text.RegularExpressions
Imports System.Xml
Public Class Form2

    ''' <summary>
    ''' Parallel lists: entry i of stockname and entry i of stocksymbol come from the same line of
    ''' the list file. Only createlist fills them, and it clears both together so they keep the same
    ''' length.
    ''' </summary>
    Dim stockname As New ArrayList
    Dim stocksymbol As New ArrayList

    ''' <summary>
    ''' Runs on every activation. Setting the hint text raises TextChanged, so the grid is rebuilt
    ''' with the hint text as the search pattern. Focus goes to Button1 rather than the box, so the
    ''' hint stays in place until the user clicks, focuses or types in the box.
    ''' </summary>
    Private Sub Form2_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Button1.Focus()
        TextBox1.ForeColor = Color.LightGray
        TextBox1.Text = "Type stock name"
    End Sub

    ''' <summary>
    ''' Entering the search tab reloads the list, so stocks added or deleted on other tabs are
    ''' picked up. It also switches back to local search and reruns it with the current text.
    ''' </summary>
    Private Sub TabPage1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPage1.Enter
        Me.Text = "Search Stocklist"
        createlist()
        RadioButton1.Checked = True
        TextBox1_TextChanged(Me, e)
    End Sub

    ''' <summary>
    ''' keydown is reset so that the first keystroke after loading clears the hint. Any exception
    ''' here is swallowed, which skips the remaining steps.
    ''' </summary>
    Private Sub Form2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim u As Integer = 0
        Dim structvar As New List(Of Stringvalue3)
        Try
            keydown = 0
            Me.Text = "Search Stocklist"
            createlist()
            ' Six blank rows match the six-result cap used by the search, so the grid shows the
            ' same number of rows before and after a search. The blank rows also give the grid its
            ' columns, which the width setting below needs.
            While u < 6
                structvar.Add(New Stringvalue3(" ", " "))
                u += 1
            End While
            DataGridView1.DataSource = structvar
            DataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            DataGridView1.CurrentCell.Selected = False
            DataGridView1.Columns(0).Width = (0.3 * (DataGridView1.Width))
            TextBox1.Select(0, 0)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The " " test tells a real result from a padding row, because every padding row has a single
    ''' space in column 1. The add button is enabled only in remote mode, since local results
    ''' already come from the list file.
    ''' </summary>
    Private Sub DataGridView1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        Try
            DataGridView1.CurrentRow.Selected = True
            If DataGridView1.CurrentRow.Cells(1).Value <> " " Then
                Button1.Enabled = True

                If RadioButton2.Checked = True Then
                    Button3.Enabled = True
                Else
                    Button3.Enabled = False
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub


    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The box is about to be cleared, which rebuilds the grid. Selection and both buttons are
    ''' reset first so they do not refer to a row that will be replaced.
    ''' </summary>
    Private Sub TextBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Click
        Try
            DataGridView1.CurrentCell.Selected = False
            DataGridView1.CurrentRow.Selected = False
            Button1.Enabled = False
            Button3.Enabled = False
            TextBox1.Text = Nothing
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Cleared at the start of every search. In local mode it holds the positions in stocksymbol
    ''' that are already shown, so the name pass can skip them. In remote mode it holds the symbol
    ''' seen at each child node, so repeats can be detected.
    ''' </summary>
    Dim searchindex As New ArrayList
    Dim input As String = ""
    Dim output As String = ""
    ''' <summary>
    ''' Shared by every XML handler. Each one calls Load before reading, so nothing left over from
    ''' an earlier call is used.
    ''' </summary>
    Dim xd As New System.Xml.XmlDocument()
    Public exch As String
    ''' <summary>
    ''' Path of the stock list file in use. createlist sets it, and it keeps its value between
    ''' calls. Button1, Button3, TabPage2 and Button4 read or write the file it names.
    ''' </summary>
    Dim newexch As String


    ''' <summary>
    ''' Each line of the chosen file is split on commas into a symbol (field 0) and a name (field
    ''' 1). For example, "INFY.NS,Infosys" adds "INFY.NS" and "Infosys". A line without a comma
    ''' throws when x(1) is read, so control jumps to the Catch, which closes the file and leaves
    ''' the lists filled only up to that line.
    ''' </summary>
    Function createlist()
        Dim c As Integer = 0
        Try

            Dim exch As String = Form13.exchange
            ' database.xml is reloaded on every call, so a default changed on the stock list or
            ' country tab is seen here, but only when Form13.exchange is empty.
            xd.Load("database.xml")
            Dim nodeList As System.Xml.XmlNodeList
            nodeList = xd.GetElementsByTagName("exchange")

            ' Form13.exchange wins when set, on the first call too. Otherwise the exchange flagged
            ' default in database.xml is used. If none is flagged, newexch keeps its value from an
            ' earlier call, and an empty value falls back to NSE_100.
            If exch = "" Then
                For Each node As System.Xml.XmlNode In nodeList
                    ' Under late binding the element text is compared as a number with 1. Text
                    ' that is not numeric throws, and an exchange node with no default child gives
                    ' a null reference; both cases end in the Catch.
                    If node.Item("default").InnerText = 1 Then
                        newexch = node.Item("file").InnerText
                    End If
                Next
            End If
            If exch <> "" Then
                newexch = exch
            ElseIf newexch = "" Then
                ' Relative path, resolved against the current directory in the same way as
                ' database.xml and index.xml.
                newexch = "Database\NSE_100.txt"
            End If
            stocksymbol.Clear()
            stockname.Clear()
            ' Every file read in this form uses file number 1. Opening a number that is still open
            ' throws, so each reader closes it on both the normal path and the Catch path.
            FileOpen(1, newexch, OpenMode.Input)
            While Not EOF(1)
                Dim x As String() = LineInput(1).Split(",")
                ' Lines with an empty first field, such as blank lines, are skipped, so the list
                ' indexes can be lower than the file's line numbers.
                If x(0) <> "" Then
                    stocksymbol.Add(x(0))
                    stockname.Add(x(1))
                End If
            End While
            FileClose(1)
        Catch ex As Exception
            FileClose(1)
            MsgBox("Unable to open file stock.txt. Possibly some error in the list.")
        End Try
    End Function

    ''' <summary>
    ''' Opens the selected stock in whichever calling form is visible. When the symbol is in the
    ''' list file, its line position is used as that form's ListBox1 index. When it is not, as with
    ''' a remote result, the symbol and name are passed on directly: to Form1.createcharts, or to
    ''' Form13's fields followed by one of its background workers. The form disables itself first so
    ''' no second click arrives while this runs.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Dim pos As Object
        ' Cells 0 and 1 of the current row are read as symbol and name.
        Dim a As Object = DataGridView1.CurrentRow.Cells(0).Value
        Dim b As Object = DataGridView1.CurrentRow.Cells(1).Value
        Dim currentrow As Integer = DataGridView1.CurrentCell.RowIndex
        Dim flag As Integer = 0
        Dim index As Integer = 0
        Try

            Me.Enabled = False
            FileOpen(1, newexch, OpenMode.Input)
            While Not EOF(1)
                Dim x As String() = LineInput(1).Split(",")
                ' Object.Equals gives an exact, case-sensitive match on the first field. index
                ' counts every line read, blank lines included, so a symbol on the third line
                ' gives pos = 2.
                If Object.Equals(a, x(0)) Then
                    pos = index
                    flag = 1
                    Exit While
                Else
                    index += 1
                End If
            End While
            FileClose(1)

            If Form1.Visible = True Then

                If flag = 1 Then
                    Form1.ListBox1.SelectedIndex = pos
                Else

                    ' A return value of 1 from createcharts is the only case that triggers
                    ' clearselect.
                    Dim z As Object = Form1.createcharts(a, b)
                    If z = 1 Then
                        Form1.clearselect()
                    End If
                End If
                Close()
                Form1.Refresh()
            ElseIf Form13.Visible = True Then
                If flag = 1 Then
                    Form13.ListBox1.SelectedIndex = pos
                Else
                    ' currentname is assigned again after clearselect, so b is the value left in
                    ' place whatever that call does.
                    Form13.currentname = b
                    Form13.currentsymbol = a
                    Form13.suplevel = 0
                    ' fundamental = 1 starts BackgroundWorker10; any other value starts
                    ' BackgroundWorker3. RunWorkerAsync throws if the worker is still busy, which
                    ' lands in the Catch, shows the message and closes the form.
                    If Form13.fundamental = 1 Then
                        Form13.BackgroundWorker10.RunWorkerAsync()
                    Else
                        Form13.BackgroundWorker3.RunWorkerAsync()
                    End If
                    Form13.clearselect()
                    Form13.currentname = b
                End If
                Close()
                Form13.Refresh()
            End If
        Catch ex As Exception
            FileClose(1)
            MsgBox("Unable to open file stock.txt. Possibly some error in the list.")
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Focusing the box removes the gray hint. Clearing Text raises TextChanged, which rebuilds the
    ''' grid with an empty pattern.
    ''' </summary>
    Private Sub TextBox1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.GotFocus
        TextBox1.ForeColor = Color.Black
        TextBox1.Text = Nothing
    End Sub

    ''' <summary>
    ''' Rebuilds the result grid from the box text. In local mode the text is a case-insensitive
    ''' regular expression, tried first against every symbol and then against every name, with at
    ''' most six rows and no stock shown twice. For example, with symbols [TATAMOTORS, INFY], names
    ''' [Tata Motors, Infosys] and the text "tat", the symbol pass adds row 0 and the name pass
    ''' skips it, giving one row and five blanks. An empty pattern matches everything, so the first
    ''' six symbols are shown.
    ''' </summary>
    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        Dim z As New List(Of Stringvalue3)
        Dim zz As New List(Of Stringvalue4)
        Dim myRegex As Match
        Dim searchString As String = ""
        Dim print As Integer = 0
        Dim index As Integer = 0
        Dim ary As Integer = 0
        Dim mat As Integer = 0
        Dim y As Integer = 0
        Dim http As Integer = 0
        ' searchindex is cleared and the buttons are disabled because every row is about to be
        ' replaced, so no earlier selection stays valid.
        searchindex.Clear()
        Button1.Enabled = False
        Button3.Enabled = False
        Try

            If RadioButton1.Checked Then
                For Each a In stocksymbol
                    ' The text is used as a pattern, not as literal text. An invalid pattern such
                    ' as "(" throws, the outer Catch swallows it, and the grid keeps its previous
                    ' rows.
                    myRegex = Regex.Match(a, TextBox1.Text, RegexOptions.IgnoreCase)

                    If myRegex.Success And print < 6 Then
                        z.Add(New Stringvalue3(stocksymbol(index), stockname(index)))
                        searchindex.Add(index)
                        print += 1
                    End If
                    index += 1
                Next


                ' ary follows the position in stockname just as index did for stocksymbol, which
                ' works because the two lists are parallel. A name match is added only if its
                ' position is not already in searchindex.
                For Each b In stockname
                    myRegex = Regex.Match(b, TextBox1.Text, RegexOptions.IgnoreCase)
                    If myRegex.Success And print < 6 Then
                        mat = 0
                        For Each m In searchindex
                            If m = ary Then
                                mat = 1
                                Exit For
                            End If
                        Next
                        If mat = 0 Then
                            z.Add(New Stringvalue3(stocksymbol(ary), stockname(ary)))
                            searchindex.Add(ary)
                            print += 1
                        End If
                    End If
                    ary += 1
                Next

                ' Pads to six rows so the grid keeps its height and the blank rows can be told
                ' apart by their " " value.
                Do While print < 6
                    z.Add(New Stringvalue3(" ", " "))
                    print += 1
                Loop

                DataGridView1.DataSource = z
                DataGridView1.Columns(0).Width = (0.3 * (DataGridView1.Width))
            End If

            ' Remote mode. An empty box returns at once, leaving the previous rows and skipping
            ' the AutoSize step. EscapeDataString percent-encodes the text, so "tata motors" is
            ' sent as "tata%20motors".
            If RadioButton2.Checked Then
                searchString = TextBox1.Text
                If searchString = "" Then Return
                searchString = Uri.EscapeDataString(searchString)

                DataGridView1.Columns(0).Width = (0.25 * (DataGridView1.Width))
                DataGridView1.Columns(1).Width = (0.4 * (DataGridView1.Width))

                Dim hwrequest As System.Net.HttpWebRequest
                Dim hwresponse As System.Net.HttpWebResponse
                Dim sreader As StreamReader
                Dim tempstring As String = ""

                ' The query asks for up to six quotes, matching the six grid rows. GetResponse
                ' blocks the UI thread for up to the 15-second timeout. A timeout or an error
                ' status throws a WebException, which the outer Catch swallows, leaving the grid
                ' unchanged.
                hwrequest = DirectCast(WebRequest.Create("https://query1.finance.yahoo.com/v1/finance/search?q=" & searchString & "&lang=en-US&region=US&quotesCount=6&newsCount=3&listsCount=2&enableFuzzyQuery=false&quotesQueryId=tss_match_phrase_query&multiQuoteQueryId=multi_quote_single_token_query&newsQueryId=news_cie_vespa&enableCb=false&enableNavLinks=true&enableEnhancedTrivialQuery=true&enableResearchReports=true&enableCulturalAssets=true&enableLogoUrl=true&enableLists=false&recommendCount=5&enablePrivateCompany=true"), System.Net.HttpWebRequest)
                hwrequest.UserAgent = "Mozilla/5.0 (Windows NT 5.1; rv:2.0.1) Gecko/20100101 Firefox/4.0.1"
                hwrequest.Accept = "*/*"
                hwrequest.Referer = "http://finance.yahoo.com/"
                hwrequest.Proxy = Nothing
                hwrequest.Timeout = 15000
                hwresponse = CType(hwrequest.GetResponse, System.Net.HttpWebResponse)
                If Not hwresponse Is Nothing Then
                    http = hwresponse.StatusCode
                End If

                If http = 200 Then
                    sreader = New StreamReader(hwresponse.GetResponseStream)
                    ' The body is wrapped as {"result": ...} before conversion, so a reply such as
                    ' {"quotes":[...]} becomes {"result":{"quotes":[...]}}. Lines are joined
                    ' without newlines, which JSON does not need.
                    Dim searchinputstring As String = "{" & Chr(34) & "result" & Chr(34) & ":"
                    searchinputstring = searchinputstring & sreader.ReadLine()
                    While Not searchinputstring Is Nothing
                        tempstring = tempstring & searchinputstring
                        searchinputstring = sreader.ReadLine()
                    End While
                    tempstring = tempstring + "}"
                    ' Json.NET writes each element of the quotes array as its own <quotes>
                    ' element, so the query below returns one node per quote.
                    Dim xmlconvert As Xml.XmlDocument = Newtonsoft.Json.JsonConvert.DeserializeXmlNode(tempstring, "result")
                    Dim nodeListarray = xmlconvert.SelectNodes("//quotes")
                    Dim symbol As String
                    Dim name As String
                    Dim exc As String
                    Dim datatype As String
                    Dim p As Integer = 0
                    ' symbol, name, exc and datatype are declared outside the loop and are not
                    ' reset for each quote. After every child node, the current symbol is appended
                    ' to searchindex. A row is added only when that symbol differs from the value
                    ' stored for the previous child, so each new symbol gives one row, built from
                    ' the values held at that moment. y counts quote nodes, not rows added.
                    While p < nodeListarray.Count
                        For Each node As Xml.XmlNode In nodeListarray.Item(p)
                            Try
                                If node.Name = "symbol" Then symbol = node.InnerText
                                If node.Name = "shortname" Then name = node.InnerText
                                If node.Name = "exchange" Then exc = node.InnerText
                                If node.Name = "typeDisp" Then datatype = node.InnerText

                                searchindex.Add(symbol)
                                ' For the first child, a symbol that has not been read yet is
                                ' Nothing. VB compares Nothing as equal to "", so no row is added
                                ' until a symbol appears.
                                If searchindex.Count = 1 And symbol <> "" Then
                                    zz.Add(New Stringvalue4(symbol, name, exc, datatype))
                                ElseIf symbol <> searchindex(searchindex.Count - 2) Then
                                    zz.Add(New Stringvalue4(symbol, name, exc, datatype))
                                End If
                            Catch
                            End Try
                        Next
                        y += 1
                        p += 1
                    End While
                End If
                ' Ends the request whether or not a body was read.
                hwrequest.Abort()
                ' Padding depends on y, the number of quote nodes, not on the number of rows added
                ' to zz.
                While y < 6
                    zz.Add(New Stringvalue4(" ", " ", " ", " "))
                    y += 1
                End While
                DataGridView1.DataSource = zz
            End If
            DataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Switching to remote mode reruns the search with the current text. The first two columns are
    ''' narrowed to 25% and 40% of the width to make room for the exchange and type columns.
    ''' </summary>
    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        Try
            If RadioButton2.Checked Then
                TextBox1_TextChanged(Me, e)
                DataGridView1.Columns(0).Width = (0.25 * (DataGridView1.Width))
                DataGridView1.Columns(1).Width = (0.4 * (DataGridView1.Width))
                TextBox1.Focus()
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Handled on Click rather than CheckedChanged. It reloads the list first, because the add
    ''' button may have appended a line to the file, then reruns the local search.
    ''' </summary>
    Private Sub RadioButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton1.Click
        Try
            If RadioButton1.Checked Then
                createlist()
                TextBox1_TextChanged(Me, e)
                DataGridView1.Columns(0).Width = (0.3 * (DataGridView1.Width))
                TextBox1.Focus()
            End If
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Adds the selected remote result to the list file. The file is scanned for an exact match on
    ''' the first field; if one is found, the user is warned and the form stays open. Otherwise
    ''' "symbol,name" is appended, the visible calling form reloads its list and selects its last
    ''' item, and this form closes. For example, the row ("AAPL", "Apple Inc.") writes the line
    ''' "AAPL,Apple Inc.".
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim buttonpress As Integer = 0

        Try

            Button1.Enabled = False
            Button3.Enabled = False
            Dim asym As Object = DataGridView1.CurrentRow.Cells(0).Value
            Dim asymm As Object = DataGridView1.CurrentRow.Cells(1).Value
            FileOpen(1, newexch, OpenMode.Input)
            While Not EOF(1)
                Dim x As String() = LineInput(1).Split(",")
                If Object.Equals(asym, x(0)) Then
                    buttonpress = 1
                    Exit While
                End If
            End While
            FileClose(1)
            If buttonpress = 1 Then

                MsgBox("This stock is already included in the stocklist", MsgBoxStyle.Exclamation)
                Button1.Enabled = True
                Button3.Enabled = True
            Else
                ' A name that contains a comma is written unchanged, so createlist later reads
                ' only the text before that comma as the name.
                Dim msstring As Object = asym + "," + asymm
                ' The True argument opens the file for appending, and StreamWriter creates the
                ' file if it is missing.
                Dim myvar As New StreamWriter(newexch, True)
                myvar.WriteLine(msstring)
                myvar.Close()

                MsgBox("Stock " & asymm & " added to your stocklist", MsgBoxStyle.Information)


                If Form1.Visible = True Then
                    Form1.createlist()
                    Form1.ListBox1.SelectedIndex = Form1.ListBox1.Items.Count - 1

                ElseIf Form13.Visible = True Then
                    Form13.createlist()
                    Form13.ListBox1.SelectedIndex = Form13.ListBox1.Items.Count - 1
                End If
                Button1.Enabled = True
                Button3.Enabled = True
                Close()
            End If
        Catch ex As Exception
            Button1.Enabled = True
            Button3.Enabled = True
            Close()
        End Try
    End Sub

    ''' <summary>
    ''' The form is disabled before the call, just as Button1_Click does for itself, so no further
    ''' clicks arrive while the stock opens.
    ''' </summary>
    Private Sub DataGridView1_CellDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellDoubleClick
        Me.Enabled = False
        Button1_Click(Me, e)
    End Sub

    ''' <summary>
    ''' Shows every line of the current list file for deletion. Column 0 is treated as the tick box,
    ''' and the bound symbol and name follow it. The label count includes blank lines, because each
    ''' line read makes one row.
    ''' </summary>
    Private Sub TabPage2_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPage2.Enter
        Dim structvar As New List(Of Stringvalue3)
        Dim linecount As Integer = 0

        Try

            Me.Text = "Delete from Stocklist"
            FileOpen(1, newexch, OpenMode.Input)
            While Not EOF(1)
                Dim x As String() = LineInput(1).Split(",")
                ' One row per line, blank lines included, which keeps row index equal to line
                ' index for Button4_Click. A blank line has no second field and gets an empty name.
                structvar.Add(New Stringvalue3(x(0), If(x.Length > 1, x(1), "")))
                linecount = linecount + 1
            End While
            FileClose(1)
            Label3.Text = CStr(linecount) + " stocks listed"
            DataGridView2.DataSource = structvar
            DataGridView2.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            DataGridView2.Columns(0).Width = (0.1 * (DataGridView1.Width))
            DataGridView2.Columns(1).Width = (0.3 * (DataGridView1.Width))
            DataGridView2.ClearSelection()

        Catch ex As Exception
            FileClose(1)
            MsgBox("Unable to open file stock.txt. Possibly some error in the list.")
        End Try

    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Ticks every row and unticks the opposite check box, so the two act as a pair of select-all
    ''' and select-none controls.
    ''' </summary>
    Private Sub CheckBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.Click
        Try

            Dim i As Integer = DataGridView2.RowCount - 1
            Dim j As Integer = 0
            While j <= i
                DataGridView2.Rows(j).Cells(0).Value = True
                j += 1
            End While
            DataGridView2.CurrentCell.Selected = False
            CheckBox2.Checked = False
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Clears every tick and unticks the select-all box.
    ''' </summary>
    Private Sub CheckBox2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox2.Click
        Try

            Dim i As Integer = DataGridView2.RowCount - 1
            Dim j As Integer = 0
            While j <= i
                DataGridView2.Rows(j).Cells(0).Value = False
                j += 1
            End While
            DataGridView2.CurrentCell.Selected = False
            CheckBox1.Checked = False
        Catch
        End Try
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim al As New ArrayList
        Dim counter As Integer = 0
        Dim min As Integer = 0

        Try
            Dim i As Integer = DataGridView2.RowCount - 1
            Dim j As Integer = 0
            While j <= i
                ' A tick cell that was never set holds Nothing, which does not equal True, so that
                ' row counts as unticked.
                If DataGridView2.Rows(j).Cells(0).Value = True Then
                    al.Add(DataGridView2.Rows(j).Cells(1).Value)
                    counter += 1
                End If
                j += 1
            End While
            If counter > 0 Then
                Dim S As MsgBoxResult = MsgBox("You are about to delete " + CStr(counter) + " stocks from stock list", MsgBoxStyle.OkCancel)
                If S = MsgBoxResult.Cancel Then
                    Exit Sub
                End If
            Else
                MsgBox("Please select the stocks to remove from stocklist")
                Exit Sub
            End If

            Dim l As New List(Of String)(System.IO.File.ReadAllLines(newexch))

            ' When every row is ticked, min = 1 stops the loop before row 0, so the first line
            ' always stays in the file.
            If counter = DataGridView2.RowCount Then
                min = 1
                MsgBox("The stocklist cannot be completely empty. All stocks except the first one will be removed")
            End If

            For intIndex As Integer = DataGridView2.RowCount - 1 To min Step -1
                If DataGridView2.Rows(intIndex).Cells(0).Value = True Then
                    l.RemoveAt(intIndex)
                End If
            Next
            System.IO.File.WriteAllLines(newexch, l.ToArray())
            If Form1.Visible = True Then
                Form1.createlist()
                Form1.ListBox4.SelectedIndex = 0
            ElseIf Form13.Visible = True Then
                Form13.createlist()
                Form13.ListBox1.SelectedIndex = 0
            End If

            Close()

        Catch

            MsgBox("Unable to delete this stock from stocklist")
        End Try
    End Sub

    ''' <summary>
    ''' Lists each YAHOO entry of index.xml by symbol and name. Button6 reads cell 1 as the symbol
    ''' and cell 2 as the name, after the tick column.
    ''' </summary>
    Private Sub TabPage3_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPage3.Enter
        Dim structvar As New List(Of Stringvalue3)
        Dim linecount As Integer = 0
        Try

            Me.Text = "Select Default Yahoo Exchange"
            xd.Load("index.xml")
            Dim nodeList As System.Xml.XmlNodeList
            nodeList = xd.GetElementsByTagName("YAHOO")
            For Each node As System.Xml.XmlNode In nodeList
                structvar.Add(New Stringvalue3(node.Item("symbol").InnerText, node.Item("name").InnerText))
            Next
            DataGridView3.DataSource = structvar
            DataGridView3.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            DataGridView3.Columns(0).Width = (0.1 * (DataGridView3.Width))
            DataGridView3.Columns(1).Width = (0.3 * (DataGridView3.Width))
            DataGridView3.ClearSelection()

        Catch ex As Exception
            MsgBox("Unable to open file index.xml. Possibly some error in the list.")
        End Try

    End Sub

    ''' <summary>
    ''' Makes the first ticked index the single DEFAULT entry in index.xml. Then, if database.xml
    ''' already has an exchange flagged as default, the form closes. Otherwise the user is sent to
    ''' another tab to choose a default stock list.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Try
            Dim i As Integer = DataGridView3.RowCount - 1
            Dim j As Integer = 0
            While j <= i
                If DataGridView3.Rows(j).Cells(0).Value = True Then

                    xd.Load("index.xml")
                    Dim nodeList2 As System.Xml.XmlNodeList
                    nodeList2 = xd.GetElementsByTagName("DEFAULT")
                    Dim length As Integer = nodeList2.Count
                    ' GetElementsByTagName returns a live list, so DEFAULT nodes are removed by
                    ' index from the end. Counting down from Count keeps each index valid as nodes
                    ' drop out. The file is saved once the new node is added, so a failure leaves
                    ' the old default in the file.
                    While length > 0
                        Dim node As System.Xml.XmlNode = nodeList2.Item(length - 1)
                        node.ParentNode.RemoveChild(node)
                        length = length - 1
                    End While

                    Dim xmlstring = DataGridView3.Rows(j).Cells(1).Value
                    Dim xmlstring2 = DataGridView3.Rows(j).Cells(2).Value
                    ' The values go into InnerXml as markup, so '&' is turned into "&amp;" first.
                    ' Without this, a name such as "S&P" makes the fragment fail to parse and the
                    ' Catch shows the error.
                    xmlstring = xmlstring.Replace("&", "&amp;")
                    xmlstring2 = xmlstring2.Replace("&", "&amp;")
                    Dim s As Object = "<DEFAULT>" & vbNewLine & vbTab & "<symbol>" & xmlstring & "</symbol>" & vbNewLine & vbTab & "<name>" & xmlstring2 & "</name>" & vbNewLine & vbTab & "  </DEFAULT>"

                    Dim xmlins As System.Xml.XmlDocumentFragment = xd.CreateDocumentFragment()
                    xmlins.InnerXml = s
                    Dim xmlroot As System.Xml.XmlNode = xd.DocumentElement
                    xmlroot.AppendChild(xmlins)
                    xd.Save("index.xml")


                    Exit While
                End If
                ' The no-selection message is checked after the tick test, so it appears only once
                ' the last row is reached without a tick. With zero rows the loop never runs, no
                ' DEFAULT is written, and control falls through to the database.xml check.
                If j = DataGridView3.RowCount - 1 Then
                    MsgBox("Please select an index to set as default", MsgBoxStyle.Exclamation)
                    TabPage3_Enter(Me, e)
                    Exit Sub
                End If
                j += 1
            End While

            Dim output As Integer = 0

            xd.Load("database.xml")
            Dim nodelist3 As System.Xml.XmlNodeList
            nodelist3 = xd.GetElementsByTagName("exchange")

            For Each node As System.Xml.XmlNode In nodelist3
                ' The flag text is compared as a number, as in createlist, so non-numeric text
                ' throws and the Catch shows the error.
                If node.Item("default").InnerText = 1 Then
                    output = 1
                    Exit For
                End If
            Next

            If output = 1 Then
                Me.Close()
                MsgBox("The default exchange has been changed. This change will be visible when this application loads the next time.", MsgBoxStyle.Exclamation)
            Else
                MsgBox("The default exchange has been changed. Please select the default stocklist also.", MsgBoxStyle.Exclamation)
                Me.TabControl1.SelectTab(2)
            End If

            If Form1.Visible = True Then
                Form1.SplitContainer1.Enabled = False
                Form1.SplitContainer1.Enabled = True

            End If


        Catch
            MsgBox("Error creating the default index", MsgBoxStyle.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Adds a new index to index.xml from "symbol,name" typed by the user. The symbol must start
    ''' with a caret followed by word characters, so "^GSPC,S&amp;P 500" passes and "GSPC,S&amp;P
    ''' 500" is rejected. A rejected symbol reopens the prompt through a recursive call. Input with
    ''' no comma throws when y(1) is read, which ends in the error message.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Try
            ' TopMost is turned off so the input box can appear above this form.
            Me.TopMost = False
            Dim s As String = InputBox("Please enter the Yahoo symbol of the exchange and its name seperated by a comma.", "Add to exchange")

            ' Cancel and an empty entry both return "", so both end the handler without writing
            ' anything.
            If s = "" Then
                Exit Sub
            End If

            Dim y As String() = s.Split(",")

            Dim pattern As String = "^\^\w+"
            Dim options As RegexOptions = RegexOptions.None
            Dim symbolregex As New Regex(pattern, options)
            Dim myRegex As Match = symbolregex.Match(y(0))


            If Not (myRegex.Success) Then

                MsgBox("The Yahoo symbol of the exchange is not correct.", MsgBoxStyle.Information)
                Button7_Click(Me, e)
                Exit Sub
            End If

            If y(1) = "" Then
                MsgBox("The name of the exchange should not be empty", MsgBoxStyle.Exclamation)
                Exit Sub
            End If


            ' Only the name is escaped. The pattern checks only the start of the symbol, so a
            ' symbol containing markup characters makes InnerXml throw, which ends in the Catch.
            Dim xmlstring2 = y(1).Replace("&", "&amp;")

            Dim v As String = "<YAHOO>" & vbNewLine & vbTab & "<symbol>" + y(0) + "</symbol>" + vbNewLine + vbTab + "<name>" + xmlstring2 + "</name>" + vbNewLine + "</YAHOO>"

            xd.Load("index.xml")
            Dim xmlns2 As System.Xml.XmlDocumentFragment = xd.CreateDocumentFragment()
            xmlns2.InnerXml = v
            Dim xmlroot2 As XmlNode = xd.DocumentElement
            xmlroot2.AppendChild(xmlns2)
            xd.Save("index.xml")

            TabPage3_Enter(Me, e)
        Catch
            MsgBox("Error creating exchange list. Please check if the symbol and name is correct.", MsgBoxStyle.Exclamation)
            TabPage3_Enter(Me, e)
        End Try
    End Sub

    ''' <summary>
    ''' Lists every exchange in database.xml by name and description. Button9 reads cell 1, after
    ''' the tick column, as the exchange name.
    ''' </summary>
    Private Sub TabPage4_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPage4.Enter
        Dim structvar As New List(Of Stringvalue3)
        Dim linecount As Integer = 0
        Try

            Me.Text = "Select Default Yahoo Stocklist"

            xd.Load("database.xml")
            Dim nodeList As System.Xml.XmlNodeList
            nodeList = xd.GetElementsByTagName("exchange")
            For Each node As System.Xml.XmlNode In nodeList
                structvar.Add(New Stringvalue3(node.Item("name").InnerText, node.Item("descr").InnerText))
            Next
            DataGridView4.DataSource = structvar
            DataGridView4.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            DataGridView4.Columns(0).Width = (0.1 * (DataGridView4.Width))
            DataGridView4.Columns(1).Width = (0.3 * (DataGridView4.Width))
            DataGridView4.ClearSelection()

        Catch ex As Exception
            MsgBox("Unable to open file database.xml. Possibly some error in the list.")
        End Try

    End Sub

    ''' <summary>
    ''' Makes the first ticked exchange the only one flagged default in database.xml. All flags are
    ''' cleared and saved, then the exchange whose name matches exactly is set to 1 and saved again.
    ''' If no name matches, the file is left with no default, and createlist then falls back to its
    ''' previous or built-in file. Errors are swallowed without a message.
    ''' </summary>
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        Dim st As String
        Try
            Dim i As Integer = DataGridView4.RowCount - 1
            Dim j As Integer = 0
            While j <= i
                If DataGridView4.Rows(j).Cells(0).Value = True Then
                    st = DataGridView4.Rows(j).Cells(1).Value
                    Exit While
                End If
                j += 1
            End While

            ' If no row is ticked, st stays Nothing, which VB compares as equal to "", so the
            ' message is shown.
            If st = "" Then
                MsgBox("Please select the stocklist you wish to set as default", MsgBoxStyle.Information)
                Exit Sub
            End If

            xd.Load("database.xml")
            Dim nodeList As System.Xml.XmlNodeList
            nodeList = xd.GetElementsByTagName("exchange")
            For Each node As System.Xml.XmlNode In nodeList
                If node.Item("default").InnerText = 1 Then
                    node.Item("default").InnerText = 0
                End If
            Next
            xd.Save("database.xml")


            For Each node As System.Xml.XmlNode In nodeList
                If String.Equals(st, node.Item("name").InnerText) Then
                    node.Item("default").InnerText = 1
                    Exit For
                End If
            Next
            xd.Save("database.xml")

            MsgBox("The default stocklist has been changed. This change will be visible when this application loads the next time.", MsgBoxStyle.Information)
            Close()

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Fills the country grid by hand: column 1 holds a flag image and column 2 the country name.
    ''' The name text must match a Case label in Button8_Click exactly, or that country falls
    ''' through to the NYSE fallback.
    ''' </summary>
    Private Sub TabPage5_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPage5.Enter
        Try
            Me.Text = "Select Default Country"

            DataGridView5.Rows.Clear()
            DataGridView5.Rows.Add(25)
            DataGridView5.Rows(0).Cells(1).Value = My.Resources.India
            DataGridView5.Rows(0).Cells(2).Value = "India"
            DataGridView5.Rows(1).Cells(1).Value = My.Resources.US
            DataGridView5.Rows(1).Cells(2).Value = "United States"
            DataGridView5.Rows(2).Cells(1).Value = My.Resources.Australia
            DataGridView5.Rows(2).Cells(2).Value = "Australia"
            DataGridView5.Rows(3).Cells(1).Value = My.Resources.Austria
            DataGridView5.Rows(3).Cells(2).Value = "Austria"
            DataGridView5.Rows(4).Cells(1).Value = My.Resources.Belgium
            DataGridView5.Rows(4).Cells(2).Value = "Belgium"
            DataGridView5.Rows(5).Cells(1).Value = My.Resources.Brazil
            DataGridView5.Rows(5).Cells(2).Value = "Brazil"
            DataGridView5.Rows(6).Cells(1).Value = My.Resources.Canada
            DataGridView5.Rows(6).Cells(2).Value = "Canada"
            DataGridView5.Rows(7).Cells(1).Value = My.Resources.China
            DataGridView5.Rows(7).Cells(2).Value = "China"
            DataGridView5.Rows(8).Cells(1).Value = My.Resources.Denmark
            DataGridView5.Rows(8).Cells(2).Value = "Denmark"
            DataGridView5.Rows(9).Cells(1).Value = My.Resources.France
            DataGridView5.Rows(9).Cells(2).Value = "France"
            DataGridView5.Rows(10).Cells(1).Value = My.Resources.Germany
            DataGridView5.Rows(10).Cells(2).Value = "Germany"
            DataGridView5.Rows(11).Cells(1).Value = My.Resources.Hong_Kong
            DataGridView5.Rows(11).Cells(2).Value = "Hong Kong"
            DataGridView5.Rows(12).Cells(1).Value = My.Resources.Indonesia
            DataGridView5.Rows(12).Cells(2).Value = "Indonesia"
            DataGridView5.Rows(13).Cells(1).Value = My.Resources.Israel
            DataGridView5.Rows(13).Cells(2).Value = "Israel"
            DataGridView5.Rows(14).Cells(1).Value = My.Resources.Italy
            DataGridView5.Rows(14).Cells(2).Value = "Italy"
            DataGridView5.Rows(15).Cells(1).Value = My.Resources.Malaysia
            DataGridView5.Rows(15).Cells(2).Value = "Malaysia"
            DataGridView5.Rows(16).Cells(1).Value = My.Resources.Netherlands
            DataGridView5.Rows(16).Cells(2).Value = "Netherlands"
            DataGridView5.Rows(17).Cells(1).Value = My.Resources.New_Zealand
            DataGridView5.Rows(17).Cells(2).Value = "New Zealand"
            DataGridView5.Rows(18).Cells(1).Value = My.Resources.Norway
            DataGridView5.Rows(18).Cells(2).Value = "Norway"
            DataGridView5.Rows(19).Cells(1).Value = My.Resources.Portugal
            DataGridView5.Rows(19).Cells(2).Value = "Portugal"
            DataGridView5.Rows(20).Cells(1).Value = My.Resources.Singapore
            DataGridView5.Rows(20).Cells(2).Value = "Singapore"
            DataGridView5.Rows(21).Cells(1).Value = My.Resources.Spain
            DataGridView5.Rows(21).Cells(2).Value = "Spain"
            DataGridView5.Rows(22).Cells(1).Value = My.Resources.Sweden
            DataGridView5.Rows(22).Cells(2).Value = "Sweden"
            DataGridView5.Rows(23).Cells(1).Value = My.Resources.Switzerland
            DataGridView5.Rows(23).Cells(2).Value = "Switzerland"
            DataGridView5.Rows(24).Cells(1).Value = My.Resources.Taiwan
            DataGridView5.Rows(24).Cells(2).Value = "Taiwan"
            DataGridView5.Rows(25).Cells(1).Value = My.Resources.UK
            DataGridView5.Rows(25).Cells(2).Value = "United Kingdom"

            DataGridView5.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            DataGridView5.Columns(0).Width = (0.1 * (DataGridView4.Width))
            DataGridView5.Columns(1).Width = (0.2 * (DataGridView4.Width))
            DataGridView5.ClearSelection()

        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Sets both defaults from the first ticked country. Every DEFAULT node is removed from
    ''' index.xml, and a new one is written with the country's index symbol and name. In
    ''' database.xml, the exchange whose name equals default3 is then flagged as default. For
    ''' example, "Germany" gives ^GDAXI, DAX and FRANKFURT-Germany. Finally the visible calling
    ''' form's ComboBox1 is set to default3.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        Dim default1 As Object
        Dim default2 As Object
        Dim default3 As Object

        Try
            Dim i As Integer = DataGridView5.RowCount - 1
            Dim j As Integer = 0
            While j <= i
                If DataGridView5.Rows(j).Cells(0).Value = True Then

                    xd.Load("index.xml")
                    Dim nodeList2 As System.Xml.XmlNodeList
                    nodeList2 = xd.GetElementsByTagName("DEFAULT")
                    Dim length As Integer = nodeList2.Count
                    While length > 0
                        Dim node As System.Xml.XmlNode = nodeList2.Item(length - 1)
                        node.ParentNode.RemoveChild(node)
                        ' The file is saved after each removal, so a failure later in this handler
                        ' leaves index.xml with no DEFAULT entry.
                        xd.Save("index.xml")
                        length = length - 1
                    End While
                    default2 = DataGridView5.Rows(j).Cells(2).Value

                    Exit While
                End If
                ' Same rule as the index tab: the message appears only after the last row is
                ' checked without a tick.
                If j = DataGridView5.RowCount - 1 Then
                    MsgBox("Please select your country.", MsgBoxStyle.Exclamation)
                    TabPage5_Enter(Me, e)
                    Exit Sub
                End If
                j += 1
            End While
            Select Case default2
                Case Is = "Australia"
                    default1 = "^AXJO"
                    ' default2 is inserted into InnerXml unescaped, so '&' is written as "&amp;"
                    ' here. default3 stays plain because it is compared with InnerText, which
                    ' holds the decoded text.
                    default2 = "S&amp;P ASX 200"
                    default3 = "ASX-Australia"
                Case Is = "Austria"
                    default1 = "^ATX"
                    default2 = "Austrian Traded Index"
                    default3 = "VIENNA-Austria"
                Case Is = "Belgium"
                    default1 = "^BFX"
                    default2 = "EURONEXT BEL-20"
                    default3 = "BRUSSELS-Belgium"
                Case Is = "Brazil"
                    default1 = "^BVSP"
                    default2 = "IBOVESPA"
                    default3 = "SAO PAULO-Brazil"
                Case Is = "Canada"
                    default1 = "^GSPTSE"
                    default2 = "S&amp;P/TSX Composite index"
                    default3 = "TORONTO-Canada"
                Case Is = "China"
                    default1 = "000001.SS"
                    default2 = "SSE Composite Index"
                    default3 = "SHANGHAI-China"
                Case Is = "Denmark"
                    default1 = "^OMXCBPI"
                    default2 = "OMX Copenhagen Benchmark"
                    default3 = "COPENHAGEN-Denmark"
                Case Is = "France"
                    default1 = "^FCHI"
                    default2 = "CAC 40"
                    default3 = "PARIS-France"
                Case Is = "Germany"
                    default1 = "^GDAXI"
                    default2 = "DAX"
                    default3 = "FRANKFURT-Germany"
                Case Is = "Hong Kong"
                    default1 = "^HSI"
                    default2 = "HANG SENG INDEX"
                    default3 = "HKEX-Hong Kong"
                Case Is = "India"
                    default1 = "^NSEI"
                    default2 = "NIFTY 50"
                    default3 = "NSE-ALL"
                Case Is = "Indonesia"
                    default1 = "^JKSE"
                    default2 = "Composite Index"
                    default3 = "JAKARTA-Indonesia"
                Case Is = "Israel"
                    default1 = "^TA125.TA"
                    default2 = "TEL AVIV TA-125 IND"
                    default3 = "TEL AVIV-Israel"
                Case Is = "Italy"
                    default1 = "FTSEMIB.MI"
                    default2 = "FTSE MIB Index"
                    default3 = "MILAN-Italy"
                Case Is = "Malaysia"
                    default1 = "^KLSE"
                    default2 = "FTSE BUR MAL KLCI"
                    default3 = "KLS-Malaysia"
                Case Is = "Netherlands"
                    default1 = "^AEX"
                    default2 = "AEX"
                    default3 = "AMSTERDAM-Netherlands"
                Case Is = "New Zealand"
                    default1 = "^NZ50"
                    default2 = "NZX 50 INDEX GROSS"
                    default3 = "NZE-New Zealand"
                Case Is = "Norway"
                    default1 = "^OSEAX"
                    default2 = "OSLO EXCH ALL SHARE"
                    default3 = "OSLO-Norway"
                Case Is = "Portugal"
                    default1 = "^N100"
                    default2 = "EURONEXT 100"
                    default3 = "LISBON-Portugal"
                Case Is = "Singapore"
                    default1 = "^STI"
                    default2 = "STI Index"
                    default3 = "SES-Singapore"
                Case Is = "Spain"
                    default1 = "^IBEX"
                    default2 = "IBEX 35"
                    default3 = "MADRID-CATS"
                Case Is = "Sweden"
                    default1 = "^OMXSPI"
                    default2 = "OMX Stockholm_PI"
                    default3 = "STOCKHOLM-Sweden"
                Case Is = "Switzerland"
                    default1 = "^N100"
                    default2 = "EURONEXT 100"
                    default3 = "SWISS-Switzerland"
                Case Is = "Taiwan"
                    default1 = "^TWII"
                    default2 = "TSEC weighted index"
                    default3 = "TAIWAN"
                Case Is = "United Kingdom"
                    default1 = "^FTSE"
                    default2 = "FTSE 100"
                    default3 = "LSE-UK"
                Case Is = "United States"
                    default1 = "^GSPC"
                    default2 = "S&amp;P 500"
                    default3 = "S&P 500-US"
            End Select
            ' default1 is still Nothing when no Case matched, and VB compares Nothing as equal to
            ' "", so unmatched countries fall back to the NYSE composite.
            If default1 = "" Then
                default1 = "^NYA"
                default2 = "NYSE COMPOSITE"
                default3 = "NYSE-US"
            End If

            Dim msstring As Object = "<DEFAULT>" & vbNewLine & vbTab & "<symbol>" & default1 & "</symbol>" & vbNewLine & vbTab & "<name>" & default2 & "</name>" & vbNewLine & vbTab & "  </DEFAULT>"

            xd.Load("index.xml")
            Dim xmlins As System.Xml.XmlDocumentFragment = xd.CreateDocumentFragment()
            xmlins.InnerXml = msstring
            Dim xmlroot As XmlNode = xd.DocumentElement
            xmlroot.AppendChild(xmlins)
            xd.Save("index.xml")

            xd.Load("database.xml")
            Dim nodeList3 As System.Xml.XmlNodeList
            nodeList3 = xd.GetElementsByTagName("exchange")

            For Each node As System.Xml.XmlNode In nodeList3
                If node.Item("default").InnerText = 1 Then
                    node.Item("default").InnerText = 0
                End If
            Next
            xd.Save("database.xml")

            ' default3 must equal an exchange name exactly. If none does, no exchange is flagged
            ' and database.xml is saved with no default.
            For Each node As System.Xml.XmlNode In nodeList3
                If String.Equals(default3, node.Item("name").InnerText) Then
                    node.Item("default").InnerText = 1
                    Exit For
                End If
            Next
            xd.Save("database.xml")


            Me.Close()
            If Form1.Visible = True Then
                Form1.ComboBox1.SelectedItem = default3
            ElseIf Form13.Visible = True Then
                ' ListBox4 is reset only when numbase is above zero.
                If Form13.numbase > 0 Then
                    Form13.ListBox4.SelectedIndex = 0
                End If
                Form13.ComboBox1.SelectedItem = default3
            End If

        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Set to 1 after the first key press and reset to 0 on Load. It makes the box clear itself
    ''' once per load, before the first typed character is inserted, because KeyDown runs before the
    ''' text changes.
    ''' </summary>
    Dim keydown As Integer = 0
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Try
            If keydown = 0 Then
                TextBox1.Text = Nothing
                keydown = 1
            End If

        Catch

        End Try

    End Sub

End Class
