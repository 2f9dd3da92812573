Imports System.IO
Imports System.Xml
Imports TradingTools
''' <summary>
''' Settings and database manager of Form1, Form4 and Form13. TabPage1 and TabPage2 hold the
''' end-of-day and intraday chart settings of the database in ComboBox1 (settings/database/
''' EODcharts and realcharts, and settings/Simulation), TabPage3 deletes stocks from a local
''' database's folders, TabPage4 sets the refresh timers of local databases (settings/TIMER, in
''' seconds) and TabPage5 adds a local database to database.xml.
''' </summary>
Public Class Form8
    Dim xd As New XmlDocument
    Dim _metaLib As New MetaLib
    Dim _dbase As String = ""
    Dim symbols As New List(Of String)

    ''' <summary>
    ''' The database whose settings are shown. Callers set it after Show, so it selects the
    ''' database in ComboBox1.
    ''' </summary>
    Public Property dbase As String
        Get
            Return _dbase
        End Get
        Set(value As String)
            _dbase = value
            If ComboBox1.Items.Contains(value) Then ComboBox1.SelectedItem = value
        End Set
    End Property

    Private Sub Form8_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            xd.Load("database.xml")
            For Each n As XmlNode In xd.GetElementsByTagName("database").Item(0).ChildNodes
                ComboBox1.Items.Add(n.Name)
            Next
            xd.Load("settings.xml")
            Dim t As XmlNode = xd.SelectSingleNode("settings/TIMER")
            setvalue(NumericUpDown11, getvalue(t, "timer1", "30"))
            setvalue(NumericUpDown12, getvalue(t, "timer3", "30"))
            setvalue(NumericUpDown13, getvalue(t, "timer5", "30"))
        Catch ex As Exception
        End Try
        If ComboBox1.Items.Contains(_dbase) Then
            ComboBox1.SelectedItem = _dbase
        ElseIf ComboBox1.Items.Count > 0 Then
            ComboBox1.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Shows the chart settings of the chosen database, with the defaults the charts use when
    ''' settings.xml has none, and lists its stocks.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        Dim n, r, s As XmlNode
        Try
            xd.Load("settings.xml")
            n = xd.SelectSingleNode("settings/" & ComboBox1.Text & "/EODcharts")
            r = xd.SelectSingleNode("settings/" & ComboBox1.Text & "/realcharts")
            s = xd.SelectSingleNode("settings/Simulation")
        Catch ex As Exception
        End Try
        setvalue(NumericUpDown1, getvalue(n, "ema1", "12"))
        setvalue(NumericUpDown2, getvalue(n, "ema2", "26"))
        setvalue(NumericUpDown3, getvalue(n, "sma1", "5"))
        setvalue(NumericUpDown4, getvalue(n, "sma2", "10"))
        setvalue(NumericUpDown5, getvalue(n, "height", "50"))
        CheckBox1.Checked = getvalue(n, "visible", "True") = "True"
        CheckBox2.Checked = getvalue(n, "simulate", "True") = "True"
        setvalue(NumericUpDown6, getvalue(s, "eod", "70"))
        setvalue(NumericUpDown7, getvalue(r, "sma1", "5"))
        setvalue(NumericUpDown8, getvalue(r, "sma2", "10"))
        setvalue(NumericUpDown9, getvalue(r, "height", "70"))
        CheckBox3.Checked = getvalue(r, "visible", "True") = "True"
        CheckBox4.Checked = getvalue(r, "simulate", "True") = "True"
        setvalue(NumericUpDown10, getvalue(s, "intraday", "35"))
        showstocks()
    End Sub

    Private Function getvalue(ByVal node As XmlNode, ByVal name As String, ByVal def As String) As String
        If node Is Nothing OrElse node(name) Is Nothing Then Return def
        Return node(name).InnerText
    End Function

    Private Sub setvalue(ByVal n As NumericUpDown, ByVal v As String)
        n.Value = Math.Min(n.Maximum, Math.Max(n.Minimum, CDec(Val(v))))
    End Sub

    ''' <summary>
    ''' Writes the values into the first settings.xml node at path (below settings), creating
    ''' the node and its children when missing, since the readers want exactly one node.
    ''' </summary>
    Private Sub savenode(ByVal path As String, ByVal names() As String, ByVal values() As Object)
        xd.Load("settings.xml")
        Dim node As XmlNode = xd.DocumentElement
        For Each part In path.Split("/"c)
            If node(part) Is Nothing Then node.AppendChild(xd.CreateElement(part))
            node = node(part)
        Next
        For i = 0 To names.Length - 1
            If node(names(i)) Is Nothing Then node.AppendChild(xd.CreateElement(names(i)))
            node(names(i)).InnerText = CStr(values(i))
        Next
        xd.Save("settings.xml")
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Try
            savenode(ComboBox1.Text & "/EODcharts", {"ema1", "ema2", "sma1", "sma2", "height", "visible", "simulate"},
                     {NumericUpDown1.Value, NumericUpDown2.Value, NumericUpDown3.Value, NumericUpDown4.Value, NumericUpDown5.Value, CheckBox1.Checked, CheckBox2.Checked})
            savenode("Simulation", {"eod"}, {NumericUpDown6.Value})
            Label16.Text = "End of day chart settings of " & ComboBox1.Text & " saved. They apply to the next chart."
        Catch ex As Exception
            MsgBox("Unable to save settings.xml: " & ex.Message, MsgBoxStyle.Exclamation, "Settings")
        End Try
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Try
            savenode(ComboBox1.Text & "/realcharts", {"sma1", "sma2", "height", "visible", "simulate"},
                     {NumericUpDown7.Value, NumericUpDown8.Value, NumericUpDown9.Value, CheckBox3.Checked, CheckBox4.Checked})
            savenode("Simulation", {"intraday"}, {NumericUpDown10.Value})
            Label16.Text = "Intraday chart settings of " & ComboBox1.Text & " saved. They apply to the next chart."
        Catch ex As Exception
            MsgBox("Unable to save settings.xml: " & ex.Message, MsgBoxStyle.Exclamation, "Settings")
        End Try
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Try
            savenode("TIMER", {"timer1", "timer3", "timer5"}, {NumericUpDown11.Value, NumericUpDown12.Value, NumericUpDown13.Value})
            Label16.Text = "Timers saved. They apply when a local database is opened."
        Catch ex As Exception
            MsgBox("Unable to save settings.xml: " & ex.Message, MsgBoxStyle.Exclamation, "Settings")
        End Try
    End Sub

    ''' <summary>
    ''' The eod or intraday folder of a database in database.xml, or "" when it has none.
    ''' </summary>
    Public Shared Function folder(ByVal db As String, ByVal kind As String) As String
        Try
            Dim d As New XmlDocument
            d.Load("database.xml")
            Return d.GetElementsByTagName("database").Item(0).Item(db).Item(kind).InnerText
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Private Sub showstocks() Handles RadioButton2.CheckedChanged
        CheckedListBox1.Items.Clear()
        symbols.Clear()
        If _metaLib.OpenDirectory(folder(ComboBox1.Text, If(RadioButton2.Checked, "intraday", "eod")), FileAccess.Read) Then
            For Each s As Security In _metaLib.Securities
                CheckedListBox1.Items.Add(s.Symbol & "   " & s.Name)
                symbols.Add(s.Symbol)
            Next
        End If
        _metaLib.CloseDirectory()
    End Sub

    ''' <summary>
    ''' Deletes the ticked stocks from the database's folder, as Form13's "Delete from stocklist"
    ''' does for one stock, and rebuilds the open windows' lists.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        If CheckedListBox1.CheckedIndices.Count = 0 Then
            MsgBox("Please tick the stocks that you wish to delete from " & ComboBox1.Text & ".", vbOKOnly + vbInformation, "Delete from database")
            Exit Sub
        End If
        If MsgBox("You are about to delete " & CheckedListBox1.CheckedIndices.Count & " stock(s) from " & ComboBox1.Text & "." & vbCrLf & "If your data download application is running, please close it to prevent data corruption. Click OK to continue.", MsgBoxStyle.OkCancel, "Delete from database") = MsgBoxResult.Cancel Then Exit Sub
        Dim failed As New List(Of String)
        _metaLib.OpenDirectory(folder(ComboBox1.Text, If(RadioButton2.Checked, "intraday", "eod")), FileAccess.ReadWrite)
        For Each i As Integer In CheckedListBox1.CheckedIndices
            Try
                _metaLib.DeleteSecurity(symbols(i))
            Catch ex As Exception
                failed.Add(symbols(i))
            End Try
        Next
        _metaLib.CloseDirectory()
        showstocks()
        refreshforms()
        If failed.Count > 0 Then
            MsgBox("Unable to delete " & String.Join(", ", failed) & ".", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Delete from database")
        Else
            Label16.Text = "Stocks deleted from " & ComboBox1.Text & "."
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the stock and database lists of the open main windows.
    ''' </summary>
    Private Sub refreshforms()
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
            Try
                If TypeOf f Is Form1 Then
                    DirectCast(f, Form1).createlist()
                ElseIf TypeOf f Is Form4 Then
                    DirectCast(f, Form4).createlist()
                ElseIf TypeOf f Is Form13 Then
                    ' LB4cancel keeps the reselection of the current database from reopening it.
                    DirectCast(f, Form13).LB4cancel = True
                    DirectCast(f, Form13).createlist()
                End If
            Catch ex As Exception
            End Try
        Next
    End Sub

    ''' <summary>
    ''' A folder relative to the working folder with forward slashes, as database.xml keeps it.
    ''' </summary>
    Private Function relative(ByVal dir As String) As String
        Dim cwd As String = Directory.GetCurrentDirectory().TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
        If dir.StartsWith(cwd) Then dir = dir.Substring(cwd.Length)
        Return dir.Trim.Replace("\", "/")
    End Function

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click, Button7.Click
        Dim box As TextBox = If(sender Is Button6, TextBox2, TextBox3)
        FolderBrowserDialog1.SelectedPath = Path.GetFullPath(If(box.Text = "", ".", box.Text))
        If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then box.Text = relative(FolderBrowserDialog1.SelectedPath)
    End Sub

    ''' <summary>
    ''' "Add database": called by the other windows, it opens TabPage5; its own click adds the
    ''' named database with its MetaStock folders under database in database.xml.
    ''' </summary>
    Public Sub Button5_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button5.Click
        If sender IsNot Button5 Then
            If Not TabControl1.TabPages.Contains(TabPage5) Then TabControl1.TabPages.Add(TabPage5)
            TabControl1.SelectedTab = TabPage5
            TextBox1.Focus()
            Exit Sub
        End If
        Try
            Dim name As String = TextBox1.Text.Trim
            Dim eod As String = relative(TextBox2.Text)
            Dim intra As String = relative(TextBox3.Text)
            Try
                XmlConvert.VerifyNCName(name)
            Catch ex As Exception
                MsgBox("Please enter a database name that starts with a letter and has no spaces.", MsgBoxStyle.Exclamation, "Add database")
                Exit Sub
            End Try
            Dim d As New XmlDocument
            d.Load("database.xml")
            Dim db As XmlNode = d.GetElementsByTagName("database").Item(0)
            If db(name) IsNot Nothing Then
                MsgBox("The database " & name & " already exists.", MsgBoxStyle.Exclamation, "Add database")
                Exit Sub
            End If
            If Not _metaLib.IsMetaStockDirectory(eod) And Not _metaLib.IsMetaStockDirectory(intra) Then
                MsgBox("Neither folder holds MetaStock data. Please choose the end of day or intraday folder of the database.", MsgBoxStyle.Exclamation, "Add database")
                Exit Sub
            End If
            Dim n As XmlNode = db.AppendChild(d.CreateElement(name))
            n.AppendChild(d.CreateElement("eod")).InnerText = eod
            n.AppendChild(d.CreateElement("intraday")).InnerText = intra
            d.Save("database.xml")
            ComboBox1.Items.Add(name)
            ComboBox1.SelectedItem = name
            TextBox1.Text = ""
            Label16.Text = "Database " & name & " added."
            refreshforms()
        Catch ex As Exception
            MsgBox("Unable to add the database: " & ex.Message, MsgBoxStyle.Exclamation, "Add database")
        End Try
    End Sub
End Class
