Imports System.IO
Imports TradingTools
''' <summary>
''' Form4's stocklist window for the local MetaStock folders, as Form2 is Form1's for YAHOO. The
''' first tab searches the securities of a folder and opens one in Form4; the second deletes the
''' ticked securities from a folder through MetaLib.DeleteSecurity.
''' </summary>
Public Class Form10
    Public eoddirectory, intradaydirectory As String

    Private Sub Form10_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TextBox1_TextChanged(Me, e)
        RadioButton3_Click(Me, e)
    End Sub

    ''' <summary>
    ''' Symbol and name of every security in the folder dir, in the folder's order.
    ''' </summary>
    Function listfolder(ByVal dir As String) As List(Of Stringvalue3)
        Dim l As New List(Of Stringvalue3)
        Dim mLib As New MetaLib
        mLib.OpenDirectory(dir, FileAccess.Read)
        For Each s As Security In mLib.Securities
            l.Add(New Stringvalue3(s.Symbol, s.Name))
        Next
        mLib.CloseDirectory()
        Return l
    End Function

    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged, RadioButton1.Click, RadioButton2.Click
        Try
            Dim dir As String = If(RadioButton2.Checked, intradaydirectory, eoddirectory)
            ' Securities whose symbol or name contains the typed text, in any case.
            DataGridView1.DataSource = listfolder(dir).FindAll(Function(s) (s.Symbol & " " & s.Name).ToUpper.Contains(TextBox1.Text.ToUpper))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Form4 lists the folder of its EOD/intraday toggle, so the toggle follows the folder searched
    ''' here before the security is selected in Form4's stock list.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click, DataGridView1.CellDoubleClick
        Try
            Dim sym As String = DataGridView1.CurrentRow.Cells(0).Value
            If Form4.ToolStripButton40.Checked <> RadioButton2.Checked Then
                Form4.ToolStripButton40.Checked = RadioButton2.Checked
                Form4.switchcharts()
            End If
            If Form4.stocksymbol.IndexOf(sym) < 0 Then
                MsgBox("This security is not found in this stocklist", MsgBoxStyle.Information)
            Else
                Form4.ListBox1.SelectedIndex = Form4.stocksymbol.IndexOf(sym)
                Close()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click, Button5.Click
        Me.Close()
    End Sub

    Private Sub RadioButton3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton3.Click
        deletelist(eoddirectory)
    End Sub

    ''' <summary>
    ''' Lists the intraday folder whatever RadioButton4's state; Form4 calls this before it checks
    ''' RadioButton4.
    ''' </summary>
    Public Sub RadioButton4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton4.Click
        deletelist(intradaydirectory)
    End Sub

    Sub deletelist(ByVal dir As String)
        Try
            DataGridView2.Rows.Clear()
            For Each s As Stringvalue3 In listfolder(dir)
                DataGridView2.Rows.Add(False, s.Symbol, s.Name)
            Next
            Label3.Text = CStr(DataGridView2.RowCount) + " securities listed"
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim al As New ArrayList
        Dim mydir As String = If(RadioButton4.Checked, intradaydirectory, eoddirectory)
        For Each row As DataGridViewRow In DataGridView2.Rows
            If row.Cells(0).Value = True Then al.Add(row.Cells(1).Value)
        Next
        If al.Count = 0 Then
            MsgBox("Please select the securities to delete from the stocklist.", vbOKOnly + vbInformation, "Delete from stocklist")
            Exit Sub
        End If
        Dim mb As MsgBoxResult = MsgBox("You are about to delete " & CStr(al.Count) & " securities from stock list." & vbCrLf & "If your data download application is running, please close it to prevent data corruption. Click OK to continue.", MsgBoxStyle.OkCancel, "Delete from stocklist")
        If mb = MsgBoxResult.Cancel Then Exit Sub
        ' As in Form13: a failed delete is reported and the folder is still closed.
        Dim mLib As New MetaLib
        mLib.OpenDirectory(mydir, FileAccess.ReadWrite)
        For Each mysymbol As String In al
            Try
                mLib.DeleteSecurity(mysymbol)
            Catch ex As Exception
                MsgBox("Unable to delete " + mysymbol + " from stocklist.", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Delete from stocklist")
            End Try
        Next
        mLib.CloseDirectory()
        If Form4.Visible Then Form4.switchcharts()
        Close()
    End Sub
End Class
