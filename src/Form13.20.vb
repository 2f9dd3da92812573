' Deletes the stock in DataGridView1's current row from the XML list named by filename, after the
' user confirms. The file is loaded into the shared _xmlDocument and first checked for a node
' whose symbol matches the row. The code then branches on the file name: portfolio.xml hands the
' row to Form14 as a sell, while tradebook.xml and buylist.xml remove the matching node and save
' the file. The buylist branch also refills its parallel lists from the updated document.
Imports MetaStock.BO.Data
Imports MetaStock.BO.Formula
Imports MetaStock.BO.Extension
Imports MetaStock.BO.Data.Input
Imports MetaStock.Common
Imports System.Drawing.Drawing2D
Imports System.Runtime
Imports System.Xml

Partial Public Class Form13
    Inherits System.Windows.Forms.Form

    Function DeleteFromTable()
        Dim p As Integer = 0


        Try
            Dim fil1 As String = filename
            ' The ".xml" suffix is stripped only for the messages, so "buylist.xml" appears as
            ' "buylist".
            fil1 = fil1.Replace(".xml", "")
            _xmlDocument.Load(filename)
            Dim Element As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
            For Each st As XmlNode In Element
                ' The first grid cell is compared with each node's symbol text, and p becomes 1 on
                ' the first match.
                If Equals(DataGridView1.CurrentRow.Cells(0).Value, st.Item("symbol").InnerText) Then
                    p = 1
                    Exit For
                End If
            Next
            If p = 1 Then
                ' MsgBoxStyle.OkCancel (1) Or MsgBoxStyle.AbortRetryIgnore (2) gives 3, which is
                ' YesNoCancel. No and Cancel leave early, and Yes falls through Case Else to the
                ' delete.
                Select Case MsgBox("Do you wish to delete stock " & DataGridView1.CurrentRow.Cells(0).Value & " from your " & fil1 & "?", MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Question)
                    Case MsgBoxResult.No
                        DataGridView1.Enabled = True
                        Exit Function
                    Case MsgBoxResult.Cancel
                        DataGridView1.Enabled = True
                        Exit Function
                    Case Else
                End Select
                ' For the portfolio no node is removed here. Symbol, name and the value in column
                ' 6 go to Form14 as a "sell", and the function then ends because no later branch
                ' matches.
                If filename = "portfolio.xml" Then
                    Dim sym As String = DataGridView1.CurrentRow.Cells(0).Value
                    Dim stockname As String = DataGridView1.CurrentRow.Cells(1).Value
                    Form14.dbase = ListBox4.SelectedItem
                    Form14.currentname = stockname
                    Form14.currentsymbol = sym
                    Form14.lastclose = DataGridView1.CurrentRow.Cells(6).Value
                    Form14.trade = "sell"
                    Form14.Show()
                End If
                If filename = "tradebook.xml" Then
                    Dim h As Integer = 0
                    _xmlDocument.Load("tradebook.xml")
                    Dim Element1 As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
                    For Each st As XmlNode In Element1
                        ' h counts nodes in document order and must equal the grid row index. With
                        ' a repeated symbol, this picks the node at the same position as the row,
                        ' assuming the grid lists nodes in file order. Only the first such node is
                        ' removed and saved.
                        If Equals(DataGridView1.CurrentRow.Cells(0).Value, st.Item("symbol").InnerText) And h = DataGridView1.CurrentRow.Index Then
                            st.ParentNode.RemoveChild(st)
                            _xmlDocument.Save("tradebook.xml")
                            Exit For
                        End If
                        ' h advances for every node, matched or not, so it stays equal to the
                        ' node's position.
                        h += 1
                    Next
                    refreshlist()
                    tradebook_table()
                    Exit Function
                End If
                If filename = "buylist.xml" Then
                    Dim h As Integer = 0
                    _xmlDocument.Load("buylist.xml")
                    Dim Element1 As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
                    For Each st As XmlNode In Element1
                        If Equals(DataGridView1.CurrentRow.Cells(0).Value, st.Item("symbol").InnerText) And h = DataGridView1.CurrentRow.Index Then
                            st.ParentNode.RemoveChild(st)
                            _xmlDocument.Save("buylist.xml")
                            Exit For
                        End If
                        h += 1
                    Next
                    ' Rebuilds the lists only if buylist held at least one entry before the
                    ' delete. All four ArrayLists and ListBox2 are refilled together so their
                    ' indices stay aligned.
                    If buylist.Count > 0 Then
                        buylist.Clear()
                        buyname.Clear()
                        buydate.Clear()
                        buyprice.Clear()
                        ListBox2.Items.Clear()
                        ' The lists are reread from the in-memory document, which no longer holds
                        ' the removed node.
                        Dim Element3 As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
                        For Each st As XmlNode In Element3
                            ListBox2.Items.Add(st.Item("name").InnerText)
                            buylist.Add(st.Item("symbol").InnerText)
                            buyname.Add(st.Item("name").InnerText)
                            buydate.Add(st.Item("date").InnerText)
                            buyprice.Add(st.Item("price").InnerText)
                        Next
                    End If
                    Exit Function
                End If
            Else
                ' This runs when no node's symbol equals the selected row's symbol, so p stayed 0.
                MsgBox("Please select a stock to remove from " & fil1, MsgBoxStyle.Information)
                DataGridView1.Enabled = True
            End If
        Catch ex As Exception
            ' Any exception lands here, including one raised when a node lacks a symbol, name,
            ' date or price child. The progress bar is set to full and then hidden.
            MsgBox("Error! The data is likely corrupted", MsgBoxStyle.Critical)
            ToolStripProgressBar2.Value = 100
            ToolStripProgressBar2.Visible = False
        End Try
    End Function


End Class
