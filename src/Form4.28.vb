' Builds the security list from either the intraday or the end-of-day data folder and keeps a
' per-tag buy list in sync between buylist.xml and in-memory lists. switchcharts reads the
' intraday toggle, checks the chosen folder, clears the previous symbol data and fills ListBox1,
' stocksymbol, stockname and the search box's autocomplete source in one pass. The buy-list
' handlers always change buylist.xml first and save it, then mirror the change in buylist,
' buyname, buydate, buyprice and ListBox2. The remaining handlers open other forms, point the
' embedded browser at help pages, or give toolbars a fresh renderer after layout.
Imports System.Xml
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Partial Public Class Form4
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the security list after the intraday toggle changes. Each branch follows the same
    ''' order: check the folder, clear the symbol lists, list box and autocomplete source, read the
    ''' securities, set intra (1 intraday, 0 end-of-day), then select the first entry.
    ''' </summary>
    Public Function switchcharts()
        Try
            timeinterval = 1
            ' The buy and sell lists and their list boxes are emptied on every switch, even if the
            ' folder check then fails. This leaves buylist.Count at 0, so the next add in
            ' ToolStripButton41_Click reloads the buy list from the file.
            franklinrank.Clear()
            buylist.Clear()
            buyname.Clear()
            buydate.Clear()
            buyprice.Clear()
            selllist.Clear()
            sellname.Clear()
            ListBox2.Items.Clear()
            ListBox3.Items.Clear()
            If ToolStripButton40.Checked = True Then
                ' The folder is checked before anything else is cleared. On failure the previous
                ' symbol list stays as it was and the toggle is set back to unchecked.
                If _metaLib.IsMetaStockDirectory(realdir) = False Then
                    MsgBox("The selected intraday folder does not contain any valid Metastock files.", MsgBoxStyle.Information)
                    ToolStripButton40.Checked = False
                    Exit Try
                End If

                stocksymbol.Clear()
                stockname.Clear()
                ListBox1.Items.Clear()
                ToolStripTextBox1.AutoCompleteCustomSource.Clear()
                ''intraday button has been set to checked, so create a list of intraday symbols and names then load them on listbox
                _metaLib.OpenDirectory(realdir, IO.FileAccess.Read)
                For Each n In _metaLib.Securities
                    Dim m As String
                    ' Shows whichever of name and symbol is longer, and the name wins a tie. For
                    ' example, name "ACME CORP" with symbol "ACME" shows the name, while an empty
                    ' name with symbol "XYZ" shows "XYZ". The autocomplete source gets the raw
                    ' name whatever is displayed.
                    If n.Name.Length >= n.Symbol.Length Then
                        m = n.Name
                    Else
                        m = n.Symbol
                    End If
                    ListBox1.Items.Add(m)
                    ' stocksymbol and stockname are appended in the same order as ListBox1.Items,
                    ' so an item's index in the list box finds its symbol and its display name.
                    stocksymbol.Add(n.Symbol)
                    stockname.Add(m)
                    ToolStripTextBox1.AutoCompleteCustomSource.Add(n.Name)
                    ' When verify.active is 0 the loop stops after ten securities: the tenth Add
                    ' makes Count 10, which is greater than 9.
                    If verify.active = 0 And stocksymbol.Count > 9 Then Exit For ''demo version only supports listing a maximum number of 10 items
                Next
                _metaLib.CloseDirectory()
                intra = 1
                ' Setting index 0 on an empty list box throws, and the empty Catch below swallows
                ' the exception, leaving nothing selected.
                ListBox1.SelectedIndex = 0
            End If
            ' This is a separate If rather than an Else. After a successful intraday load the
            ' toggle is still checked, so this block is skipped. After a failed intraday check,
            ' Exit Try has already left the method.
            If ToolStripButton40.Checked = False Then
                ''intraday button has been set to unchecked, so create a list of EOD symbols and names then load them on listbox
                If _metaLib.IsMetaStockDirectory(eoddir) = False Then
                    MsgBox("The selected EOD folder does not contain any valid Metastock files.", MsgBoxStyle.Information)
                    ToolStripButton40.Checked = True
                    Exit Try
                End If
                stocksymbol.Clear()
                stockname.Clear()
                ListBox1.Items.Clear()
                ToolStripTextBox1.AutoCompleteCustomSource.Clear()
                If franklinrank.Count > 0 Then
                    checkme.StockList.DefaultView.Sort = "franklin Desc"
                    For Each row As System.Data.DataRowView In checkme.StockList.DefaultView
                        ListBox1.Items.Add(row("name"))
                        stocksymbol.Add(row("symbol"))
                        stockname.Add(row("name"))
                        ToolStripTextBox1.AutoCompleteCustomSource.Add(row("name"))
                    Next
                Else
                    ' Uses the same longer-of-name-or-symbol rule and the same ten-item limit as
                    ' the intraday branch, reading from eoddir instead of realdir.
                    _metaLib.OpenDirectory(eoddir, IO.FileAccess.Read)
                    For Each n In _metaLib.Securities
                        Dim m As String
                        If n.Name.Length >= n.Symbol.Length Then
                            m = n.Name
                        Else
                            m = n.Symbol
                        End If
                        ListBox1.Items.Add(m)
                        stocksymbol.Add(n.Symbol)
                        stockname.Add(m)
                        ToolStripTextBox1.AutoCompleteCustomSource.Add(n.Name)
                        If verify.active = 0 And stocksymbol.Count > 9 Then Exit For
                    Next
                    _metaLib.CloseDirectory()
                End If
                intra = 0
                ListBox1.SelectedIndex = 0
            End If
        Catch ex As Exception
            ''DO NOTHING WHEN AN ERROR OCCURS
        End Try
    End Function


    ''' <summary>
    ''' switchcharts reads the toggle's Checked state to decide which folder to load.
    ''' </summary>
    Public Sub ToolStripButton40_Click(sender As Object, e As EventArgs) Handles ToolStripButton40.Click
        Call switchcharts()
    End Sub
    ''' <summary>
    ''' Passes both folder paths to Form10 and shows its second tab (index 1). Only when the
    ''' intraday toggle is checked does it run RadioButton4's click handler and then check that
    ''' button; otherwise it returns right after Show.
    ''' </summary>
    Private Sub ToolStripButton38_Click(sender As Object, e As EventArgs) Handles ToolStripButton38.Click
        Form10.eoddirectory = eoddir
        Form10.intradaydirectory = realdir
        Form10.TabControl1.SelectTab(1)
        Form10.Show()
        If ToolStripButton40.Checked = True Then
            Form10.RadioButton4_Click(Me, e)
        Else
            Exit Sub
        End If
        Form10.RadioButton4.Checked = True
    End Sub

    ''' <summary>
    ''' Adds the charted security to the buy list. The steps run in this order: reject a symbol
    ''' already in buylist.xml, load the file into memory once, prompt for date and price, validate,
    ''' append a record to the file and save it, then append the same values in memory.
    ''' currentsymbol and currentname are copied first so they can be restored after escaping.
    ''' </summary>
    Private Sub ToolStripButton41_Click(sender As Object, e As EventArgs) Handles ToolStripButton41.Click
        Dim errornumber = 0
        Dim rawsymbol As String = currentsymbol
        Dim rawname As String = currentname
        Try


            Dim ne As XmlNodeList
            _xmlDocument.Load("buylist.xml")
            ' Only elements whose tag is database(numbase) are read. The duplicate check and the
            ' list load therefore see just the records under the current tag.
            ne = _xmlDocument.GetElementsByTagName(database(numbase))
            For Each entry As XmlNode In ne

                If String.Equals(currentsymbol, entry("symbol").InnerText) = True Then
                    MsgBox("This stock " & currentname & " already exists in your buylist")
                    errornumber = 1
                    Exit Sub
                End If
            Next
            ' The buy lists are filled from the file only once, while they are empty and autoscan
            ' is off. After that, new entries are appended in memory after the file is saved.
            If buylist.Count = 0 And autoscan = False Then
                _xmlDocument.Load("buylist.xml")
                ne = _xmlDocument.GetElementsByTagName(database(numbase))

                For Each entry As XmlNode In ne
                    buylist.Add(entry("symbol").InnerText)
                    buyname.Add(entry("entry").InnerText)
                    buydate.Add(entry("date").InnerText)
                    buyprice.Add(entry("price").InnerText)
                    ListBox2.Items.Add(entry("entry").InnerText)
                Next
            End If


            If errornumber = 0 Then

                ' The prompt's defaults come from the last bar in ichart, at index countlist(0) -
                ' 1, and use its low price. The invariant culture keeps slash separators and a dot
                ' decimal whatever the machine locale is, giving for example "03/15/2016,12.5".
                Dim mdate As Date = ichart.datelst(ichart.countlist(0) - 1)
                Dim mprice As Object = ichart.lowlst(ichart.countlist(0) - 1)
                Dim inputvalue As String
                inputvalue = InputBox("Please check the date and price of this stock. The latest values are shown below.", "Add " & currentname & " to buylist", mdate.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "," & Convert.ToString(mprice, System.Globalization.CultureInfo.InvariantCulture))
                ' InputBox returns an empty string on Cancel or when the box is cleared, and both
                ' cases add nothing.
                If inputvalue = "" Then
                    Exit Sub
                End If
                ' Any character other than digits, '/', ',' or '.' rejects the input.
                Dim rgx As New System.Text.RegularExpressions.Regex("[^/,\.0-9]")
                Dim mr As System.Text.RegularExpressions.Match = rgx.Match(inputvalue)

                If mr.Success Then
                    MsgBox("Invalid input. The date must be in MM/dd/yyyy format, price should be a decimal number")
                    ' On bad input the handler calls itself. This re-runs the duplicate check and
                    ' shows the prompt again with fresh defaults.
                    ToolStripButton41_Click(Me, e)
                    Exit Sub
                End If

                ' The comma splits the input: inputs(0) is the date and inputs(1) the price. Input
                ' without a comma has no inputs(1), and the resulting exception lands in the Catch
                ' below.
                Dim inputs() As String = inputvalue.Split(New Char() {","c})
                ' Slashes typed into the price part are removed, so "12/5" becomes "125".
                inputs(1) = Regex.Replace(inputs(1), "/", "")
                Dim dateparts() As String = inputs(0).Split(New Char() {"/"c})
                ' Reorders MM/dd/yyyy as yyyy-MM-dd before IsDate, so the check does not depend on
                ' the locale's day/month order; "03/15/2016" becomes "2016-03-15". A date with
                ' fewer than three parts throws at dateparts(2) and goes to the Catch.
                Dim datecompare As String = dateparts(2) & "-" & dateparts(0) & "-" & dateparts(1)

                If Not IsDate(datecompare) Then
                    MsgBox("The entered date is not valid, the date must be in MM/dd/yyyy format.")
                    ToolStripButton41_Click(Me, e)
                    Exit Sub
                End If
                ''check for invalid characters in symbol and name 20161216
                currentsymbol = System.Security.SecurityElement.Escape(currentsymbol)
                currentname = System.Security.SecurityElement.Escape(currentname)
                Dim xcontent As String
                ' Each record is one element holding symbol, name, date and price children. It is
                ' appended under the document root.
                xcontent = "<" & database(numbase) & ">" & vbCrLf & vbTab & "<symbol>" & currentsymbol & "</symbol>" & vbCrLf & vbTab & "<name>" & currentname & "</name>" & vbCrLf & vbTab & "<date>" & inputs(0) & "</date>" & vbCrLf & vbTab & "<price>" & inputs(1) & "</price>" & vbCrLf & vbTab & "  </" & database(numbase) & ">"
                ' The file is loaded again right before the append, so the new fragment is added
                ' to what is on disk at that moment.
                _xmlDocument.Load("buylist.xml")
                Dim node As XmlDocumentFragment = _xmlDocument.CreateDocumentFragment()
                node.InnerXml = xcontent
                Dim root As XmlNode = _xmlDocument.DocumentElement
                root.AppendChild(node)
                _xmlDocument.Save("buylist.xml")
                ' Undoes the escaping after the save, so the in-memory lists and the list box hold
                ' the raw text. The duplicate check above also compares raw text against
                ' InnerText, which is unescaped.
                currentsymbol = rawsymbol
                currentname = rawname
                ' The in-memory lists get the raw text, plus date and price exactly as typed. They
                ' are appended in the same order as ListBox2 so one index addresses all five.
                buylist.Add(currentsymbol)
                buyname.Add(currentname)
                ListBox2.Items.Add(currentname)
                buydate.Add(inputs(0))
                buyprice.Add(inputs(1))
            End If


            TableToolStripMenuItem3_Click(Me, e)

        Catch ex As Exception
            ' Restoring here covers an exception raised after escaping, such as a failed Load or
            ' Save, so the shared fields never keep the escaped text.
            currentsymbol = rawsymbol
            currentname = rawname
            MsgBox("Error! Unable to edit buylist. The data is likely corrupted", MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes every record under the current tag from buylist.xml, then empties the in-memory buy
    ''' lists and ListBox2.
    ''' </summary>
    Private Sub ToolStripButton42_Click(sender As Object, e As EventArgs) Handles ToolStripButton42.Click
        Try
            Dim note As MsgBoxResult
            ' Only No and Cancel stop the delete; any other button result falls through and
            ' deletes everything.
            note = MsgBox("Do you wish to delete all stocks in buylist?", vbOKCancel + vbQuestion + vbAbortRetryIgnore)
            If note = MsgBoxResult.No Then Exit Sub
            If note = MsgBoxResult.Cancel Then Exit Sub

            _xmlDocument.Load("buylist.xml")
            Dim ne As XmlNodeList
            ne = _xmlDocument.GetElementsByTagName(database(numbase))
            Dim totalcount As Integer = ne.Count
            Dim temp As XmlNode
            ' Removes from the last index down, so the lower indices stay valid as nodes leave;
            ' with three records it removes index 2, then 1, then 0. The file is saved after each
            ' removal.
            While totalcount > 0
                temp = ne.Item(totalcount - 1)
                temp.ParentNode.RemoveChild(temp)
                _xmlDocument.Save("buylist.xml")
                totalcount = totalcount - 1
            End While
            ' The memory lists are cleared only after the file loop completes. An exception part
            ' way through leaves them unchanged even though some records are already gone from the
            ' file.
            buylist.Clear()
            buyname.Clear()
            buydate.Clear()
            buyprice.Clear()
            ListBox2.Items.Clear()
            TableToolStripMenuItem3_Click(Me, e)

        Catch ex As Exception
            MsgBox("Unable to delete this list.", MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Private Sub ToolStripButton43_Click(sender As Object, e As EventArgs) Handles ToolStripButton43.Click
        TableToolStripMenuItem3_Click(Me, e)
    End Sub

    Private Sub ToolStripButton44_Click(sender As Object, e As EventArgs) Handles ToolStripButton44.Click
        GraphToolStripMenuItem3_Click(Me, e)
    End Sub

    Private Sub ToolStrip2_LayoutCompleted(sender As Object, e As EventArgs) Handles ToolStrip2.LayoutCompleted
        ' Runs after every layout pass of ToolStrip2 and assigns a new renderer instance each
        ' time.
        ToolStrip2.Renderer = New MainFormToolStripRenderer
    End Sub

    Private Sub ToolStrip1_LayoutCompleted(sender As Object, e As EventArgs) Handles ToolStrip1.LayoutCompleted
        ToolStrip1.Renderer = New MainFormToolStripRenderer
    End Sub
    Private Sub ToolStripButton46_Click(sender As Object, e As EventArgs) Handles ToolStripButton46.Click
        ' Shows Form8, then runs its Button5 click handler directly as if that button were
        ' pressed.
        Form8.Show()
        Form8.Button5_Click(Me, e)

    End Sub

    Private Sub ToolStripButton47_Click(sender As Object, e As EventArgs) Handles ToolStripButton47.Click
        Form8.Show()
        ' Tab index 2 is Form8's third tab.
        Form8.TabControl1.SelectTab(2)
    End Sub

    Private Sub ToolStripButton48_Click(sender As Object, e As EventArgs) Handles ToolStripButton48.Click
        Try
            ' Any exception from showing Form16 is ignored.
            Form16.Show()
        Catch ex As Exception
            ''do nothing when an error occurs
        End Try
    End Sub

    ''' <summary>
    ''' Each help item runs LinkLabel2's click handler and browsersetup before navigating the
    ''' embedded WebBrowser1, then gives the browser focus. The handlers for items 5 to 20 and 39
    ''' repeat this pattern with other pages.
    ''' </summary>
    Private Sub ToolStripMenuItem4_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem4.Click
        LinkLabel2_Click(Me, e)
        browsersetup()
        WebBrowser1.Navigate("http://www.chartingsupport.example/Support.html")
        WebBrowser1.Focus()
    End Sub

    Private Sub ToolStripMenuItem5_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem5.Click
        LinkLabel2_Click(Me, e)
        browsersetup()
        WebBrowser1.Navigate("http://www.investopedia.com/university/technical/")
        WebBrowser1.Focus()
    End Sub

    Private Sub ToolStripMenuItem7_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem7.Click
        LinkLabel2_Click(Me, e)
        browsersetup()
        WebBrowser1.Navigate("http://www.investopedia.com/terms/s/sma.asp")
        WebBrowser1.Focus()
    End Sub

    Private Sub ToolStripMenuItem8_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem8.Click
        LinkLabel2_Click(Me, e)
        browsersetup()
        WebBrowser1.Navigate("http://www.investopedia.com/terms/e/ema.asp")
        WebBrowser1.Focus()
    End Sub

    Private Sub ToolStripMenuItem9_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem9.Click
        LinkLabel2_Click(Me, e)
        browsersetup()
        WebBrowser1.Navigate("https://www.youtube.com/watch?v=6UFNrnlhSM8")
        WebBrowser1.Focus()
    End Sub

    Private Sub ToolStripMenuItem10_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem10.Click
        LinkLabel2_Click(Me, e)
        browsersetup()
        WebBrowser1.Navigate("http://www.investopedia.com/terms/s/stochasticoscillator.asp")
        WebBrowser1.Focus()
    End Sub

    Private Sub ToolStripMenuItem11_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem11.Click
        LinkLabel2_Click(Me, e)
        browsersetup()
        WebBrowser1.Navigate("http://www.investopedia.com/terms/r/rsi.asp")
        WebBrowser1.Focus()
    End Sub

    Private Sub ToolStripMenuItem12_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem12.Click
        LinkLabel2_Click(Me, e)
        browsersetup()
        WebBrowser1.Navigate("http://www.investopedia.com/terms/a/aroonoscillator.asp")
        WebBrowser1.Focus()
    End Sub

    Private Sub ToolStripMenuItem13_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem13.Click
        LinkLabel2_Click(Me, e)
        browsersetup()
        WebBrowser1.Navigate("http://www.investopedia.com/terms/m/macd.asp")
        WebBrowser1.Focus()
    End Sub

    Private Sub ToolStripMenuItem14_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem14.Click
        LinkLabel2_Click(Me, e)
        browsersetup()
        WebBrowser1.Navigate("http://www.investopedia.com/terms/m/mfi.asp")
        WebBrowser1.Focus()
    End Sub

    Private Sub ToolStripMenuItem15_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem15.Click
        LinkLabel2_Click(Me, e)
        browsersetup()
        WebBrowser1.Navigate("http://www.investopedia.com/terms/p/pricerateofchange.asp")
        WebBrowser1.Focus()
    End Sub

    Private Sub ToolStripMenuItem16_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem16.Click
        LinkLabel2_Click(Me, e)
        browsersetup()
        WebBrowser1.Navigate("http://www.investopedia.com/terms/c/chaikinoscillator.asp")
        WebBrowser1.Focus()
    End Sub

    Private Sub ToolStripMenuItem17_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem17.Click
        LinkLabel2_Click(Me, e)
        browsersetup()
        WebBrowser1.Navigate("http://www.investopedia.com/university/stocks/")
        WebBrowser1.Focus()
    End Sub

    Private Sub ToolStripMenuItem18_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem18.Click
        LinkLabel2_Click(Me, e)
        browsersetup()
        WebBrowser1.Navigate("http://www.investopedia.com/university/futures/")
        WebBrowser1.Focus()
    End Sub

    Private Sub ToolStripMenuItem19_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem19.Click
        LinkLabel2_Click(Me, e)
        browsersetup()
        WebBrowser1.Navigate("http://www.investopedia.com/university/options/")
        WebBrowser1.Focus()
    End Sub

    Private Sub ToolStripMenuItem20_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem20.Click
        LinkLabel2_Click(Me, e)
        browsersetup()
        WebBrowser1.Navigate("http://www.investopedia.com/university/commodities/")
        WebBrowser1.Focus()
    End Sub

    ''' <summary>
    ''' Items 21 to 37 have no pages of their own. Each one forwards to a handler from 4 to 20 (21
    ''' to 4, 22 to 5, 24 to 7, and so on), so two menu entries open the same page.
    ''' </summary>
    Private Sub ToolStripMenuItem21_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem21.Click
        ToolStripMenuItem4_Click(Me, e)
    End Sub

    Private Sub ToolStripMenuItem22_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem22.Click
        ToolStripMenuItem5_Click(Me, e)
    End Sub
    Private Sub ToolStripMenuItem24_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem24.Click
        ToolStripMenuItem7_Click(Me, e)
    End Sub

    Private Sub ToolStripMenuItem25_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem25.Click
        ToolStripMenuItem8_Click(Me, e)
    End Sub

    Private Sub ToolStripMenuItem26_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem26.Click
        ToolStripMenuItem9_Click(Me, e)
    End Sub

    Private Sub ToolStripMenuItem27_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem27.Click
        ToolStripMenuItem10_Click(Me, e)
    End Sub

    Private Sub ToolStripMenuItem28_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem28.Click
        ToolStripMenuItem11_Click(Me, e)
    End Sub

    Private Sub ToolStripMenuItem29_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem29.Click
        ToolStripMenuItem12_Click(Me, e)
    End Sub

    Private Sub ToolStripMenuItem30_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem30.Click
        ToolStripMenuItem13_Click(Me, e)
    End Sub

    Private Sub ToolStripMenuItem31_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem31.Click
        ToolStripMenuItem14_Click(Me, e)
    End Sub

    Private Sub ToolStripMenuItem32_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem32.Click
        ToolStripMenuItem15_Click(Me, e)
    End Sub

    Private Sub ToolStripMenuItem33_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem33.Click
        ToolStripMenuItem16_Click(Me, e)
    End Sub

    Private Sub ToolStripMenuItem34_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem34.Click
        ToolStripMenuItem17_Click(Me, e)
    End Sub

    Private Sub ToolStripMenuItem35_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem35.Click
        ToolStripMenuItem18_Click(Me, e)
    End Sub

    Private Sub ToolStripMenuItem36_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem36.Click
        ToolStripMenuItem19_Click(Me, e)
    End Sub

    Private Sub ToolStripMenuItem37_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem37.Click
        ToolStripMenuItem20_Click(Me, e)
    End Sub

    Private Sub ToolStripMenuItem39_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem39.Click
        LinkLabel2_Click(Me, e)
        browsersetup()
        WebBrowser1.Navigate("http://metastock.com/lorverio2m")
        WebBrowser1.Focus()
    End Sub

    ''' <summary>
    ''' Process.Start hands the link to the system's default handler rather than WebBrowser1, and
    ''' any failure to launch is ignored.
    ''' </summary>
    Private Sub ToolStripMenuItem40_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem40.Click
        Dim url As String
        url = "https://youtu.be/VXuXPQx0zpc"
        Try
            System.Diagnostics.Process.Start(url)
        Catch ex As Exception
            ''do nothing when an error occurs
        End Try
    End Sub

    ''' <summary>
    ''' Like the other LayoutCompleted handlers, this puts a fresh renderer on ToolStrip9 after each
    ''' layout.
    ''' </summary>
    Private Sub ToolStrip9_LayoutCompleted(sender As Object, e As EventArgs) Handles ToolStrip9.LayoutCompleted
        ToolStrip9.Renderer = New MainFormToolStripRenderer
    End Sub

    Private Sub ToolStrip10_LayoutCompleted(sender As Object, e As EventArgs)
        ToolStrip10.Renderer = New MainFormToolStripRenderer
    End Sub

    Private Sub ToolStrip11_LayoutCompleted(sender As Object, e As EventArgs)
        ToolStrip11.Renderer = New MainFormToolStripRenderer
    End Sub

    Private Sub ToolStrip12_LayoutCompleted(sender As Object, e As EventArgs)
        ToolStrip12.Renderer = New MainFormToolStripRenderer
    End Sub
End Class
