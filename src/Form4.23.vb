' Drives a web browser panel from its toolbar. A combo box holds the page addresses, and the back
' and forward buttons only move its selection. The selection handler then navigates unless
' `addresssync` is set. Navigate calls are wrapped in `_navigationMutex`. ProgressChanged mirrors
' loading into a progress bar that is hidden while at zero, and several buttons stop loading and
' then hand off to other handlers.
Imports LorveRio.modGraphicFX
Imports LorveRio.modGraphicFX.ModMain
Imports System.Threading
Imports XYChartNet
Imports System.Security.Cryptography
Imports System.Data.OleDb
Imports System.Runtime
Imports MetaLib.ClassLibrary1
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Windows.Forms.VisualStyles
Partial Public Class Form4
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Back button; it is enabled only while the combo box selection index is above 0.
    ''' </summary>
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton

    Private Sub WebBrowser1_ProgressChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserProgressChangedEventArgs) Handles WebBrowser1.ProgressChanged
        Try
            ' Maximum is set before Value so the new Value is checked against this page's range.
            ' An out-of-range value is clamped to the bar's range.
            ToolStripProgressBar2.Maximum = e.MaximumProgress
            ToolStripProgressBar2.Value = Math.Min(Math.Max(e.CurrentProgress, ToolStripProgressBar2.Minimum), ToolStripProgressBar2.Maximum)
            ' The bar is visible only while the clamped value is nonzero, so any progress at or
            ' below Minimum hides it.
            If ToolStripProgressBar2.Value = 0 Then
                ToolStripProgressBar2.Visible = False
            Else
                ToolStripProgressBar2.Visible = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ToolStripComboBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripComboBox1.SelectedIndexChanged
        Try
            ' While `addresssync` is True, this handler only updates the button states and
            ' suppression flag and never navigates, so the selection can be changed in code
            ' without loading a page.
            If Not addresssync Then WebBrowser1.Stop()
            ' With 3 items, index 0 disables back and index 2 disables forward. Index -1, meaning
            ' no selection, disables back but leaves forward enabled.
            If ToolStripComboBox1.SelectedIndex > 0 Then
                ToolStripButton1.Enabled = True
            Else
                ToolStripButton1.Enabled = False
            End If
            If ToolStripComboBox1.SelectedIndex < ToolStripComboBox1.Items.Count - 1 Then
                ToolStripButton2.Enabled = True
            Else
                ToolStripButton2.Enabled = False
            End If


            WebBrowser1.ScriptErrorsSuppressed = True
            If addresssync Then Exit Sub
            WebBrowser1.Stop()
            Try
                ' Waits at most 10 seconds for the mutex, which is shared by every Form4. The
                ' result is not checked, so navigation also goes ahead after a timeout, and any
                ' error from the mutex calls is swallowed.
                _navigationMutex.WaitOne(10000)
                WebBrowser1.Navigate(ToolStripComboBox1.SelectedItem)
            Catch ex As Exception
            Finally
                _navigationMutex.releasemutex()
            End Try
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ToolStripButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        Try
            Dim currentIndex As Integer
            currentIndex = ToolStripComboBox1.SelectedIndex
            ' The navigation itself happens in the SelectedIndexChanged handler that this
            ' assignment raises.
            ToolStripComboBox1.SelectedIndex = currentIndex - 1
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ToolStripButton2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
        Try
            Dim currentIndex As Integer
            currentIndex = ToolStripComboBox1.SelectedIndex
            ' Past the last item the assignment throws, and the empty Catch absorbs it. The button
            ' is normally already disabled in that case.
            ToolStripComboBox1.SelectedIndex = currentIndex + 1
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ToolStripButton3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton3.Click
        Try
            WebBrowser1.Stop()
            WebBrowser1.Stop()
            WebBrowser1.ScriptErrorsSuppressed = True
            Try
                ' Refresh re-navigates to the current item even when `addresssync` is set, using
                ' the same bounded mutex wait as the selection handler.
                _navigationMutex.WaitOne(10000)
                WebBrowser1.Navigate(ToolStripComboBox1.SelectedItem)
            Catch ex As Exception
            Finally
                _navigationMutex.releasemutex()
            End Try
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ToolStripButton4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton4.Click
        WebBrowser1.Stop()
        ' The bar is reset and hidden here directly, rather than through a ProgressChanged event.
        ToolStripProgressBar2.Value = 0
        ToolStripProgressBar2.Visible = False
    End Sub

    Private Sub ToolStripButton5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton5.Click
        Try
            WebBrowser1.Stop()

            ' Me is passed as the sender, so the called handler sees the form instead of this
            ' button.
            ToolStripButton18_Click(Me, e)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ToolStripButton6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton6.Click
        WebBrowser1.Stop()
        Try

            ToolStripButton20_Click(Me, e)
        Catch ex As Exception
        End Try
    End Sub


    Private Sub ToolStripButton8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton8.Click
        WebBrowser1.Stop()
        ' Uses the `currentsymbol` and `currentname` values as they stand when the button is
        ' clicked.
        createcharts(currentsymbol, currentname)
    End Sub


    Private Sub ToolStripButton9_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton9.Click
        ' `news` is cleared before the table handler runs, so that handler sees 0.
        news = 0
        WebBrowser1.Stop()
        TableToolStripMenuItem_Click(Me, e)
    End Sub


End Class
