' Edits the news.xml channel list for the news reader. Loading fills a grid with every channel's
' section and link, plus four blank rows, and three buttons write the grid back. One button
' replaces all channel elements with the grid's non-blank rows. Another makes the first checked
' row the default by replacing every element named after dbase, and the third deletes checked
' channels other than defchannel. Each handler checks links through checkurl, reloads news.xml
' into the shared XmlDocument before editing, saves after each change and closes the form when it
' succeeds.
Imports System.Xml
Imports System.Text.RegularExpressions
Imports System.Security

Public Class Form7
    ' news reader channel settings
    Dim xd As XmlDocument = New XmlDocument
    ''' <summary>
    ''' Used in the label and as the XML tag name of the element that stores the default channel, so
    ''' it must be a valid element name when Button2 runs.
    ''' </summary>
    Public dbase As String
    ''' <summary>
    ''' Section name of the current default channel; Button3 refuses to delete a channel whose
    ''' section equals it.
    ''' </summary>
    Public defchannel As String
    Private Sub Form7_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        Button1.Focus()
    End Sub
    Private Sub Form7_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim listFRIC As New List(Of Stringvalue7)
        Me.Label1.Text = "Select default news channel for " + dbase
        xd.Load("news.xml")
        Dim elemList As XmlNodeList = xd.GetElementsByTagName("channel")
        ' Each channel element needs section and link children; if either is missing, Item returns
        ' Nothing, InnerText throws and the load fails.
        For Each elem As XmlNode In elemList
            listFRIC.Add(New Stringvalue7(elem.Item("section").InnerText, elem.Item("link").InnerText))
        Next
        'empty values
        For i = 0 To 3
            ' Four padding rows, each with a single space in both cells, give room for new
            ' entries; Button1 and Button3 treat a section of a single space as blank.
            listFRIC.Add(New Stringvalue7(" ", " "))
        Next
        DataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        DataGridView1.DataSource = listFRIC
        ' Column 0 is read by the handlers as a True/False selection flag, column 1 as the section
        ' and column 2 as the link.
        DataGridView1.Columns(0).Width = 0.1 * DataGridView1.Width
        DataGridView1.Columns(1).Width = 0.25 * DataGridView1.Width
        ' Clears the highlight on the cell that becomes current when the data is bound.
        DataGridView1.CurrentCell.Selected = 0
        DataGridView1.Enabled = True
    End Sub
    ''' <summary>
    ''' Makes the first checked row the default channel for dbase; later checked rows are ignored
    ''' because the loop exits after one write. If no row is checked, nothing is written and the
    ''' form still closes.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim listi As Integer = 100
        Try
            For row = 0 To Me.DataGridView1.RowCount - 1
                Dim linktext As Object
                If DataGridView1.Rows(row).Cells(0).Value = True Then
                    'check url
                    linktext = checkurl(CStr(DataGridView1.Rows(row).Cells(2).Value))
                    If linktext = 0 Then
                        MsgBox("The feed address url for " & DataGridView1.Rows(row).Cells(1).Value & " channel is not valid.", MsgBoxStyle.Information)
                        Exit Sub
                    End If
                    xd.Load("news.xml")
                    Dim elemList As XmlNodeList = xd.GetElementsByTagName(dbase)
                    Dim listCount As Integer = elemList.Count
                    'remove all nodes in dbase
                    While listCount > 0
                        Dim elem As XmlNode = elemList.Item(listCount - 1)
                        elem.ParentNode.RemoveChild(elem)
                        Me.xd.Save("news.xml")
                        listCount -= 1
                    End While
                    ' escape markup characters
                    Dim sectionText As String = SecurityElement.Escape(CStr(DataGridView1.Rows(row).Cells(1).Value))
                    Dim linkValue As String = SecurityElement.Escape(CStr(DataGridView1.Rows(row).Cells(2).Value))
                    'append new node
                    Dim InsertNewsLink = "<" + dbase + ">" + vbCrLf + vbTab + "<section>" & sectionText & "</section>" & vbCrLf & vbTab & "<link>" & linkValue & "</link>" & vbCrLf & vbTab & "  </" & dbase & ">"
                    listi = row
                    Me.xd.Load("news.xml")
                    Dim n As XmlDocumentFragment = Me.xd.CreateDocumentFragment
                    n.InnerXml = InsertNewsLink
                    Dim s As XmlNode = Me.xd.DocumentElement
                    s.AppendChild(n)
                    Me.xd.Save("news.xml")
                    MsgBox("The default channel for " + dbase + " has been changed to " & DataGridView1.Rows(row).Cells(1).Value & ".", MsgBoxStyle.Information)
                    Exit For
                End If
            Next
            Form4.SplitContainer1.Enabled = 0
            Me.Close()
            Form4.SplitContainer1.Enabled = 1
        Catch ex As Exception
            ' some error
            MsgBox("Unable to set the default news channel.", MsgBoxStyle.Exclamation, "Default news channel")
        End Try
    End Sub

    ''' <summary>
    ''' Rewrites the whole channel list from the grid. Every link is checked first, so a bad one
    ''' aborts before anything is removed; then all channel elements are removed and one is appended
    ''' for each row whose section is neither a single space nor empty. Elements named after dbase
    ''' have a different tag and are not removed here.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Try
            'check if urls are valid
            For rowi = 0 To Me.DataGridView1.RowCount - 1
                Dim linktext As Object
                If DataGridView1.Rows(rowi).Cells(1).Value <> " " And DataGridView1.Rows(rowi).Cells(1).Value <> "" Then
                    linktext = checkurl(CStr(DataGridView1.Rows(rowi).Cells(2).Value))
                    If linktext = 0 Then
                        MsgBox("The feed address url for " & DataGridView1.Rows(rowi).Cells(1).Value & " channel is not valid.", MsgBoxStyle.Information)
                        Exit Sub
                    End If
                End If
            Next
            'remove all nodes in newsreader channel
            xd.Load("news.xml")
            Dim elemList As XmlNodeList = xd.GetElementsByTagName("channel")
            Dim listCount As Integer = elemList.Count
            While listCount > 0
                Dim elem As XmlNode = elemList.Item(listCount - 1)
                elem.ParentNode.RemoveChild(elem)
                Me.xd.Save("news.xml")
                listCount -= 1
            End While
            ' escape markup characters
            For row = 0 To Me.DataGridView1.RowCount - 1
                If DataGridView1.Rows(row).Cells(1).Value <> " " And DataGridView1.Rows(row).Cells(1).Value <> "" Then
                    Dim s As Object = DataGridView1.Rows(row).Cells(1).Value
                    Dim s2 As Object = DataGridView1.Rows(row).Cells(2).Value
                    ' Escaping turns characters such as < and & into entities, so the text
                    ' survives being parsed as InnerXml.
                    s = SecurityElement.Escape(CStr(s))
                    s2 = SecurityElement.Escape(CStr(s2))
                    'append news channels to xml file
                    Dim InsertNewsLink = "<channel>" + vbCrLf + vbTab + "<section>" & s & "</section>" & vbCrLf & vbTab & "<link>" & s2 & "</link>" & vbCrLf & vbTab & "  </channel>"
                    Dim n As XmlDocumentFragment = Me.xd.CreateDocumentFragment
                    n.InnerXml = InsertNewsLink
                    Dim o As XmlNode = Me.xd.DocumentElement
                    o.AppendChild(n)
                    Me.xd.Save("news.xml")
                End If
            Next
            MsgBox("The new channel list has been saved. This will be available when webbrowser loads the next time.", MsgBoxStyle.Information)
            Form4.SplitContainer1.Enabled = 0
            Me.Close()
            Form4.SplitContainer1.Enabled = 1
        Catch ex As Exception
            MsgBox("Unable to save the news channel list.", MsgBoxStyle.Exclamation, "News channels")
        End Try
    End Sub
    Public Function checkurl(url As String)
        'check if url entered is valid
        Try
            Dim regex1 As Regex = New Regex("xml")
            Dim matchs = regex1.Match(url, 1)
            Dim regex2 As Regex = New Regex("rss")
            Dim matchs2 = regex2.Match(url, 1)
            Dim regex3 As Regex = New Regex("feed")
            Dim matchs3 = regex3.Match(url, 1)
            If matchs.Success = True Or matchs2.Success = True Or matchs3.Success = True Then
                Return 1
            Else
                Return 0
            End If
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Deletes each checked channel by comparing its section text with the section of each channel
    ''' element; for each row, only the first match is removed. A checked blank row stops the whole
    ''' loop, and so does a checked default channel, but deletions already saved for earlier rows
    ''' remain.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Try
            For row = 0 To Me.DataGridView1.RowCount - 1
                If DataGridView1.Rows(row).Cells(0).Value = True Then
                    If DataGridView1.Rows(row).Cells(1).Value = " " Then
                        MsgBox("Please select a news channel to delete.", MsgBoxStyle.Information)
                        Exit Sub
                    Else
                        xd.Load("news.xml")
                        Dim elemList As XmlNodeList = xd.GetElementsByTagName("channel")
                        For Each elem As XmlNode In elemList
                            ' Both values are strings, so Object.Equals compares their text; a
                            ' section that differs in case or spacing finds no match, and nothing
                            ' is deleted for that row.
                            If Object.Equals(DataGridView1.Rows(row).Cells(1).Value, elem.Item("section").InnerText) Then
                                If Object.Equals(DataGridView1.Rows(row).Cells(1).Value, defchannel) = True Then
                                    MsgBox("The selected channel " + defchannel + " is the default channel and cannot be deleted.", MsgBoxStyle.Information)
                                    Exit Sub
                                End If
                                elem.ParentNode.RemoveChild(elem)
                                Me.xd.Save("news.xml")
                                Exit For
                            End If
                        Next
                    End If
                End If
            Next
            MsgBox("The new channel list has been saved. This will be available when webbrowser loads the next time.", MsgBoxStyle.Information)
            Form4.SplitContainer1.Enabled = 0
            Me.Close()
            Form4.SplitContainer1.Enabled = 1
        Catch ex As Exception
            MsgBox("Unable to delete the selected news channel.", MsgBoxStyle.Exclamation, "News channels")
        End Try
    End Sub
End Class
