' Form13 code for paging a status chart, opening the portfolio trade form and clearing portfolio
' entries. Several handlers share form-level state: filename, charttop, tabletop, nextset, newset,
' setsize, numrecords and allLines. The status chart button loads trade data, renders the chart
' page into WebBrowser3 and resets the window to the first setsize records. After that, nextStatus
' and prevStatus move the window and ask the page's draw script to redraw it. Timer3 uses filename
' to choose which list to reload.
Imports System.Net.Mail
Imports System
Imports System.Xml
Imports System.ComponentModel
Imports System.Threading
Imports System.Math
Imports System.IO.Directory
Imports Newtonsoft.Json
Partial Public Class Form13
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Moves the chart window forward by setsize and clears the all-lines flag. At the end of the
    ''' data the window is pulled back so that it stays full. For example, with setsize 50,
    ''' numrecords 120 and nextset 50, nextset becomes 100 and newset becomes 150. Because 150 is
    ''' past the end, newset is clamped to 120 and nextset to 70.
    ''' </summary>
    Public Function nextStatus()

        Try

            charttop = 1
            allLines = "false"

            nextset += setsize
            newset = nextset + setsize


            If newset > numrecords Then
                newset = numrecords
                ' If there are fewer records than setsize, this goes negative, so it is floored at
                ' zero.
                nextset = numrecords - setsize
                If nextset < 0 Then
                    nextset = 0
                End If
            End If

            ' Passes the start and end of the record range to the page's draw script, in that
            ' order.
            WebBrowser3.Document.InvokeScript("draw", New Object() {nextset, newset})

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Moves the window back by setsize, stopping at zero. For example, with nextset 20 and setsize
    ''' 50, nextset becomes 0 and newset becomes 50. After that, the same end-of-data clamp as in
    ''' nextStatus applies.
    ''' </summary>
    Public Function prevStatus()

        Try

            charttop = 1
            allLines = "false"

            nextset = nextset - setsize
            If nextset < 0 Then nextset = 0

            newset = nextset + setsize

            If newset > numrecords Then
                newset = numrecords
                nextset = numrecords - setsize
                If nextset < 0 Then
                    nextset = 0
                End If
            End If

            WebBrowser3.Document.InvokeScript("draw", New Object() {nextset, newset})

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Stores the flag as the string "true" only for x = 1; any other value gives "false".
    ''' </summary>
    Public Function selectAll(x As Integer)

        Try

            charttop = 1

            If x = 1 Then
                allLines = "true"
            Else
                allLines = "false"
            End If


        Catch ex As Exception

        End Try

    End Function

    Private Sub ToolStripButton36_Click(sender As Object, e As EventArgs) Handles ToolStripButton36.Click

        ' status chart

        Try

            WebBrowser1.Stop()

            ' The chart is rebuilt only while BackgroundWorker3 is idle, so clicks during a
            ' background run do nothing.
            If BackgroundWorker3.IsBusy <> True Then


                charttop = 1
                tabletop = 0
                selchart = 2

                tabControl(3, 1, 0)
                clearselect()

                filename = "tradebook.xml"

                ' Resets paging to the first window so that nextStatus and prevStatus start from
                ' record 0.
                nextset = 0
                newset = setsize
                allLines = "false"

                GetTradeData(0)
                ' The chart is sized to the browser control minus fixed margins for padding and
                ' the toolbar.
                WebBrowser3.DocumentText = ChartPageBuilder.statuschart(WebBrowser3.Width - 35, WebBrowser3.Height - 75, 0, 0)
                ToolStripStatusLabel2.Text = "Last update " & Now.ToLocalTime
                DataGridView1.SendToBack()
                WebBrowser3.BringToFront()
                Panel13.BringToFront()


            End If

        Catch ex As Exception

        End Try

    End Sub


    Private Sub ToolStripButton25_Click(sender As Object, e As EventArgs) Handles ToolStripButton25.Click

        ' add to portfolio

        Try

            WebBrowser1.Stop()

            If currentsymbol = "" Then
                MsgBox("Please open a chart. Then you can add it to portfolio.", MsgBoxStyle.Information, "Add to portfolio")
                Exit Sub
            End If

            ' With no loaded records there is nothing to add, so the click is ignored.
            If totalrecords = 0 Then Exit Sub

            filename = "portfolio.xml"

            Form14.dbase = ListBox4.SelectedItem
            Form14.currentname = currentname
            Form14.currentsymbol = currentsymbol
            Form14.Show()

        Catch ex As Exception

        End Try

    End Sub

    ' delete portfolio table

    Private Sub ToolStripButton26_Click(sender As Object, e As EventArgs) Handles ToolStripButton26.Click

        Try
            WebBrowser1.Stop()

            ' When the chart view is on top and the open symbol is already in the current
            ' portfolio table, the form opens Form14 in sell mode. In that case nothing is
            ' deleted.
            If tabletop = 0 Then

                _xmlDocument.Load("portfolio.xml")
                Dim m_portNodes As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))

                For Each m_Node As XmlNode In m_portNodes

                    ' Compares the symbol exactly and case-sensitively against each entry's symbol
                    ' child element.
                    Dim reqNode = String.Equals(currentsymbol, m_Node("symbol").InnerText)
                    If reqNode Then
                        filename = "portfolio.xml"

                        Form14.dbase = ListBox4.SelectedItem
                        Form14.currentname = currentname
                        Form14.currentsymbol = currentsymbol
                        Form14.trade = "sell"
                        Form14.Show()
                        Exit Sub
                    End If

                Next

            End If


            ' This point is reached only when the symbol was not found or the table view is on
            ' top.
            If ListBox5.Items.Count = 0 Then
                MsgBox("No stocks found in your portfolio", MsgBoxStyle.Exclamation, "Delete from portfolio")
                Exit Sub
            End If

            Dim x As MsgBoxResult
            x = MsgBox("Do you wish to delete all stocks in portfolio?", MsgBoxStyle.OkCancel + vbQuestion + MsgBoxStyle.AbortRetryIgnore, vbNullString)

            If x = vbNo Then Exit Sub
            If x = vbCancel Then Exit Sub

            _xmlDocument.Load("portfolio.xml")
            Dim m_nodelist As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
            Dim count As Integer = m_nodelist.Count

            ' Removes entries from the last to the first. The list returned by
            ' GetElementsByTagName reflects removals, so this order keeps each index valid as the
            ' list shrinks. The file is saved after every removal.
            Do While (count > 0)
                With m_nodelist.Item(count - 1)
                    .ParentNode.RemoveChild(m_nodelist.Item(count - 1))
                End With
                _xmlDocument.Save("portfolio.xml")
                count -= 1
            Loop

            portsymbol.Clear()
            portname.Clear()
            ListBox5.Items.Clear()

            ' Reopens whichever view was on top so that it shows the emptied portfolio.
            If tabletop = 1 Then
                ToolStripButton27_Click(Me, e)
            End If

            If charttop = 1 Then
                ToolStripButton28_Click(Me, e)
            End If

        Catch ex As Exception

            MsgBox("Error. Unable to delete this list.", MsgBoxStyle.Exclamation)

        End Try

    End Sub

    Private Sub Timer3_Tick(sender As Object, e As EventArgs) Handles Timer3.Tick

        ' refresh the open list

        Try

            ' Stops the other timers before reloading, so they do not run against the list while
            ' it is rebuilt.
            Timer2.Enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False
            Timer7.Enabled = False
            Timer8.Enabled = False

            ' Only these three list files trigger a reload; any other filename leaves the view
            ' unchanged.
            If filename = "portfolio.xml" Then
                ToolStripButton27_Click(Me, e)
            ElseIf filename = "watchlist.xml" Then
                ToolStripButton31_Click(Me, e)
            ElseIf filename = "buylist.xml" Then
                ToolStripButton43_Click(Me, e)
            End If

        Catch ex As Exception

        End Try

    End Sub

End Class
