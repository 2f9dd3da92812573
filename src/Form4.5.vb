' Positions the chart, list-box columns, tool strips and labels whenever the form resizes, maps
' Ctrl+S and Ctrl+R to existing handlers, and applies a fixed style to the main chart.
' Form1_Resize places XyChartNETCtl first and derives almost every other bound from it. The left
' and right columns are stacked top-down, so each control's Top depends on the control placed just
' before it. plotsetup resets tabletop to 0, and Form1_Resize reads tabletop to decide whether to
' call showstrip(3). Form1_KeyDown reads filename to pick which table refresh to run.
Imports System.Xml
Imports System.Drawing.Drawing2D
Imports System.Threading
Imports Microsoft.Win32

Partial Public Class Form4
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Compared against "portfolio.xml" and "watchlist.xml" in Form1_KeyDown to choose which table
    ''' handler a Ctrl+R refresh calls.
    ''' </summary>
    Dim filename As String
    ''' <summary>
    ''' Read as a percentage of chart height when placing HScrollBar1; it is used only when intra is
    ''' not positive and heloc itself is above zero.
    ''' </summary>
    Dim heloc As Integer
    Dim hiloc As Integer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents FlowLayoutPanel2 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripComboBox1 As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents LinkLabel2 As System.Windows.Forms.LinkLabel

    Private Sub Form1_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize
        ' Any exception is caught and discarded, so a step that throws leaves every later control
        ' at its previous position.
        Try
            ' The chart is placed first because the split containers, panels, both columns and the
            ' labels all take their bounds from it. Only ListBox5's width is read here, and this
            ' method never changes that width.
            With XyChartNETCtl
                .Left = ListBox1.Left + ListBox1.Width + 10
                .Top = 12
                .Width = Me.ClientRectangle.Width - .Left - 12 - ListBox5.Width - 12
                .Height = Me.ClientRectangle.Height - 44
            End With

            With SplitContainer3
                .Left = XyChartNETCtl.Left
                .Top = XyChartNETCtl.Top
                .Width = XyChartNETCtl.Width
                .Height = XyChartNETCtl.Height
                ' Assigning a Double to an Integer property rounds the value, so an odd height
                ' such as 601 gives a splitter distance of 300 (half of 601 is 300.5, which
                ' banker's rounding sends to 300).
                .SplitterDistance = .Height / 2
            End With

            With SplitContainer4
                .SplitterDistance = SplitContainer3.Width / 2
            End With

            With Panel1
                .Left = ListBox1.Left + ListBox1.Width + 230
                .Top = 12
                .Width = Me.ClientRectangle.Width - .Left - 12 - ListBox5.Width - 12
                .Height = 24
            End With


            With Panel2
                .Left = SplitContainer3.Left + 89
                .Top = XyChartNETCtl1.Top
                ' Each of the four header panels is a quarter of the left split pane's width, e.g.
                ' a 400 px splitter distance gives 100 px panels.
                .Width = SplitContainer4.SplitterDistance / 4
                .Height = 24
            End With

            With Panel3
                .Left = XyChartNETCtl2.Left + 215
                .Top = XyChartNETCtl1.Top
                .Width = SplitContainer4.SplitterDistance / 4
                .Height = 24
            End With

            With Panel4
                .Left = SplitContainer3.Left + 89
                .Top = XyChartNETCtl3.Top
                .Width = SplitContainer4.SplitterDistance / 4
                .Height = 24
            End With

            With Panel5
                .Left = XyChartNETCtl2.Left + 215
                .Top = XyChartNETCtl4.Top
                .Width = SplitContainer4.SplitterDistance / 4
                .Height = 24
            End With

            ' Keeps the lower split container's divider aligned with the upper one, so the four
            ' chart quadrants line up.
            SplitContainer5.SplitterDistance = SplitContainer4.SplitterDistance

            With ToolStrip8
                .Top = XyChartNETCtl.Top
                .Left = ListBox4.Left
            End With

            With ListBox4
                .Top = ToolStrip8.Top + ToolStrip8.Height - 1
                .Height = 70
            End With

            'Whether form is maximized or restored, scale the "9" gap by the client-to-screen height ratio to offset the coordinates correctly.
            With ToolStrip6
                ' The 9 px gap shrinks in proportion to the client height, e.g. a 540 px client
                ' area on a 1080 px screen gives a 4.5 px gap.
                .Top = ListBox4.Top + ListBox4.Height + 9 * (Me.ClientRectangle.Height / Screen.PrimaryScreen.Bounds.Height)
                .Left = ListBox4.Left
            End With

            With ListBox1
                .Top = ToolStrip6.Top + ToolStrip6.Height - 1
                ' H+15 serves as the common bottom line for the left column, 3 px below the
                ' chart's bottom edge (the chart's Top is 12). ListBox1 takes half the space down
                ' to that line, e.g. chart height 600 and Top 150 give (615-150)*0.5 = 232.5,
                ' which is stored as 232.
                .Height = (XyChartNETCtl.Height + 15 - ListBox1.Top) * 0.5
            End With

            With ToolStrip7
                .Top = ListBox1.Top + ListBox1.Height + 9 * (Me.ClientRectangle.Height / Screen.PrimaryScreen.Bounds.Height)
                .Left = ListBox4.Left
            End With

            With ListBox2
                .Top = ToolStrip7.Top + ToolStrip7.Height - 1
                ' ListBox2 takes half of what remains after one more gap, so ListBox1 and ListBox2
                ' each get roughly a quarter of the column and ListBox3 fills the rest.
                .Height = ((XyChartNETCtl.Height + 15 - ListBox2.Top) - 9 * (Me.ClientRectangle.Height / Screen.PrimaryScreen.Bounds.Height)) * 0.5
            End With


            With ListBox3
                .Top = ListBox2.Top + ListBox2.Height + 9 * (Me.ClientRectangle.Height / Screen.PrimaryScreen.Bounds.Height)
                ' ListBox3 stretches exactly to the shared bottom line, so any rounding left over
                ' from the two boxes above ends up here.
                .Height = XyChartNETCtl.Height + 15 - ListBox3.Top
            End With

            With ToolStrip4
                .Left = XyChartNETCtl.Left + XyChartNETCtl.Width + 10
                .Top = XyChartNETCtl.Top
            End With

            With ListBox6
                .Top = ToolStrip4.Top + ToolStrip4.Height - 1
                ' The right column is split into three equal blocks of roughly (H+17)/3. Each list
                ' box is that block minus its tool strip and one gap.
                .Height = Math.Round((XyChartNETCtl.Height + 17) / 3, 0) - ToolStrip4.Height - 9 * (Me.ClientRectangle.Height / Screen.PrimaryScreen.Bounds.Height)
                .Left = XyChartNETCtl.Left + XyChartNETCtl.Width + 10
            End With

            ' Counts the pixels left after three block-plus-strip-plus-gap units are subtracted
            ' from the column bottom (H+15). ListBox7 takes these pixels, so the third box ends on
            ' the same line as ListBox3.
            Dim graphicsgap As Double = (XyChartNETCtl.Height + 15) - ((ListBox6.Height + ToolStrip4.Height) + 9 * (Me.ClientRectangle.Height / Screen.PrimaryScreen.Bounds.Height)) * 3

            With ToolStrip3
                .Top = ListBox6.Top + ListBox6.Height + 9 * (Me.ClientRectangle.Height / Screen.PrimaryScreen.Bounds.Height)
                .Left = XyChartNETCtl.Left + XyChartNETCtl.Width + 10
            End With

            With ListBox5
                .Top = ToolStrip3.Top + ToolStrip3.Height - 1
                ' ListBox5 copies ListBox6's height, so the first two right-hand boxes are always
                ' the same size.
                .Height = ListBox6.Height
                .Left = XyChartNETCtl.Left + XyChartNETCtl.Width + 10
            End With

            With ToolStrip5
                .Top = ListBox5.Top + ListBox5.Height + 9 * (Me.ClientRectangle.Height / Screen.PrimaryScreen.Bounds.Height)
                .Left = XyChartNETCtl.Left + XyChartNETCtl.Width + 10
            End With

            With ListBox7
                .Top = ToolStrip5.Top + ToolStrip5.Height - 1
                .Left = XyChartNETCtl.Left + XyChartNETCtl.Width + 10
                .Height = ListBox5.Height + graphicsgap
            End With

            With DataGridView1
                .Left = ListBox1.Left + ListBox1.Width + 10
                .Top = 36
                .Width = Me.ClientRectangle.Width - .Left - 12 - ListBox5.Width - 12
                .Height = Me.ClientRectangle.Height - 44 - 24
            End With

            With SplitContainer1
                .Left = ListBox1.Left + ListBox1.Width + 10
                .Top = 12
                .Width = Me.ClientRectangle.Width - .Left - 12 - ListBox5.Width - 12
                .Height = Me.ClientRectangle.Height - 44
            End With

            With Label1
                .BackColor = Color.FromKnownColor(KnownColor.White)
                .Top = ListBox2.Top
                .Left = XyChartNETCtl.Left + XyChartNETCtl.Width - 105
            End With

            With Label2
                .BackColor = Color.FromKnownColor(KnownColor.White)
                .Top = ListBox2.Top
                .Left = XyChartNETCtl.Left + XyChartNETCtl.Width - 52
            End With

            With Label3
                .BackColor = Color.FromKnownColor(KnownColor.White)
                .Top = XyChartNETCtl.Top + XyChartNETCtl.Height * 0.75
                .Left = XyChartNETCtl.Left + XyChartNETCtl.Width * 0.33
                ' The font size scales with form width against screen width, e.g. a 960 px form on
                ' a 1920 px screen gives Int(7.0) = 7. A form under 1/14 of the screen width gives
                ' 0, which the Font constructor rejects. That exception skips all remaining
                ' layout.
                Dim sz As Integer = Int(14 * (Me.Width / Screen.PrimaryScreen.Bounds.Width))
                Dim fnt As New Font("Microsoft Sans Serif", sz, FontStyle.Bold)
                .Font = fnt
            End With

            With FlowLayoutPanel1
                .BackColor = Color.FromKnownColor(KnownColor.White)
                .Top = ListBox2.Top
                .Left = XyChartNETCtl.Left + XyChartNETCtl.Width - 52
            End With

            With FlowLayoutPanel2
                .BackColor = Color.FromKnownColor(KnownColor.White)
                .Top = ListBox2.Top
                .Left = XyChartNETCtl.Left + XyChartNETCtl.Width - 105
            End With

            With HScrollBar1
                ' If intra is positive, hiloc sets the scroll bar height; otherwise heloc does,
                ' but only when heloc is above zero. If neither applies, Top keeps its old value.
                ' Example: hiloc 30 with chart height 600 gives 600*0.3 + (10+20) = 210.
                If intra > 0 Then
                    .Top = ((XyChartNETCtl.Height) * (hiloc / 100)) + (10 + (50 - hiloc))
                ElseIf heloc > 0 Then
                    .Top = ((XyChartNETCtl.Height) * (heloc / 100)) + (10 + (50 - heloc))
                End If
                .Left = XyChartNETCtl.Left + 40
                .Width = XyChartNETCtl.Width - 149
                .Height = 10
            End With

            With LinkLabel1
                .BackColor = Color.FromKnownColor(KnownColor.White)
                .Top = ListBox2.Top - 45
                .Left = XyChartNETCtl.Left + XyChartNETCtl.Width - 105
            End With

            With LinkLabel2
                .BackColor = Color.FromKnownColor(KnownColor.White)
                .Top = ListBox2.Top - 25
                .Left = XyChartNETCtl.Left + XyChartNETCtl.Width - 105
            End With

            With LinkLabel4
                .BackColor = Color.FromKnownColor(KnownColor.White)
                .Top = ListBox2.Top - 65
                .Left = XyChartNETCtl.Left + XyChartNETCtl.Width - 105
            End With

            With LinkLabel3
                .BackColor = Color.FromKnownColor(KnownColor.White)

                ' LinkLabel3 moves 20 px higher when intra is 1, above LinkLabel4, which also sits
                ' 65 px above ListBox2. For any intra value other than 0 or 1, its Top is left
                ' unchanged.
                If intra = 0 Then
                    .Top = ListBox2.Top - 65
                ElseIf intra = 1 Then
                    .Top = ListBox2.Top - 85
                End If
                .Left = XyChartNETCtl.Left + XyChartNETCtl.Width - 105
            End With

            With GroupBox1
                .BackColor = Color.FromKnownColor(KnownColor.White)
                .Top = ListBox1.Top + 25
                .Left = XyChartNETCtl.Left + XyChartNETCtl.Width - 120
            End With

            Label12.Left = ListBox6.Left + ListBox6.Width + 2
            Label13.Left = ListBox5.Left + ListBox5.Width + 2
            Label14.Left = ListBox7.Left + ListBox7.Width + 2

            ' ListBox2's height is the only test, but it shows or hides all three left-column
            ' labels. The right-column labels are only moved, never hidden, and they are
            ' repositioned only in the taller case.
            If ListBox2.Height < 120 Then
                Label8.Visible = False
                Label9.Visible = False
                Label10.Visible = False
            Else
                Label8.Visible = True
                Label9.Visible = True
                Label10.Visible = True
                ' Each label is centred vertically in its list box, assuming a block about 120,
                ' 100 or 110 px tall; e.g. ListBox1 height 300 puts Label8 90 px below its top.
                Label8.Top = ListBox1.Top + (ListBox1.Height - 120) / 2
                Label9.Top = ListBox2.Top + (ListBox2.Height - 100) / 2
                Label10.Top = ListBox3.Top + (ListBox3.Height - 110) / 2

                Label12.Top = ListBox6.Top + (ListBox6.Height - 120) / 2
                Label13.Top = ListBox5.Top + (ListBox5.Height - 110) / 2
                Label14.Top = ListBox7.Top + (ListBox7.Height - 110) / 2
            End If

            With ToolStripStatusLabel1
                If ToolStripProgressBar1.Visible = True Then
                    ' With the progress bar showing, the status label takes half of the remaining
                    ' width plus 50, e.g. 1000 px client and 200 px bar give 450. Without it, the
                    ' same client width gives 650.
                    .Width = (Me.ClientRectangle.Width - ToolStripProgressBar1.Width) / 2 + 50
                Else
                    .Width = Me.ClientRectangle.Width / 2 + 150
                End If

            End With

            ' tabletop is set to 0 by plotsetup, so showstrip(3) runs only after other code has
            ' set tabletop to 1.
            If tabletop = 1 Then
                showstrip(3)
            End If
            ToolStripComboBox1.Width = ToolStrip1.Width * 0.45
            listlabels()

        Catch ex As Exception

        End Try

    End Sub


    Private Sub Form1_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            ' "=" binds tighter than "And" here, so each test is a Boolean And of the Ctrl flag
            ' and the key comparison.
            If e.Control And e.KeyCode = Keys.S Then
                ToolStripButton37_Click(Me, e)
            End If

            ' Every Ctrl+R branch is tested independently, so if several timers are enabled at
            ' once, one keypress runs each of their refreshes in turn. Disabling the timer before
            ' the call stops it firing again during or after the manual refresh.
            If e.Control And e.KeyCode = Keys.R And Timer1.Enabled Then
                Timer1.Enabled = False
                GraphToolStripMenuItem_Click(Me, e)
            End If

            If e.Control And e.KeyCode = Keys.R And Timer2.Enabled Then
                Timer2.Enabled = False
                GraphToolStripMenuItem1_Click(Me, e)
            End If

            If e.Control And e.KeyCode = Keys.R And Timer3.Enabled Then
                Timer3.Enabled = False
                ' Any filename other than the two listed disables Timer3 but runs no table
                ' refresh.
                If filename = "portfolio.xml" Then
                    TableToolStripMenuItem_Click(Me, e)
                ElseIf filename = "watchlist.xml" Then
                    TableToolStripMenuItem1_Click(Me, e)
                End If
            End If

            If e.Control And e.KeyCode = Keys.R And Timer4.Enabled Then
                Timer4.Enabled = False
                createcharts(currentsymbol, currentname)
            End If

            If e.Control And e.KeyCode = Keys.R And Timer5.Enabled Then
                Timer5.Enabled = False
                plotintraday(2, 0, 0)
            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub Form1_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress

    End Sub

    ''' <summary>
    ''' No return value is set, so callers receive Nothing. The font is created before the Try
    ''' block, so it is still assigned to the title if a later step throws.
    ''' </summary>
    Function plotsetup()
        Dim largebold As New Font("Arial", 16, FontStyle.Italic Or FontStyle.Bold)
        Try
            ' Clearing tabletop stops Form1_Resize from calling showstrip(3) while the chart is
            ' displayed.
            tabletop = 0

            ' Brings the scroll bar in front of the chart control so the chart does not cover it.
            HScrollBar1.BringToFront()
            With XyChartNETCtl
                ' Turns off the control's own error message display; any exception raised here is
                ' also swallowed by the Catch below.
                .LogEvent.DisplayErrorMsg = False
                .Title.Font = largebold
                .Title.Color = Color.Blue
                .ZoomWindowColor = Color.Yellow
                .Gradient.GradientOption = XYChartNet.XYChartNETCtl.GradientOptions.BackGround
                .Gradient.StartColor = Color.White
                ' Matching start and end colours give a plain white background, even though a
                ' vertical gradient is configured.
                .Gradient.EndColor = Color.White
                .Gradient.Orientation = XYChartNet.XYChartNETCtl.OrientationOptions.Vertical
                .Plot.Transparent = True
                .Plot.Border.LineOption = XYChartNet.XYChartNETCtl.LineOptions.None
                .Toolbar.Visible = True
                .Toolbar.BackColor = Color.LightGray
                .Toolbar.Dock = XYChartNet.XYChartNETCtl.PositionOptions.Top
                .Legend.Visible = True
                .Legend.BorderVisible = False
                .Legend.YScaleVisible = False
                With .Crosshairs
                    .YCoordInLegend = True
                    .Color = Color.Lime
                    .Width = XYChartNet.XYChartNETCtl.WidthOptions.Med
                    .CoordsBackcolor = Color.Lime
                    .HorizontalVisible = True
                    .VerticalVisible = True
                End With

                With .XAxis(0).Grid
                    .LineOption = XYChartNet.XYChartNETCtl.LineOptions.Dotted
                    .LineColor = Color.Green
                End With


                With .YAxis(0).Grid
                    .LineOption = XYChartNet.XYChartNETCtl.LineOptions.Dotted
                    .LineColor = Color.Green
                End With

                ' The X axis shows date-time labels, and both axes scale automatically to the
                ' plotted data.
                .XAxis(0).Scale.FormatStyle = XYChartNet.XYChartNETCtl.FormatStyles.datetime
                .XAxis(0).Scale.ScaleMode = XYChartNet.XYChartNETCtl.ScaleModes.Auto
                .YAxis(0).Scale.ScaleMode = XYChartNet.XYChartNETCtl.ScaleModes.Auto
            End With

        Catch ex As Exception

        End Try
    End Function

End Class
