' Handles closing and loading for the main trading form. On close, it can write the in-memory buy
' list back to buylist.xml under the current database's element name, then closes Form12. On load,
' it builds the lists, labels and charts while the form is hidden. It then reads timer intervals
' from settings.xml and picks the initial chart mode from which data directories MetaLib
' recognises, by invoking ToolStripButton40_Click. Both handlers rely on shared state such as
' numbase, database, buystat and the buy arrays.
Imports System.Net.Mail
Imports System.Threading
Imports System.IO
Imports System.Data.OleDb
Imports XYChartNet
Imports System.Xml
Imports System.ComponentModel
Imports System.Drawing.Image
Imports System.Security.Cryptography
Imports MetaLib
Imports System.Math
Imports System.Threading.Thread
Imports System.Drawing.Printing
Imports System.Management
Imports System.DirectoryServices


Partial Public Class Form4
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets the Handles clauses in this partial class bind events of these controls.
    ''' </summary>
    Friend WithEvents ToolStripButton50 As System.Windows.Forms.ToolStripButton
    Friend WithEvents XyChartNETCtl4 As XYChartNet.XYChartNETCtl
    Friend WithEvents Timer8 As System.Windows.Forms.Timer
    Friend WithEvents ToolStripMenuItem41 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem42 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents ExplainBuyStopLossAndHoldToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BackgroundWorker2 As System.ComponentModel.BackgroundWorker
    Friend WithEvents ToolStripButton45 As System.Windows.Forms.ToolStripButton
    Friend WithEvents BackgroundWorker3 As System.ComponentModel.BackgroundWorker

    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Form1 is re-enabled before anything else, so it becomes usable again even when
            ' saving fails or the user declines.
            Form1.Enabled = True
            If buystat = 1 Then
                Dim buybtn As MsgBoxResult = MsgBox("Do you wish to save the buy list?", vbYesNo)
                ' Answering No leaves the whole handler, so the Form12 close further down is
                ' skipped in that case.
                If buybtn = MsgBoxResult.No Then Exit Sub
                If buybtn = MsgBoxResult.Yes Then
                    _xmlDocument.Load("buylist.xml")
                    Dim ss As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
                    Dim count As Integer = ss.Count
                    ' GetElementsByTagName returns a live list that shrinks as nodes are removed,
                    ' so deletion runs from the last index down. This removes every old record for
                    ' the current database, for example 3 nodes at indexes 2, 1 and 0.
                    While count > 0
                        Dim node As XmlNode = ss.Item(count - 1)
                        node.ParentNode.RemoveChild(node)
                        count = count - 1
                    End While
                    For i As Integer = 0 To buylist.Count - 1
                        ' Only ampersands are escaped before the text is spliced into markup. The
                        ' escaped text is written back into the arrays themselves.
                        buylist(i) = buylist(i).Replace("&", "&amp;")
                        buyname(i) = buyname(i).Replace("&", "&amp;")
                        ' Each record becomes an element named after the current database, with
                        ' symbol, name, date and price children. Its parallel arrays must be at
                        ' least as long as buylist.
                        Dim xmldata As Object = "<" & database(numbase) & ">" & vbNewLine & vbTab & "<symbol>" & buylist(i) & "</symbol>" & vbNewLine & vbTab & "<name>" & buyname(i) & "</name>" & vbNewLine & vbTab & "<date>" & buydate(i) & "</date>" & vbNewLine & vbTab & "<price>" & buyprice(i) & "</price>" & vbNewLine & vbTab & "  </" & database(numbase) & ">"
                        ' The file is saved once, after every record is in place, so a failure
                        ' leaves the old buy list in the file.
                        Dim docFragment As XmlDocumentFragment = _xmlDocument.CreateDocumentFragment()
                        docFragment.InnerXml = xmldata
                        Dim root As XmlNode = _xmlDocument.DocumentElement
                        ' Records are appended to the document root, after any records that belong
                        ' to other databases.
                        root.AppendChild(docFragment)
                    Next i
                    _xmlDocument.Save("buylist.xml")
                    MsgBox("The buylist has been saved. You can view its status later.", MsgBoxStyle.Information)
                End If
            End If
            Try
                ' Failures while closing Form12 are ignored, so they cannot trigger the save-error
                ' message.
                If Form12.Enabled = True Then Form12.Close()
            Catch ex As Exception

            End Try

        Catch ex As Exception
            ' Any failure in the load, rebuild or save lands here. The close still proceeds
            ' because e.Cancel is never set.
            MsgBox("Unable to save the data to file")
        End Try
    End Sub
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The form stays hidden while controls are built and is shown at the end of the setup.
            Me.Visible = False
            createlist()
            WindowState = FormWindowState.Maximized
            If verify.active = 1 Then
                ToolStripStatusLabel1.Text = My.Application.Info.ProductName + " v" + My.Application.Info.Version.Major.ToString() + "." + My.Application.Info.Version.Minor.ToString()
            Else
                ' A version number without the Trial suffix is shown only when verify.active is
                ' exactly 1.
                ToolStripStatusLabel1.Text = My.Application.Info.ProductName + " v" + My.Application.Info.Version.Major.ToString() + "." + My.Application.Info.Version.Minor.ToString() + " Trial"
            End If
            XyChartNETCtl.XAxis(0).Scale.Label = " "
            XyChartNETCtl.Refresh()
            Me.ToolStripProgressBar1.Visible = False
            Me.ToolStripProgressBar2.Visible = False
            'Initialize charts
            plotsetup()
            ListBox5.Visible = True
            ListBox6.Visible = True
            DataGridView1.SendToBack()
            SplitContainer1.SendToBack()
            SplitContainer3.SendToBack()
            Me.Visible = True
            Me.Text = "LorveRio Basic"
            ' Selecting the current database index here can raise that list box's selection events
            ' during load.
            ListBox4.SelectedIndex = numbase
            ToolStripTextBox1.ForeColor = Color.LightGray
            ToolStripTextBox2.ForeColor = Color.LightGray
            ToolStripTextBox3.ForeColor = Color.LightGray
            ToolStripTextBox4.ForeColor = Color.LightGray
            ToolStripTextBox5.ForeColor = Color.LightGray
            ' Grey placeholder text is shown in every search box until the user types.
            ToolStripTextBox1.Text = "Type stock name"
            ToolStripTextBox2.Text = "Type stock name"
            ToolStripTextBox3.Text = "Type stock name"
            ToolStripTextBox4.Text = "Type stock name"
            ToolStripTextBox5.Text = "Type stock name"
            ToolStrip2.BackColor = Color.FromArgb(211, 211, 211)
            ToolStrip4.BackColor = Color.FromArgb(211, 211, 211)
            ToolStrip3.BackColor = Color.FromArgb(211, 211, 211)
            ToolStrip5.BackColor = Color.FromArgb(211, 211, 211)
            ToolStrip6.BackColor = Color.FromArgb(211, 211, 211)
            ToolStrip7.BackColor = Color.FromArgb(211, 211, 211)
            ToolStrip8.BackColor = Color.FromArgb(211, 211, 211)
            ToolStrip9.BackColor = Color.FromArgb(211, 211, 211)
            ToolStrip10.BackColor = Color.FromArgb(211, 211, 211)
            ToolStrip11.BackColor = Color.FromArgb(211, 211, 211)
            ToolStrip12.BackColor = Color.FromArgb(211, 211, 211)
            ToolStripStatusLabel2.Text = "Last update " & Now().ToLocalTime
            listlabels()
            If Form5.Enabled = True Then Form5.Close()
            If ichart.havewings = 0 Then
                Try
                    ' The font file is looked up relative to the working directory. If it is
                    ' absent, loading simply carries on.
                    _privateFonts.AddFontFile("Wingdings 3.ttf")
                Catch ex As Exception

                End Try
            End If

            Try
                _xmlDocument.Load("settings.xml")
                Dim timernodes As XmlNodeList = _xmlDocument.SelectNodes("settings/TIMER")
                Dim itemscnt As Integer = timernodes.Count
                ' Intervals apply only when exactly one TIMER node exists. Otherwise the designer
                ' values stay.
                If itemscnt = 1 Then
                    For Each node As XmlNode In timernodes
                        ' Settings are in seconds and are multiplied by 1000. Timer2 reuses the
                        ' timer1 setting.
                        Timer5.Interval = CType(node("timer5").InnerText, Double) * 1000
                        Timer3.Interval = CType(node("timer3").InnerText, Double) * 1000
                        Timer1.Interval = CType(node("timer1").InnerText, Double) * 1000
                        Timer2.Interval = CType(node("timer1").InnerText, Double) * 1000
                    Next
                    ' Anything under 10 seconds falls back to 30 seconds. For example, a setting
                    ' of 5 gives 5000 ms, which becomes 30000, while 60 gives 60000 and is kept.
                    If Timer1.Interval < 10000 Then Timer1.Interval = 30000
                    If Timer2.Interval < 10000 Then Timer2.Interval = 30000
                    If Timer3.Interval < 10000 Then Timer3.Interval = 30000
                    If Timer5.Interval < 10000 Then Timer5.Interval = 30000
                End If
            Catch ex As Exception

            End Try

            If Me.ToolStripProgressBar1.Visible = True Then
                ' The progress bar was hidden above, so the Else branch normally runs. A client
                ' width of 1200 gives 1200/2 + 150 = 750.
                ToolStripStatusLabel1.Width = CType(((Me.ClientRectangle.Width - ToolStripProgressBar1.Width) / 2) + 50, Integer)
            Else
                ToolStripStatusLabel1.Width = CType(((Me.ClientRectangle.Width) / 2) + 150, Integer)
            End If
            _clientId = 1
            Timer7.Enabled = True
            Timer7.Interval = 25000

            ' With both directories valid, charttype 2 checks the button and any other value
            ' clears it. An invalid end-of-day directory checks it, and a valid end-of-day one
            ' with an invalid real-time one clears it.
            If _metaLib.IsMetaStockDirectory(eoddir) = True And _metaLib.IsMetaStockDirectory(realdir) = True Then
                If charttype = 1 Then
                    ToolStripButton40.Checked = False
                ElseIf charttype = 2 Then
                    ToolStripButton40.Checked = True
                Else
                    ToolStripButton40.Checked = False
                End If
            ElseIf _metaLib.IsMetaStockDirectory(eoddir) = False Then
                ToolStripButton40.Checked = True
            Else
                ToolStripButton40.Checked = False
            End If

            ' Calling the click handler applies the chosen mode exactly as a user click would.
            ToolStripButton40_Click(Me, e)

        Catch ex As Exception
            ' Any load error ends the whole application after the message.
            MsgBox("Error loading this application", MsgBoxStyle.Critical)
            End
        End Try
    End Sub

End Class
