' Stand-in for Excel.Application, the spreadsheet program that the 'Open in Excel' exports drive through
' CreateObject("Excel.Application"). Excel is a host program that isn't to be had here: this class has only the
' members that the exports call. It keeps the cells written to the sheet and, once made visible, shows them in a
' plain window with a grid.
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

<ProgId("Excel.Application")>
Public Class Application

    Public ReadOnly Workbooks As New Workbooks(Me)
    Friend ReadOnly Window As New Form With {.Text = "Excel", .Width = 640, .Height = 480}
    Private shown As Boolean

    Public Property Visible As Boolean
        Get
            Return shown
        End Get
        Set(value As Boolean)
            shown = value
            If value Then Window.Show() Else Window.Hide()
        End Set
    End Property
End Class

Public Class Workbooks

    Private ReadOnly owner As Application

    Friend Sub New(owner As Application)
        Me.owner = owner
    End Sub

    Public Function Add() As Workbook
        Dim book As New Workbook()
        owner.Window.Controls.Clear()
        owner.Window.Controls.Add(book.ActiveSheet.Grid)
        Return book
    End Function
End Class

Public Class Workbook
    Public ReadOnly ActiveSheet As New Worksheet()
End Class

Public Class Worksheet

    Public ReadOnly Grid As New DataGridView With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False, .ColumnHeadersVisible = False}
    Public ReadOnly Columns As New Columns(Me)

    Public Function Cells(row As Integer, column As Integer) As Range
        While Grid.Columns.Count < column
            Grid.Columns.Add("C" & (Grid.Columns.Count + 1), "")
        End While
        While Grid.Rows.Count < row
            Grid.Rows.Add()
        End While
        Return New Range(Grid.Rows(row - 1).Cells(column - 1))
    End Function
End Class

Public Class Columns

    Private ReadOnly sheet As Worksheet

    Friend Sub New(sheet As Worksheet)
        Me.sheet = sheet
    End Sub

    Public Sub AutoFit()
        sheet.Grid.AutoResizeColumns()
    End Sub
End Class

Public Class Range

    Private ReadOnly cell As DataGridViewCell
    Public ReadOnly Font As CellFont

    Friend Sub New(cell As DataGridViewCell)
        Me.cell = cell
        Font = New CellFont(cell)
    End Sub

    Public Property Value As Object
        Get
            Return cell.Value
        End Get
        Set(value As Object)
            cell.Value = value
        End Set
    End Property
End Class

Public Class CellFont

    Private ReadOnly cell As DataGridViewCell

    Friend Sub New(cell As DataGridViewCell)
        Me.cell = cell
    End Sub

    Public Property Bold As Boolean
        Get
            Return cell.Style.Font IsNot Nothing AndAlso cell.Style.Font.Bold
        End Get
        Set(value As Boolean)
            cell.Style.Font = New Font(cell.DataGridView.Font, If(value, FontStyle.Bold, FontStyle.Regular))
        End Set
    End Property
End Class
