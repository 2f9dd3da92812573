' Shows the results of a background stock scan, saves the buy list to buylist.xml, and adds the
' current stock to portfolio.xml. Both files are edited the same way: load into the shared
' _xmlDocument, find entries by the element name database(numbase), and append new entries parsed
' from hand-built XML strings. A symbol or name has its & escaped while it is written and restored
' afterwards. When autoscan is on, Timer6 starts the next scan through scannersetup, using filter1
' and filter2, once each scan completes. The indicator menu items pass their own number to
' plotchart.
Imports System.IO
Imports System.Xml
Imports TradingTools
Imports System.Text.RegularExpressions

Partial Public Class Form4
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Scan period in minutes; it is multiplied by 60000 to get the Timer6 interval in
    ''' milliseconds.
    ''' </summary>
    Public scaninterval As Integer
    ''' <summary>
    ''' numbase picks the XML element name from database. filter1 and filter2 are converted to
    ''' Integer and String when Timer6 passes them to scannersetup.
    ''' </summary>
    Public numbase, filter1, filter2 As Object

    ''' <summary>
    ''' Runs on the UI thread once the scan worker ends. It reloads ListBox2 and ListBox3 from
    ''' buyname and sellname, resets the progress UI, writes buylist into buylist.xml, re-arms or
    ''' stops Timer6, and may call rankresult.
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        Try
            Dim ibuyname, isellname As Object
            ListBox2.Items.Clear()
            ListBox3.Items.Clear()
            For Each ibuyname In buyname
                ListBox2.Items.Add(ibuyname)
            Next
            For Each isellname In sellname
                ListBox3.Items.Add(isellname)
            Next
            ToolStripButton15.Enabled = True
            ToolStripButton14.Enabled = False
            ToolStripProgressBar1.Visible = False
            ToolStripProgressBar1.Value = 0
            ' The scan time is shown only when pstop is 0, so a stopped scan leaves the status
            ' text as it was.
            If pstop = 0 Then ToolStripStatusLabel1.Text = "Last scan " + Now.ToLocalTime
            If ToolStripProgressBar1.Visible = True Then
                ToolStripStatusLabel1.Width = (Me.ClientRectangle.Width - ToolStripProgressBar1.Width) / 2 + 50
            Else
                ToolStripStatusLabel1.Width = (Me.ClientRectangle.Width / 2) + 150
            End If
            If buylist.Count > 0 And autoscan = False Then
                Timer6.Enabled = False
                Select Case MsgBoxResult.Yes
                    Case vbNo
                        buystat = 1
                    ' Replaces every stored entry for the current database with the entries now in
                    ' buylist, buyname, buydate and buyprice, which must be parallel lists of the
                    ' same length.
                    Case vbYes
                        _xmlDocument.Load("buylist.xml")
                        Dim mynode As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
                        Dim intc As Integer = mynode.Count
                        ' GetElementsByTagName returns a live list that shrinks as nodes are
                        ' removed, so removal works from the last index down to keep the remaining
                        ' indexes valid.
                        While (intc > 0)
                            With mynode.Item(intc - 1)
                                .ParentNode.RemoveChild(mynode.Item(intc - 1))
                            End With
                            intc -= 1
                        End While
                        For inc = 0 To buylist.Count - 1
                            ' This escapes in place, so buylist and buyname keep the &amp; form
                            ' after saving. Only & is escaped. A < or > in a symbol or name makes
                            ' InnerXml throw, and the Catch then sets buystat to 1.
                            buylist(inc) = buylist(inc).Replace("&", "&amp;")
                            buyname(inc) = buyname(inc).Replace("&", "&amp;")
                            ' Builds one entry as XML text with tab indentation. The fragment's
                            ' InnerXml parses it, so any unescaped markup character stops the
                            ' loop.
                            Dim toappend As Object = "<" & database(numbase) & ">" & vbNewLine & Chr(9) & "<symbol>" & buylist(inc) & "</symbol>" & vbNewLine & Chr(9) & "<name>" & buyname(inc) & "</name>" & vbNewLine & Chr(9) & "<date>" & buydate(inc) & "</date>" & vbNewLine & Chr(9) & "<price>" & buyprice(inc) & "</price>" & vbNewLine & Chr(9) & "  </" & database(numbase) & ">"
                            ' The file is saved once every entry is appended, so a failure
                            ' leaves the old buy list in the file.
                            Dim tempdoc As XmlDocumentFragment = _xmlDocument.CreateDocumentFragment
                            tempdoc.InnerXml = toappend
                            Dim curNode As XmlNode = _xmlDocument.DocumentElement
                            curNode.AppendChild(tempdoc)
                        Next
                        _xmlDocument.Save("buylist.xml")
                        ' buystat ends as 0 only after a save whose reload count matches buylist.
                        ' It is 1 after a mismatch or any exception.
                        buystat = 0
                        ' Reloading and counting the saved symbols checks the write. For example,
                        ' 12 buylist entries but only 11 symbol nodes in the file sets buystat to
                        ' 1.
                        Dim buylist2 As New ArrayList
                        _xmlDocument.Load("buylist.xml")
                        Dim mynode2 As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
                        For Each inode As XmlNode In mynode2
                            buylist2.Add(inode.Item("symbol").InnerText)
                        Next
                        If buylist2.Count <> buylist.Count Then
                            buystat = 1
                            MsgBox("Error. Unable to save data to buylist. It will again attempt to save it when you close the application.", MsgBoxStyle.Critical, Nothing)
                        End If
                End Select
            End If
            If autoscan = True Then
                ' Converts minutes to milliseconds, so a scaninterval of 5 gives 300000.
                Timer6.Interval = scaninterval * 60000
                Timer6.Enabled = True
            Else
                Timer6.Enabled = False
            End If

            ' A positive intra forces ranking even when rankstocks was false.
            If intra > 0 Then rankstocks = True
            If rankstocks = True Then rankresult()
        Catch ex As Exception
            ' Any failure, including a bad XML fragment or a failed save, marks the buy list as
            ' unsaved. If autoscan is on, it still re-arms Timer6 so periodic scanning continues.
            buystat = 1
            If autoscan = True Then
                Timer6.Interval = scaninterval * 60000
                Timer6.Enabled = True
            End If
            MsgBox("Error while processing the scan results: " + ex.Message, MsgBoxStyle.Critical, Nothing)
        End Try
    End Sub

    Private Sub Timer6_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer6.Tick
        ' The completion handler sets the progress value back to 0, so a tick that comes while the
        ' value is above 0 starts no new scan.
        If ToolStripProgressBar1.Value > 0 Then Exit Sub
        ' These are implicit conversions from Object. A filter1 value that cannot become an
        ' Integer throws here, and this handler has no Try.
        Dim filterValue1 As Integer = filter1
        Dim filterValue2 As String = filter2
        scannersetup(filterValue1, filterValue2)
    End Sub

    ''' <summary>
    ''' Each indicator menu item passes its own number, from 1 to 9, to plotchart. Any exception it
    ''' raises is discarded without a message.
    ''' </summary>
    Private Sub WMAToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles WMAToolStripMenuItem.Click
        Try
            plotchart(1)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub FranklinOscillatorToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FranklinOscillatorToolStripMenuItem.Click
        Try
            plotchart(2)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub StochasticToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles StochasticToolStripMenuItem.Click
        Try
            plotchart(3)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub RelativeStrengthIndexToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RelativeStrengthIndexToolStripMenuItem.Click
        Try
            plotchart(4)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub AroonOscillatorToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AroonOscillatorToolStripMenuItem.Click
        Try
            plotchart(5)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub MovingAverageConvergenceDivergenceToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MovingAverageConvergenceDivergenceToolStripMenuItem.Click
        Try
            plotchart(6)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub MoneyFlowIndexToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MoneyFlowIndexToolStripMenuItem.Click
        Try
            plotchart(7)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub PriceRateOfChangeToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PriceRateOfChangeToolStripMenuItem.Click
        Try
            plotchart(8)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ChaikinMoneyFlowToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChaikinMoneyFlowToolStripMenuItem.Click
        Try
            plotchart(9)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Adds currentsymbol to portfolio.xml. It suggests the last record's date, its low price and a
    ''' quantity of 100, validates what the user types, appends the entry, and rebuilds ListBox5,
    ''' portsymbol and portname from the saved file.
    ''' </summary>
    Private Sub AddToPortfolioToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddToPortfolioToolStripMenuItem.Click
        Dim exist As Integer = 0
        Try
            _xmlDocument.Load("portfolio.xml")
            Dim mynode As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
            For Each inode As XmlNode In mynode
                ' The comparison is ordinal and case-sensitive. InnerText returns unescaped text,
                ' so the raw currentsymbol matches a stored symbol that contains &amp;.
                If String.Equals(currentsymbol, inode.Item("symbol").InnerText) Then
                    MsgBox("This stock " + currentname + " already exists in your portfolio." + vbNewLine + "Please edit the existing portfolio by averaging price and quantity.", MsgBoxStyle.Exclamation, Nothing)
                    exist = 1
                End If
            Next
            If exist = 1 Then
                EditPortfolioToolStripMenuItem_Click(Me, e)
                Exit Sub
            End If
            ' The symbol is looked up in realdir first. If it is not found there, it is looked up
            ' in eoddir.
            _metaLib.OpenDirectory(realdir, System.IO.FileAccess.ReadWrite)
            If _metaLib.OpenSecuritySymbol(currentsymbol) = True Then
                exist = 0
            Else
                _metaLib.OpenDirectory(eoddir, System.IO.FileAccess.ReadWrite)
                _metaLib.OpenSecuritySymbol(currentsymbol)
                exist = 0
            End If
            If exist = 0 Then
                _metaLib.SeekForLastRecord()
                Dim lastrecord As PriceRecord = _metaLib.ReadPriceRecord()
                _metaLib.CloseDirectory()
                ' MLDate is read as eight digits: the first four become the year, the next two the
                ' month and the last two the day. The result is joined with dashes so the implicit
                ' conversion to Date can parse it.
                Dim dt As String = lastrecord.Date.MLDate
                Dim isodate As String = dt.Substring(0, 4) + "-" + dt.Substring(4, 2) + "-" + dt.Substring(6, 2)
                Dim lastdate As Date = isodate
                Dim xprice As Double = Math.Round(lastrecord.Low, 2)
                Dim qty As Integer = 100
                Dim input As String = InputBox("Enter the purchase date in MM/dd/yyyy format, purchase price and purchase quantity separated by commas", "Add " + currentname + " to portfolio", lastdate.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) + "," + CStr(xprice) + "," + CStr(qty))
                ' Cancel, or clearing the box, returns an empty string and ends without changes.
                If input = "" Then Exit Sub
                ' Only digits, slash, comma and dot are allowed, so even a space is rejected.
                ' Invalid input reopens the prompt by calling this handler again.
                Dim invalidchar As New Regex("[^/,\.0-9]")
                Dim incorrect As Match = invalidchar.Match(input)
                If incorrect.Success Then
                    MsgBox("Invalid input. The date must be in MM/dd/yyyy format, price should be a decimal number and quantity should be an integer.", MsgBoxStyle.OkOnly, Nothing)
                    AddToPortfolioToolStripMenuItem_Click(Me, e)
                    Exit Sub
                End If
                ' With fewer than three comma parts, reading inputs(2) throws, and the Catch shows
                ' the corrupted-data message.
                Dim inputs() As String = input.Split(",")
                ' Slashes that passed the character check are dropped from price and quantity, so
                ' "12.5/" becomes "12.5".
                inputs(1) = Regex.Replace(inputs(1), "/", "")
                inputs(2) = Regex.Replace(inputs(2), "/", "")
                Dim subinputs() As String = inputs(0).Split("/")
                ' Reorders month/day/year into year-month-day for IsDate. The date is still stored
                ' exactly as typed, in inputs(0).
                Dim dDate As String = subinputs(2) + "-" + subinputs(0) + "-" + subinputs(1)
                If IsDate(dDate) = False Then
                    MsgBox("The entered date is not valid, the date must be in MM/dd/yyyy format.", MsgBoxStyle.OkOnly, Nothing)
                    AddToPortfolioToolStripMenuItem_Click(Me, e)
                    Exit Sub
                End If
                ' & is escaped only so that InnerXml can parse the entry. Both shared fields are
                ' changed back after saving, and again in the Catch, so other code sees the raw
                ' text.
                currentsymbol = currentsymbol.Replace("&", "&amp;")
                currentname = currentname.Replace("&", "&amp;")
                Dim toadd As String = "<" & database(numbase) & ">" & vbNewLine & Chr(9) & "<symbol>" & currentsymbol & "</symbol>" & vbNewLine & Chr(9) & "<name>" & currentname & "</name>" & vbNewLine & Chr(9) & "<date>" & inputs(0) & "</date>" & vbNewLine & Chr(9) & "<price>" & inputs(1) & "</price>" & vbNewLine & Chr(9) & "<quantity>" & inputs(2) & "</quantity>" & vbNewLine & "  </" & database(numbase) & ">"
                _xmlDocument.Load("portfolio.xml")
                Dim tempdoc As XmlDocumentFragment = _xmlDocument.CreateDocumentFragment
                tempdoc.InnerXml = toadd
                Dim curNode As XmlNode = _xmlDocument.DocumentElement
                curNode.AppendChild(tempdoc)
                _xmlDocument.Save("portfolio.xml")
                currentsymbol = currentsymbol.Replace("&amp;", "&")
                currentname = currentname.Replace("&amp;", "&")
                MsgBox("Stock " + currentsymbol + " added to your portfolio", MsgBoxStyle.Information, Nothing)
            End If
            ' The portfolio lists are always rebuilt from the saved file, not patched in memory,
            ' so they match what portfolio.xml holds.
            portsymbol.Clear()
            portname.Clear()
            ListBox5.Items.Clear()
            _xmlDocument.Load("portfolio.xml")
            Dim mynode2 As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
            For Each inode As XmlNode In mynode2
                ListBox5.Items.Add(inode.Item("symbol").InnerText)
                portsymbol.Add(inode.Item("symbol").InnerText)
                portname.Add(inode.Item("name").InnerText)
            Next
        Catch ex As Exception
            ' Restores the & form if the failure happened while the fields were still escaped. The
            ' null checks stop this cleanup from throwing a second exception.
            If currentsymbol IsNot Nothing Then currentsymbol = currentsymbol.Replace("&amp;", "&")
            If currentname IsNot Nothing Then currentname = currentname.Replace("&amp;", "&")
            MsgBox("Unable to add this stock to portfolio! The data is likely corrupted", MsgBoxStyle.Critical, Nothing)
        End Try
    End Sub

End Class
