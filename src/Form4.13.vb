' Handles menu actions that edit a portfolio record and add or remove watchlist records, plus a
' timer tick that redraws a graph. Records live in portfolio.xml and watchlist.xml as elements
' named by database.Item(numbase), and a record is matched when its "symbol" child equals the
' shared field currentsymbol. Every handler loads the file into the shared _xmlDocument, changes
' it, saves it, and then reloads it before the next read. User input is checked with a character
' regex and IsDate, and a rejected entry re-runs the handler to prompt again. Any exception ends
' in a message box.
Imports System.Xml
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Threading
Imports System.Drawing.Text
Imports TradingTools
Partial Public Class Form4
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Edits the date, price and quantity of the first portfolio record whose symbol equals
    ''' currentsymbol. The current values become the prompt's default text.
    ''' </summary>
    Private Sub EditPortfolioToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditPortfolioToolStripMenuItem.Click
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim orgdate As String
        Dim orgprice As Double
        Dim orgquantity
        Try

            _xmlDocument.Load("portfolio.xml")
            Dim n As XmlNodeList = _xmlDocument.GetElementsByTagName(database.Item(numbase))
            ' This first pass only reads the stored values to pre-fill the prompt. A non-numeric
            ' price text fails the implicit conversion to Double and goes to the Catch message.
            For Each node As XmlNode In n
                Dim truth1 As Boolean = String.Equals(currentsymbol, node.Item("symbol").InnerText)
                If truth1 = True Then
                    j = 1
                    orgdate = node.Item("date").InnerText
                    orgprice = node.Item("price").InnerText
                    orgquantity = node.Item("quantity").InnerText
                    Exit For
                End If
            Next
            If j = 1 Then
                Dim ss As String
                ss = InputBox("Enter the purchase date in MM/dd/yyyy format, purchase price and purchase quantity seperated by commas", "Edit portfolio", orgdate & "," & orgprice & "," & orgquantity)
                ' An empty result is treated as a cancel, so nothing is written.
                If ss = "" Then
                    Exit Sub
                End If
                ' The pattern matches any character other than a slash, comma, dot or digit, so a
                ' successful match means rejection. "01/15/2020,12.5,100" passes, while
                ' "01-15-2020,12.5,100" fails on the hyphens.
                Dim r As New Regex("[^/,\.0-9]")
                Dim bq As Match = r.Match(ss)
                If bq.Success Then
                    MsgBox("Invalid input. The date must be in MM/dd/yyyy format, price should be a decimal number and quantity should be an integer.")
                    ' The handler calls itself to show the prompt again, and this call exits once
                    ' the new call returns.
                    EditPortfolioToolStripMenuItem_Click(Me, e)
                    Exit Sub
                End If

                ' Slashes are removed from the price and quantity fields because the regex lets
                ' them through in any field. Input with fewer than three comma fields or date
                ' parts throws an index error here or on the next lines, and that error is caught
                ' below.
                Dim p() As String = ss.Split(New Char() {","c})
                p(1) = Regex.Replace(p(1), "/", "")
                p(2) = Regex.Replace(p(2), "/", "")
                Dim q() As String = p(0).Split(New Char() {"/"c})
                ' The date is reordered for IsDate. "01/15/2020" splits into {"01","15","2020"}
                ' and becomes "2020-01-15".
                Dim be As String = q(2) + "-" + q(0) + "-" + q(1)
                If Not IsDate(be) Then
                    MsgBox("The entered date is not valid, the date must be in MM/dd/yyyy format.")
                    EditPortfolioToolStripMenuItem_Click(Me, e)
                    Exit Sub
                End If


                ' The document is reloaded before writing, so the edit applies to the file as it
                ' is on disk now. Only the first matching record is changed.
                _xmlDocument.Load("portfolio.xml")
                Dim n1 As XmlNodeList = _xmlDocument.GetElementsByTagName(database.Item(numbase))
                For Each node As XmlNode In n1
                    Dim truth1 As Boolean = String.Equals(currentsymbol, node.Item("symbol").InnerText)
                    If truth1 = True Then
                        node.Item("date").InnerText = p(0)
                        node.Item("price").InnerText = p(1)
                        node.Item("quantity").InnerText = p(2)
                        _xmlDocument.Save("portfolio.xml")
                        Exit For
                    End If
                Next
                MsgBox("The stock " + currentsymbol + " has been updated")

            ElseIf j = 0 Then
                MsgBox("Stock " + currentsymbol + " not found in your portfolio")

            End If
        Catch
            MsgBox("Error! The data is likely corrupted", MsgBoxStyle.Critical)
        End Try

    End Sub

    ''' <summary>
    ''' When Timer1 ticks, it stops the other timers and the split timer first. It redraws the graph
    ''' only while the first context-menu item is disabled and the local hour is before 21.
    ''' Otherwise it stops itself, and any exception is swallowed.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            Timer2.Enabled = False
            Timer3.Enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False
            splitTimeroff()
            If ContextMenuStrip1.Items(0).Enabled = False And Now.Hour < 21 Then
                GraphToolStripMenuItem_Click(Me, e)
            Else
                Timer1.Enabled = False
            End If
        Catch
        End Try

    End Sub


    ''' <summary>
    ''' Adds currentsymbol to the watchlist unless a record with that symbol already exists. It
    ''' offers the latest stored date and low price as defaults, then rebuilds the in-memory
    ''' watchlist from the file.
    ''' </summary>
    Private Sub AddToWatchlistToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddToWatchlistToolStripMenuItem.Click
        Dim state As Integer = 0
        Try
            _xmlDocument.Load("watchlist.xml")
            Dim n As XmlNodeList = _xmlDocument.GetElementsByTagName(database.Item(numbase))
            For Each node As XmlNode In n
                Dim truth1 As Boolean = String.Equals(currentsymbol, node.Item("symbol").InnerText)
                If truth1 = True Then
                    MsgBox("This stock " + currentsymbol + " already exists in your watchlist.")
                    state = 1
                    Exit Sub
                End If
            Next

            ' The symbol is looked up in realdir first. If it is not found there, eoddir is opened
            ' and the symbol is looked up there.
            _metaLib.OpenDirectory(realdir, FileAccess.ReadWrite)
            If _metaLib.OpenSecuritySymbol(currentsymbol) = True Then
                state = 0
            Else
                _metaLib.OpenDirectory(eoddir, FileAccess.ReadWrite)
                _metaLib.OpenSecuritySymbol(currentsymbol)
                state = 0

            End If

            If state = 0 Then
                ' The last price record supplies the defaults. Its MLDate text is sliced as year,
                ' month and day, so "20200115" becomes "2020-01-15" before CDate.
                _metaLib.SeekForLastRecord()
                Dim pr As PriceRecord = _metaLib.ReadPriceRecord
                Dim rd As String = pr.Date.MLDate
                Dim dateAr() As String = {rd.Substring(0, 4), rd.Substring(4, 2), rd.Substring(6, 2)}
                Dim dateString As String = Join(dateAr, "-")
                Dim actualDate As Date = CDate(dateString)
                Dim actualPrice
                actualPrice = Math.Round(pr.Low, 2)
                Dim ss As String
                ss = InputBox("Enter the purchase date in MM/dd/yyyy format and purchase price separated by commas", "Add " + currentname + " to watchlist", actualDate.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "," & actualPrice)
                If ss = "" Then
                    Exit Sub
                End If
                Dim r As New Regex("[^/,\.0-9]")
                Dim bq As Match = r.Match(ss)
                If bq.Success Then
                    MsgBox("Invalid input. The date must be in MM/dd/yyyy format and price should be a decimal number.")
                    AddToWatchlistToolStripMenuItem_Click(Me, e)
                    Exit Sub
                End If
                Dim p() As String = ss.Split(New Char() {","c})
                ' Only the price needs its slashes removed here, because a watchlist entry has two
                ' fields.
                p(1) = Regex.Replace(p(1), "/", "")
                Dim q() As String = p(0).Split(New Char() {"/"c})
                Dim be As String = q(2) + "-" + q(0) + "-" + q(1)
                If Not IsDate(be) Then
                    MsgBox("The entered date is not valid, the date must be in MM/dd/yyyy format.")
                    AddToWatchlistToolStripMenuItem_Click(Me, e)
                    Exit Sub
                End If

                ' The fragment's InnerXml is parsed as markup, so a bare ampersand in the symbol
                ' or name would fail to parse. Both shared fields are escaped only while the XML
                ' string is built, and they are restored right after the save.
                currentsymbol = currentsymbol.Replace("&", "&amp;")
                currentname = currentname.Replace("&", "&amp;")

                ' The new element is appended as the last child of the root, so the watchlist
                ' keeps entries in the order they were added.
                Dim xml As String = "<" & database.Item(numbase) & ">" & ControlChars.CrLf & ControlChars.Tab & "<symbol>" & currentsymbol & "</symbol>" & ControlChars.CrLf & ControlChars.Tab & "<name>" & currentname & "</name>" & ControlChars.CrLf & ControlChars.Tab & "<date>" & p(0) & "</date>" & ControlChars.CrLf & ControlChars.Tab & "<price>" & p(1) & "</price>" & ControlChars.CrLf & ControlChars.Tab & "  </" & database.Item(numbase) & ">"
                _xmlDocument.Load("watchlist.xml")
                Dim frag As XmlDocumentFragment = _xmlDocument.CreateDocumentFragment
                frag.InnerXml = (xml)
                Dim elem As XmlNode = _xmlDocument.DocumentElement
                elem.AppendChild(frag)
                _xmlDocument.Save("watchlist.xml")
                currentsymbol = currentsymbol.Replace("&amp;", "&")
                currentname = currentname.Replace("&amp;", "&")
                MsgBox("Stock " + currentsymbol + " added to your watchlist.")

            End If
            ' watchsymbol, watchname and ListBox6 are refilled together from the saved file, so
            ' the same index refers to the same record in all three.
            watchsymbol.Clear()
            watchname.Clear()
            ListBox6.Items.Clear()
            _xmlDocument.Load("watchlist.xml")
            Dim o As XmlNodeList = _xmlDocument.GetElementsByTagName(database.Item(numbase))
            For Each node1 As XmlNode In o
                ListBox6.Items.Add(node1.Item("symbol").InnerText)
                watchsymbol.Add(node1.Item("symbol").InnerText)
                watchname.Add(node1.Item("name").InnerText)
            Next
        Catch
            ' The shared fields are restored here too, so an error after escaping does not leave
            ' "&amp;" in currentsymbol or currentname for other handlers.
            If currentsymbol IsNot Nothing Then currentsymbol = currentsymbol.Replace("&amp;", "&")
            If currentname IsNot Nothing Then currentname = currentname.Replace("&amp;", "&")
            MsgBox("Unable to add this stock to watchlist! The data is likely corrupted", MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the first watchlist record whose symbol equals currentsymbol after the user
    ''' confirms. The in-memory lists and ListBox6 are then rebuilt from the saved file.
    ''' </summary>
    Private Sub DeleteFromWatchlistToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteFromWatchlistToolStripMenuItem.Click
        Dim i As Integer = 0
        Try

            _xmlDocument.Load("watchlist.xml")
            Dim n As XmlNodeList = _xmlDocument.GetElementsByTagName(database.Item(numbase))
            For Each node As XmlNode In n
                Dim truth1 As Boolean = String.Equals(currentsymbol, node.Item("symbol").InnerText)
                If truth1 = True Then
                    i = 1
                    Exit For
                End If
            Next
            If i = 1 Then
                Dim result1 As MsgBoxResult = MsgBox("Do you want to delete stock " + currentsymbol + " from your watchlist?", MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Question)
                ' Only the No and Cancel results stop the delete. Any other button result goes on
                ' to remove the record.
                If result1 = MsgBoxResult.No Then
                    Exit Sub
                End If
                If result1 = MsgBoxResult.Cancel Then
                    Exit Sub
                End If

                ' The file is read again before removing, and only the first match is detached
                ' from its parent before saving.
                _xmlDocument.Load("watchlist.xml")
                Dim n2 As XmlNodeList = _xmlDocument.GetElementsByTagName(database.Item(numbase))
                For Each node As XmlNode In n2
                    Dim truth1 As Boolean = String.Equals(currentsymbol, node.Item("symbol").InnerText)
                    If truth1 = True Then

                        node.ParentNode.RemoveChild(node)
                        _xmlDocument.Save("watchlist.xml")
                        Exit For

                    End If
                Next
                ' The lists are refilled from the saved file, the same way as after an add, so
                ' their indexes stay aligned with ListBox6.
                watchsymbol.Clear()
                watchname.Clear()
                ListBox6.Items.Clear()
                _xmlDocument.Load("watchlist.xml")
                Dim o As XmlNodeList = _xmlDocument.GetElementsByTagName(database.Item(numbase))
                For Each node1 As XmlNode In o
                    ListBox6.Items.Add(node1.Item("symbol").InnerText)
                    watchsymbol.Add(node1.Item("symbol").InnerText)
                    watchname.Add(node1.Item("name").InnerText)
                Next
                MsgBox("The stock " + currentsymbol + " removed from your watchlist")

            ElseIf i = 0 Then
                MsgBox("Stock " + currentsymbol + " not found in your watchlist")

            End If
        Catch
            MsgBox("Error! The data is likely corrupted", MsgBoxStyle.Critical)
        End Try
    End Sub

End Class
