Imports System.IO
Imports TradingTools
''' <summary>
''' Data table of the current chart, one Stringvalue8 row per bar. mydir "Yahooeod" or
''' "Yahoointra" means the bars loaded in ichart; any other value is a MetaStock folder, and
''' symbol is then read from it.
''' </summary>
Public Class Form11
    Public symbol As String
    Public mydir As String

    Private Sub Form11_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim rows As New List(Of Stringvalue8)
        Try
            Me.Text = "Data table - " & symbol
            If mydir = "Yahooeod" Or mydir = "Yahoointra" Then
                For i As Integer = 0 To ichart.countlist(0) - 1
                    Dim d As String = ichart.datelst(i)
                    If mydir = "Yahoointra" Then d = d & " " & ichart.timelst(i)
                    rows.Add(New Stringvalue8(d, ichart.openlst(i), ichart.highlst(i), ichart.lowlst(i), ichart.closelst(i), ichart.volume(i), ""))
                Next
            Else
                Dim mLib As New MetaLib
                mLib.OpenDirectory(mydir, FileAccess.Read)
                mLib.OpenSecuritySymbol(symbol)
                While mLib.PriceRecordsLeft > 0
                    Dim r As PriceRecord = mLib.ReadPriceRecord()
                    ' yyyyMMdd becomes yyyy-MM-dd as in ichart; intraday bars add HHmmss.
                    Dim d As String = r.Date.MLDate.Insert(6, "-").Insert(4, "-")
                    If r.Time > 0 Then d = d & " " & CStr(r.Time).PadLeft(6, "0"c)
                    rows.Add(New Stringvalue8(d, r.Open, r.High, r.Low, r.Close, r.Volume, ""))
                End While
                mLib.CloseDirectory()
            End If
        Catch ex As Exception
        End Try
        DataGridView1.DataSource = rows
    End Sub
End Class
