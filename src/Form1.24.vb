' Toolbar click handlers on the main form that manage four stock lists kept in XML files
' (portfolio, watchlist, tradebook, buylist) and open related windows. Each handler loads its file
' into the shared _xmlDocument and looks for elements named after database(numbase). It matches a
' stock by comparing the element's symbol child with currentsymbol, then saves the file back.
' After a bulk delete, the matching in-memory lists and list box are cleared and the table handler
' for that list is called. Other buttons forward to existing menu handlers or set shared fields on
' another form before showing it.
Imports System.Xml
Imports System.Security.Permissions
Imports System.Text.RegularExpressions
Imports XYChartNet
Imports MetaLib
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' If news is 1, WebBrowser1 is stopped before the news file is read. The section of the YAHOO
    ''' element becomes Form7's default channel, and Form7 is opened for the YAHOO database. A
    ''' missing file, or an element without a section child, lands in the catch and shows the error
    ''' box.
    ''' </summary>
    Private Sub ToolStripButton23_Click(sender As Object, e As EventArgs) Handles ToolStripButton23.Click
        Try
            If news = 1 Then
                WebBrowser1.Stop()
            End If
            Dim cc As String = ""
            _xmlDocument.Load("news.xml")
            Dim list As XmlNodeList = _xmlDocument.GetElementsByTagName("YAHOO")
            Dim nds As XmlNode
            ' Each pass overwrites cc, so the last YAHOO element's section wins.
            For Each nds In list
                cc = nds.Item("section").InnerText
            Next
            ' With no YAHOO elements, or an empty section, Form7.defchannel keeps whatever value
            ' it already had.
            If cc <> "" Then
                Form7.defchannel = cc
            End If
            Form7.dbase = "YAHOO"
            Form7.Show()
        Catch s As Exception
            MsgBox("Error. Unable to open news.", MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Private Sub ToolStripButton25_Click(sender As Object, e As EventArgs) Handles ToolStripButton25.Click
        AddToPortfolioToolStripMenuItem_Click(Me, e)
    End Sub

    ''' <summary>
    ''' Handles deleting from the portfolio in two ways. When tabletop is 0 and currentsymbol is in
    ''' the file, it delegates to the single-stock delete and returns. Otherwise it offers to clear
    ''' the whole list. With tabletop 0 but the symbol absent, control falls through to the
    ''' clear-all prompt.
    ''' </summary>
    Private Sub ToolStripButton26_Click(sender As Object, e As EventArgs) Handles ToolStripButton26.Click
        Try
            If tabletop = 0 Then
                _xmlDocument.Load("portfolio.xml")
                Dim nodes As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
                For Each node As XmlNode In nodes
                    If String.Equals(currentsymbol, node.Item("symbol").InnerText) Then
                        DeleteFromPortfolioToolStripMenuItem_Click(Me, e)
                        Exit Sub
                    End If
                Next
            End If
            ' Yes is the default button; only Yes continues, because both No and Cancel exit.
            Dim response As MsgBoxResult = MsgBox("Do you wish to delete all stocks in portfolio?", MsgBoxStyle.YesNoCancel + MsgBoxStyle.DefaultButton1 + MsgBoxStyle.Question, Nothing)
            Select Case response
                Case MsgBoxResult.No
                    Exit Sub ' No
                Case MsgBoxResult.Cancel
                    Exit Sub
            End Select
            ' The file is reloaded so the removal works on the current contents on disk.
            _xmlDocument.Load("portfolio.xml")
            Dim list As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
            Dim nodecount As Integer = list.Count
            ' Counting down from the last index means each removal leaves the lower indices
            ' pointing at the same nodes. With three elements, indices 2, 1 and 0 are removed in
            ' turn. The file is saved after every removal, so a failure part way leaves the file
            ' with the removals made so far.
            While nodecount > 0
                Dim nds As XmlNode = list.Item(nodecount - 1)
                nds.ParentNode.RemoveChild(nds)
                _xmlDocument.Save("portfolio.xml")
                nodecount = nodecount - 1
            End While
            ' The in-memory symbol and name lists and ListBox5 are emptied to match the now-empty
            ' file before the table view is redrawn.
            portsymbol.Clear()
            portname.Clear()
            ListBox5.Items.Clear()
            TableToolStripMenuItem_Click(Me, e)
        Catch qq As Exception
            MsgBox("Error. Unable to delete this list.", MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Private Sub ToolStripButton27_Click(sender As Object, e As EventArgs) Handles ToolStripButton27.Click
        TableToolStripMenuItem_Click(Me, e)
    End Sub

    Private Sub ToolStripButton28_Click(sender As Object, e As EventArgs) Handles ToolStripButton28.Click
        GraphToolStripMenuItem_Click(Me, e)
    End Sub


    Private Sub ToolStripButton29_Click(sender As Object, e As EventArgs) Handles ToolStripButton29.Click
        AddToWatchlistToolStripMenuItem_Click(Me, e)
    End Sub

    ''' <summary>
    ''' Same two-way delete as the portfolio button, but working on watchlist.xml, watchsymbol,
    ''' watchname and ListBox6.
    ''' </summary>
    Private Sub ToolStripButton30_Click(sender As Object, e As EventArgs) Handles ToolStripButton30.Click
        Try
            If tabletop = 0 Then
                _xmlDocument.Load("watchlist.xml")
                Dim nodes As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
                For Each node As XmlNode In nodes
                    If String.Equals(currentsymbol, node.Item("symbol").InnerText) Then
                        DeleteFromWatchlistToolStripMenuItem_Click(Me, e)
                        Exit Sub
                    End If
                Next
            End If
            Dim response As MsgBoxResult = MsgBox("Do you wish to delete all stocks in watchlist?", MsgBoxStyle.YesNoCancel + MsgBoxStyle.DefaultButton1 + MsgBoxStyle.Question, Nothing)
            Select Case response
                Case MsgBoxResult.No
                    Exit Sub ' No
                Case MsgBoxResult.Cancel
                    Exit Sub
            End Select
            _xmlDocument.Load("watchlist.xml")
            Dim list As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
            Dim nodecount As Integer = list.Count
            ' Removes from the highest index down and saves after each removal, as in the
            ' portfolio version.
            While nodecount > 0
                Dim nds As XmlNode = list.Item(nodecount - 1)
                nds.ParentNode.RemoveChild(nds)
                _xmlDocument.Save("watchlist.xml")
                nodecount = nodecount - 1
            End While
            watchsymbol.Clear()
            watchname.Clear()
            ListBox6.Items.Clear()
            TableToolStripMenuItem1_Click(Me, e)
        Catch qq As Exception
            MsgBox("Error. Unable to delete this list.", MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Private Sub ToolStripButton31_Click(sender As Object, e As EventArgs) Handles ToolStripButton31.Click
        TableToolStripMenuItem1_Click(Me, e)
    End Sub

    Private Sub ToolStripButton32_Click(sender As Object, e As EventArgs) Handles ToolStripButton32.Click
        GraphToolStripMenuItem1_Click(Me, e)
    End Sub

    ''' <summary>
    ''' A new MainFormToolStripRenderer is assigned each time this strip finishes layout.
    ''' </summary>
    Private Sub ToolStrip2_LayoutCompleted(sender As Object, e As EventArgs) Handles ToolStrip2.LayoutCompleted
        ToolStrip2.Renderer = New MainFormToolStripRenderer()
    End Sub

    Private Sub ToolStrip1_LayoutCompleted(sender As Object, e As EventArgs) Handles ToolStrip1.LayoutCompleted
        ToolStrip1.Renderer = New MainFormToolStripRenderer()
    End Sub
    ''' <summary>
    ''' Deletes currentsymbol from the tradebook after confirmation. The first pass only checks that
    ''' the symbol exists and reports when it does not. Declared without a return type and never
    ''' assigning one, it returns Nothing; callers use it only for its effects. The bare Catch turns
    ''' any failure into a single message.
    ''' </summary>
    Function Deletefromtradebook()
        Dim found As Integer = 0
        Try
            _xmlDocument.Load("tradebook.xml")
            Dim nodes As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
            For Each node As XmlNode In nodes
                If String.Equals(currentsymbol, node.Item("symbol").InnerText) Then
                    found = 1
                    Exit For
                End If
            Next
            If found = 0 Then MsgBox("Stock " + currentname + " not found in your tradebook.", MsgBoxStyle.Exclamation) : Exit Function
            Dim response As MsgBoxResult = MsgBox("Do you wish to delete " + currentname + " from tradebook?", MsgBoxStyle.YesNoCancel + MsgBoxStyle.DefaultButton1 + MsgBoxStyle.Question, Nothing)
            Select Case response
                Case MsgBoxResult.No
                    Exit Function ' No
                Case MsgBoxResult.Cancel
                    Exit Function
            End Select
            ' Reuses the node list from the first pass without reloading. Exit For stops after the
            ' first match, so any duplicate entries for the same symbol stay in the file.
            For Each node As XmlNode In nodes
                If String.Equals(currentsymbol, node.Item("symbol").InnerText) Then
                    node.ParentNode.RemoveChild(node)
                    _xmlDocument.Save("tradebook.xml")
                    Exit For
                End If
            Next
            refreshlist()
            MsgBox(currentname + " removed from tradebook.", MsgBoxStyle.Information)

        Catch
            MsgBox("Error deleting this stock from tradebook.", MsgBoxStyle.Exclamation)
        End Try
    End Function

    ''' <summary>
    ''' Passes the YAHOO database and the current stock's name and symbol to Form9 before showing
    ''' it.
    ''' </summary>
    Private Sub ToolStripButton33_Click(sender As Object, e As EventArgs) Handles ToolStripButton33.Click
        Form9.dbase = "YAHOO"
        Form9.currentname = currentname
        Form9.currentsymbol = currentsymbol
        Form9.Show()
    End Sub

    ''' <summary>
    ''' Tradebook counterpart of the portfolio delete. It uses Deletefromtradebook for a single
    ''' stock, and on a bulk delete it clears tbook, tname and ListBox7.
    ''' </summary>
    Private Sub ToolStripButton34_Click(sender As Object, e As EventArgs) Handles ToolStripButton34.Click
        Try
            If tabletop = 0 Then
                _xmlDocument.Load("tradebook.xml")
                Dim nodes As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
                For Each node As XmlNode In nodes
                    If String.Equals(currentsymbol, node.Item("symbol").InnerText) Then
                        Deletefromtradebook()
                        Exit Sub
                    End If
                Next
            End If
            Dim response As MsgBoxResult = MsgBox("Do you wish to delete all stocks in tradebook?", MsgBoxStyle.YesNoCancel + MsgBoxStyle.DefaultButton1 + MsgBoxStyle.Question, Nothing)
            Select Case response
                Case MsgBoxResult.No
                    Exit Sub ' No
                Case MsgBoxResult.Cancel
                    Exit Sub
            End Select
            _xmlDocument.Load("tradebook.xml")
            Dim list As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
            Dim nodecount As Integer = list.Count
            ' Removal runs from the last index down, with a save after each node, as in the other
            ' bulk deletes.
            While nodecount > 0
                Dim nds As XmlNode = list.Item(nodecount - 1)
                nds.ParentNode.RemoveChild(nds)
                _xmlDocument.Save("tradebook.xml")
                nodecount = nodecount - 1
            End While
            tbook.Clear()
            tname.Clear()
            ListBox7.Items.Clear()
            TableToolStripMenuItem2_Click(Me, e)
        Catch
            MsgBox("Unable to delete this list.", MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Private Sub ToolStripButton35_Click(sender As Object, e As EventArgs) Handles ToolStripButton35.Click
        TableToolStripMenuItem2_Click(Me, e)
    End Sub

    Private Sub ToolStripButton36_Click(sender As Object, e As EventArgs) Handles ToolStripButton36.Click
        GraphToolStripMenuItem2_Click(Me, e)
    End Sub

    ''' <summary>
    ''' Builds a fresh Form2 instance on every click, unlike the button below, which reuses the
    ''' default instance. Before showing it, the list boxes switch to ListBox1, prot is set to 1 and
    ''' listlabels runs. The selected exchange is handed over as exch.
    ''' </summary>
    Private Sub ToolStripButton37_Click(sender As Object, e As EventArgs) Handles ToolStripButton37.Click
        Dim newform2 As New Form2
        Try
            ListBox5.Visible = False
            ListBox6.Visible = False
            ListBox1.Visible = True
            prot = 1
            listlabels()
            newform2.exch = ComboBox1.SelectedItem
            newform2.Show()
        Catch ex As Exception
            MsgBox("Error. Unable to open this window.", MsgBoxStyle.Exclamation)
        End Try

    End Sub

    ''' <summary>
    ''' Uses the default Form2 instance. Selecting tab index 1 (the second tab) after Show means the
    ''' form is already loaded when the tab is chosen.
    ''' </summary>
    Private Sub ToolStripButton38_Click(sender As Object, e As EventArgs) Handles ToolStripButton38.Click
        Form2.exch = ComboBox1.SelectedItem
        Form2.Show()
        Form2.TabControl1.SelectTab(1)
    End Sub

    ''' <summary>
    ''' Any exception from the forwarded handler is swallowed with no message.
    ''' </summary>
    Private Sub ToolStripButton39_Click(sender As Object, e As EventArgs) Handles ToolStripButton39.Click
        Try
            LinkLabel4_Click(Me, e)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Form11 receives currentname as its symbol. Its folder is "Yahoointra" when intra is 1 and
    ''' "Yahooeod" for any other value.
    ''' </summary>
    Private Sub ToolStripButton40_Click(sender As Object, e As EventArgs) Handles ToolStripButton40.Click
        Try
            Form11.symbol = currentname
            If intra = 1 Then
                Form11.mydir = "Yahoointra"
            Else
                Form11.mydir = "Yahooeod"
            End If
            Form11.Show()
        Catch
            MsgBox("Error. Unable to open the chart.", MsgBoxStyle.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Adds the current stock to the buylist. It rejects a symbol already in buylist.xml, fills the
    ''' in-memory caches from the file if they are empty, and asks the user for a date and price. It
    ''' then appends a new element to the file and the caches and redraws the buylist table. Any
    ''' unexpected failure, such as a missing file or malformed input, ends in the critical message
    ''' at the bottom.
    ''' </summary>
    Private Sub ToolStripButton41_Click(sender As Object, e As EventArgs) Handles ToolStripButton41.Click
        Dim found As Integer = 0
        Try
            _xmlDocument.Load("buylist.xml")
            Dim nodes As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
            For Each node As XmlNode In nodes
                If String.Equals(currentsymbol, node.Item("symbol").InnerText) Then
                    MsgBox("This stock " + currentname + " already exists in your buylist")
                    found = 1
                    Exit Sub
                End If
            Next
            ' The caches and ListBox2 are loaded from the file only while buylist is empty, so
            ' later clicks reuse what is already in memory.
            If buylist.Count = 0 Then
                _xmlDocument.Load("buylist.xml")
                Dim buynodes As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
                For Each buynode As XmlNode In buynodes
                    buylist.Add(buynode.Item("symbol").InnerText)
                    buyname.Add(buynode.Item("name").InnerText)
                    buydate.Add(buynode.Item("date").InnerText)
                    buyprice.Add(buynode.Item("price").InnerText)
                    ListBox2.Items.Add(buynode.Item("name").InnerText)
                Next
            End If
            If found = 0 Then
                ' The proposed values come from the last entry in ichart, at index countlist(0) -
                ' 1, taking the date and the value at the same index in lowlst. With a count of 0
                ' the index is -1 and the outer catch reports the error.
                Dim tradedate As Date = ichart.datelst(ichart.countlist(0) - 1)
                Dim tradeprice As Object = ichart.lowlst(ichart.countlist(0) - 1)
                ' The default text has the form "MM/dd/yyyy,price". InvariantCulture keeps the
                ' slashes regardless of the machine's locale. Cancel or an empty box returns "",
                ' which aborts without changes.
                Dim ans As String = InputBox("Please check the date and price of this stock. The latest values are shown below.", "Add " + currentname + " to buylist", tradedate.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "," & tradeprice)
                If ans = "" Then
                    Exit Sub
                End If
                ' Only digits, slashes, commas and periods are accepted.
                Dim pattern As String = "[^/,\.0-9]"
                ' The pattern matches any character other than a digit, slash, comma or period, so
                ' a successful match means the input is invalid. The handler then re-runs itself
                ' to prompt again, which also repeats the duplicate check.
                Dim r As Regex = New Regex(pattern)
                Dim m As Match = r.Match(ans)
                If m.Success Then
                    MsgBox("Invalid input. The date must be in MM/dd/yyyy format, price should be a decimal number")
                    ToolStripButton41_Click(Me, e)
                    Exit Sub
                End If
                ' Element 0 is the date and element 1 the price. Input without a comma has no
                ' element 1, which throws into the outer catch.
                Dim ansarr() As String = ans.Split(",")
                ' Slashes are allowed by the filter but stripped from the price, so "12/50" is
                ' stored as "1250".
                ansarr(1) = Regex.Replace(ansarr(1), "/", "")
                Dim gooddate() As String = ansarr(0).Split("/")
                ' MM/dd/yyyy is rearranged to yyyy-MM-dd before IsDate, so the check does not
                ' depend on the locale's day/month order. A date with fewer than three
                ' slash-separated parts throws into the outer catch.
                Dim datecheck As String = gooddate(2) + "-" + gooddate(0) + "-" + gooddate(1)
                If Not IsDate(datecheck) Then
                    MsgBox("The entered date is not valid, the date must be in MM/dd/yyyy format.")
                    ToolStripButton41_Click(Me, e)
                    Exit Sub
                End If
                ' The fragment below is built as raw text, so & must be written as &amp; for
                ' InnerXml to parse it. The Finally block restores the plain values even if the
                ' append fails, so the rest of the form always sees the unescaped strings.
                currentsymbol = currentsymbol.Replace("&", "&amp;")
                currentname = currentname.Replace("&", "&amp;")
                Try
                    ' The element is named after database(numbase) and has symbol, name, date and
                    ' price children. These are the same names the duplicate search and the cache
                    ' loader read.
                    Dim xstr As String = ("<" & database(numbase) & ">" & vbCrLf & ControlChars.Tab & "<symbol>" & currentsymbol & "</symbol>" & vbCrLf & ControlChars.Tab & "<name>" & currentname & "</name>" & vbCrLf & ControlChars.Tab & "<date>" & ansarr(0) & "</date>" & vbCrLf & ControlChars.Tab & "<price>" & ansarr(1) & "</price>" & vbCrLf & ControlChars.Tab & "  </" & database(numbase) & ">")
                    _xmlDocument.Load("buylist.xml")
                    Dim newelem As XmlDocumentFragment = _xmlDocument.CreateDocumentFragment()
                    newelem.InnerXml = xstr
                    Dim root As XmlNode = _xmlDocument.DocumentElement
                    ' The new element goes under the document root and the file is saved at once.
                    root.AppendChild(newelem)
                    _xmlDocument.Save("buylist.xml")
                Finally
                    currentsymbol = currentsymbol.Replace("&amp;", "&")
                    currentname = currentname.Replace("&amp;", "&")
                End Try
                ' The caches receive the unescaped symbol and name. ListBox2 is not added to here.
                buylist.Add(currentsymbol)
                buyname.Add(currentname)
                buydate.Add(ansarr(0))
                buyprice.Add(ansarr(1))
            End If
            TableToolStripMenuItem3_Click(Me, e)
        Catch
            MsgBox("Error! Unable to edit buylist. The data is likely corrupted", MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the other delete buttons, this one has no single-stock path and always offers to
    ''' clear the whole buylist.
    ''' </summary>
    Private Sub ToolStripButton42_Click(sender As Object, e As EventArgs) Handles ToolStripButton42.Click
        Try
            Dim response As MsgBoxResult = MsgBox("Do you wish to delete all stocks in buylist?", MsgBoxStyle.YesNoCancel + MsgBoxStyle.DefaultButton1 + MsgBoxStyle.Question, Nothing)
            Select Case response
                Case MsgBoxResult.No
                    Exit Sub ' No
                Case MsgBoxResult.Cancel
                    Exit Sub
            End Select
            _xmlDocument.Load("buylist.xml")
            Dim list As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
            Dim nodecount As Integer = list.Count
            ' Nodes are removed from the last index down, with a save after each one, before all
            ' four caches and ListBox2 are emptied.
            While nodecount > 0
                Dim nds As XmlNode = list.Item(nodecount - 1)
                nds.ParentNode.RemoveChild(nds)
                _xmlDocument.Save("buylist.xml")
                nodecount = nodecount - 1
            End While
            buylist.Clear()
            buyname.Clear()
            buydate.Clear()
            buyprice.Clear()
            ListBox2.Items.Clear()
            TableToolStripMenuItem3_Click(Me, e)
        Catch s As Exception
            MsgBox("Unable to delete this list.", MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Private Sub ToolStripButton43_Click(sender As Object, e As EventArgs) Handles ToolStripButton43.Click
        TableToolStripMenuItem3_Click(Me, e)
    End Sub

    Private Sub ToolStripButton44_Click(sender As Object, e As EventArgs) Handles ToolStripButton44.Click
        GraphToolStripMenuItem3_Click(Me, e)
    End Sub


    ''' <summary>
    ''' Form8 is shown first, then its Button5 handler is invoked directly on the loaded form.
    ''' </summary>
    Private Sub ToolStripButton46_Click(sender As Object, e As EventArgs) Handles ToolStripButton46.Click
        Form8.Show()
        Form8.Button5_Click(Me, e)
    End Sub

End Class
