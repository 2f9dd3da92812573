Imports System.IO
''' <summary>
''' Form13's data source for the database that Form13 sets in dbase and ndbase. TabPage1 opens
''' the database's folders from database.xml, TabPage2 imports a CSV price file and TabPage3 a
''' CSV file with one or two custom indicator columns after the volume. The import writes the
''' settings line that Form13.RefreshCSV reads as the first line of import.dat or custom.dat:
''' database, source file, name, separator (0 ",", 1 ";", 2 "."), date column (import: 1 when
''' the date is the third column; custom indicator: 1 for two indicator columns), date format
''' (0-5) and the number of rows to keep.
''' </summary>
Public Class Form15
    Dim _dbase As String = ""
    Public ndbase As Integer

    ''' <summary>
    ''' The database to open; setting it shows its folders from database.xml.
    ''' </summary>
    Public Property dbase As String
        Get
            Return _dbase
        End Get
        Set(value As String)
            _dbase = value
            Label1.Text = "Database " & value
            TextBox1.Text = Form8.folder(value, "eod")
            TextBox2.Text = Form8.folder(value, "intraday")
        End Set
    End Property

    Private Sub Form15_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        loadline("import.dat", TextBox3, TextBox4, ComboBox1, ComboBox2, ComboBox3, NumericUpDown1)
        loadline("custom.dat", TextBox5, TextBox6, ComboBox4, ComboBox5, ComboBox6, NumericUpDown2)
    End Sub

    ''' <summary>
    ''' Shows the settings line of the last import, if any.
    ''' </summary>
    Private Sub loadline(ByVal file As String, ByVal source As TextBox, ByVal name As TextBox, ByVal sep As ComboBox, ByVal col As ComboBox, ByVal fmt As ComboBox, ByVal rows As NumericUpDown)
        sep.SelectedIndex = 0
        col.SelectedIndex = 0
        fmt.SelectedIndex = 0
        Try
            Dim f() As String = IO.File.ReadLines(file).First.Split(","c)
            source.Text = f(1)
            name.Text = f(2)
            sep.SelectedIndex = f(3)
            col.SelectedIndex = f(4)
            fmt.SelectedIndex = f(5)
            rows.Value = f(6)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub usedatabase()
        Form13.numbase = ndbase
        Form13.eoddir = TextBox1.Text
        Form13.realdir = TextBox2.Text
    End Sub

    ''' <summary>
    ''' Opens the database in Form13 and loads its first stock.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Try
            usedatabase()
            Form13.importcsv = 0
            Form13.customindicator = 0
            Form13.customindicatorname = "Custom Indicator"
            ' LB4cancel keeps createlist's reselection of this database from reopening this window.
            Form13.LB4cancel = True
            Form13.createlist()
            If Form13.ListBox1.Items.Count > 0 Then Form13.ListBox1.SelectedIndex = 0
            Me.Close()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click, Button4.Click
        Dim box As TextBox = If(sender Is Button2, TextBox3, TextBox5)
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then box.Text = OpenFileDialog1.FileName
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        writeimport("import.dat", TextBox3.Text, TextBox4.Text, ComboBox1.SelectedIndex, ComboBox2.SelectedIndex, ComboBox3.SelectedIndex, NumericUpDown1.Value, 0)
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        writeimport("custom.dat", TextBox5.Text, TextBox6.Text, ComboBox4.SelectedIndex, ComboBox5.SelectedIndex, ComboBox6.SelectedIndex, NumericUpDown2.Value, ComboBox5.SelectedIndex + 1)
    End Sub

    ''' <summary>
    ''' Writes the settings line as the only line of file and points Form13 at this database and
    ''' the import; RefreshCSV then adds the rows it reads from the source file and loads the
    ''' chart. custom is the number of custom indicator columns (0 for a price import).
    ''' </summary>
    Private Sub writeimport(ByVal file As String, ByVal source As String, ByVal name As String, ByVal sep As Integer, ByVal col As Integer, ByVal fmt As Integer, ByVal rows As Integer, ByVal custom As Integer)
        Try
            If Not IO.File.Exists(source) Or source.Contains(",") Then
                MsgBox("Please choose an existing CSV file whose path has no comma.", MsgBoxStyle.Exclamation, "Import CSV")
                Exit Sub
            End If
            name = name.Replace(",", " ").Trim
            If name = "" Then name = Path.GetFileNameWithoutExtension(source).Replace(",", " ")
            IO.File.WriteAllText(file, String.Join(",", _dbase, source, name, sep, col, fmt, rows) & vbCrLf)
            usedatabase()
            Form13.importcsv = 1
            Form13.customindicator = custom
            If custom > 0 Then
                Form13.customindicatorname = name
            Else
                Form13.currentname = name
                Form13.currentsymbol = name
            End If
            Form13.RefreshCSV()
            ' RefreshCSV rewrites the file only when at least one row parses.
            If IO.File.ReadAllLines(file).Length < 2 Then
                MsgBox("No rows of " & source & " could be read with these settings.", MsgBoxStyle.Exclamation, "Import CSV")
            Else
                Me.Close()
            End If
        Catch ex As Exception
            MsgBox("Unable to import " & source & ": " & ex.Message, MsgBoxStyle.Exclamation, "Import CSV")
        End Try
    End Sub
End Class
