' Lays out and styles the main charting window. On every resize, Form1_Resize stacks toolstrips
' and list boxes into a left and a right column and fits the chart control, split containers,
' panels, overlay labels and link labels into the space between them. It then calls listlabels to
' restyle the vertical side labels. Each Top is computed from the control above it, so the order
' of the With blocks matters. Form1_KeyDown maps Ctrl+S and Ctrl+R to existing click and plotting
' routines, choosing among them by which timer is running. plotsetup sets the main chart's look
' before plotting.
Imports System
Imports System.Xml
Imports Microsoft.Win32
Imports System.Management
Imports System.Drawing.Drawing2D
Imports XYChartNet
Imports Newtonsoft.Json
Imports MetaLib

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Restyles the seven side labels: a shared small font, visibility by ListBox2 height, captions
    ''' and vertical stacking. It is called at the end of every resize, and any exception is
    ''' swallowed.
    ''' </summary>
    Function listlabels()
        Try
            Dim listfont As New Font("Microsoft Sans Serif", 6.5, FontStyle.Regular)
    
            Label8.Font = listfont
            Label9.Font = listfont
            Label10.Font = listfont
            Label11.Font = listfont
            Label12.Font = listfont
            Label13.Font = listfont
            Label14.Font = listfont


            ' The 120-pixel threshold matches the one in Form1_Resize, so both methods agree on
            ' when ListBox2 is too short for the side labels.
            If ListBox2.Height < 120 Then
                Label8.Visible = False
                Label9.Visible = False
                Label10.Visible = False
                Label11.Visible = False
                Label12.Visible = False
                Label13.Visible = False
                Label14.Visible = False
            Else

                Label8.Visible = True
                Label9.Visible = True
                Label10.Visible = True
                Label11.Visible = True
                Label12.Visible = True
                Label13.Visible = True
                Label14.Visible = True
            End If
            ListBox5.Visible = True : ListBox6.Visible = True

            ' The captions are reset on every call before being split into one character per line
            ' below. Without the reset, the split would run again on already-stacked text,
            ' separating the carriage return and line feed of each NewLine and making the label
            ' grow on every resize.
            Label8.Text = "stock list" : Label9.Text = "buy list" : Label10.Text = "sell list" : Label11.Text = "data" : Label12.Text = "watch list"
            Label13.Text = "portfolio" : Label14.Text = "trade book"

            ' Label9 is offset by half of ListBox2's height beyond 100 pixels. For example, a
            ' 300-pixel ListBox2 puts the label 100 pixels below the list's top. Label10 uses 110
            ' the same way.
            Label9.Top = ListBox2.Top + ((ListBox2.Height - 100) / 2)

            Label10.Top = ListBox3.Top + ((ListBox3.Height - 110) / 2)

            ' Turns each caption into a vertical column. For example, "data" becomes d, a, t, a
            ' with a NewLine between each pair of characters.
            Label8.Text = String.Join(Environment.NewLine, Array.ConvertAll(Label8.Text.ToCharArray(), Function(c) c.ToString()))
            Label9.Text = String.Join(Environment.NewLine, Array.ConvertAll(Label9.Text.ToCharArray(), Function(c) c.ToString()))
            Label10.Text = String.Join(Environment.NewLine, Array.ConvertAll(Label10.Text.ToCharArray(), Function(c) c.ToString()))
            Label11.Text = String.Join(Environment.NewLine, Array.ConvertAll(Label11.Text.ToCharArray(), Function(c) c.ToString()))
            Label12.Text = String.Join(Environment.NewLine, Array.ConvertAll(Label12.Text.ToCharArray(), Function(c) c.ToString()))
            Label13.Text = String.Join(Environment.NewLine, Array.ConvertAll(Label13.Text.ToCharArray(), Function(c) c.ToString()))
            Label14.Text = String.Join(Environment.NewLine, Array.ConvertAll(Label14.Text.ToCharArray(), Function(c) c.ToString()))


        Catch ex As Exception
        End Try
    End Function

    Private Sub Form1_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize

        Try
            ' The chart fills the width between ListBox1's right edge (plus 10) and the right
            ' column. For example, with a client width of 1200, ListBox1 at 12 with width 200, and
            ' ListBox5 at width 150, the chart gets Left 222 and Width 1200-222-12-150-12 = 804.
            With XyChartNETCtl
                .Left = ListBox1.Left + ListBox1.Width + 10 : .Top = 12
                .Width = Me.ClientRectangle.Width - .Left - 12 - ListBox5.Width - 12
                .Height = Me.ClientRectangle.Height - 44
            End With

            ' SplitContainer3 covers exactly the chart's bounds, split halfway vertically. The
            ' division gives a Double, which is implicitly converted when assigned to the Integer
            ' property.
            With SplitContainer3
                .Left = XyChartNETCtl.Left : .Top = XyChartNETCtl.Top : .Width = XyChartNETCtl.Width
                .Height = XyChartNETCtl.Height
                .SplitterDistance = .Height / 2
            End With

            With SplitContainer4
                .SplitterDistance = SplitContainer3.Width / 2
            End With

            ' Panel1 is a 24-pixel-high strip starting 230 pixels right of ListBox1.
            With Panel1
                .Left = ListBox1.Left + ListBox1.Width + 230 : .Top = 12
                .Width = Me.ClientRectangle.Width - .Left - 10 - ListBox5.Width - 15
                .Height = 24
            End With

            With Panel2
                ' Each of Panel2 to Panel5 is a quarter of SplitContainer4's splitter distance
                ' wide. With the 804-pixel width above, the distance is 402 and each panel is
                ' about 100 wide. The tops follow the individual chart controls XyChartNETCtl1, 3
                ' and 4.
                .Left = SplitContainer3.Left + 89 : .Top = XyChartNETCtl1.Top
                .Width = SplitContainer4.SplitterDistance / 4
                .Height = 24
            End With
            With Panel3
                .Left = XyChartNETCtl2.Left + 215 : .Top = XyChartNETCtl1.Top
                .Width = SplitContainer4.SplitterDistance / 4
                .Height = 24
            End With
            With Panel4
                .Left = SplitContainer3.Left + 89 : .Top = XyChartNETCtl3.Top
                .Width = SplitContainer4.SplitterDistance / 4
                .Height = 24
            End With
            With Panel5
                .Left = XyChartNETCtl2.Left + 215 : .Top = XyChartNETCtl4.Top
                .Width = SplitContainer4.SplitterDistance / 4
                .Height = 24
            End With

            ' Panel4 and Panel5 are sized from SplitContainer4's distance, which this line copies
            ' into SplitContainer5.
            SplitContainer5.SplitterDistance = SplitContainer4.SplitterDistance

            ' The left column starts at the chart's top. Each list box sits one pixel up into the
            ' toolstrip above it (the -1), and ListBox4 has a fixed height of 70.
            With ToolStrip8
                .Top = XyChartNETCtl.Top : .Left = ListBox4.Left
            End With
            With ListBox4
                .Top = ToolStrip8.Top + ToolStrip8.Height - 1
                .Height = 70
            End With

            With ComboBox1
                ' Vertical gaps are 9 pixels scaled by client height over primary-screen height.
                ' For example, a 540-pixel client on a 1080-pixel screen gives a gap of 4.5.
                .Top = ListBox4.Top + ListBox4.Height + 9 * (Me.ClientRectangle.Height / Screen.PrimaryScreen.Bounds.Height)
            End With

            With ToolStrip6
                .Top = ComboBox1.Top + ComboBox1.Height + 9 * (Me.ClientRectangle.Height / Screen.PrimaryScreen.Bounds.Height) : .Left = ListBox4.Left
            End With

            With ListBox1
                .Top = ToolStrip6.Top + ToolStrip6.Height - 1
                ' ListBox1 takes half of the height left between its top and 15 pixels below the
                ' chart bottom, minus 15. ListBox2 then takes half of what remains below it, and
                ' ListBox3 fills the rest, so the column's bottom lines up with the chart bottom
                ' plus 15.
                .Height = (XyChartNETCtl.Height + 15 - ListBox1.Top) * 0.5 - 15
            End With

            With ToolStrip7
                .Top = ListBox1.Top + ListBox1.Height + 9 * (Me.ClientRectangle.Height / Screen.PrimaryScreen.Bounds.Height) : .Left = ListBox4.Left
            End With

            With ListBox2
                .Top = ToolStrip7.Top + ToolStrip7.Height - 1
                .Height = (XyChartNETCtl.Height + 15 - ListBox2.Top - 9 * (Me.ClientRectangle.Height / Screen.PrimaryScreen.Bounds.Height)) * 0.5
            End With

            With ListBox3
                .Top = ListBox2.Top + ListBox2.Height + 9 * (Me.ClientRectangle.Height / Screen.PrimaryScreen.Bounds.Height)
                .Height = XyChartNETCtl.Height + 15 - ListBox3.Top

            End With

            ' The right column sits 10 pixels right of the chart and holds three
            ' list-plus-toolstrip blocks, each sized from a third of the chart height plus 17.
            With ToolStrip4
                .Left = XyChartNETCtl.Left + XyChartNETCtl.Width + 10 : .Top = XyChartNETCtl.Top
            End With
            With ListBox6
                .Top = ToolStrip4.Top + ToolStrip4.Height - 1
                .Height = Math.Round((XyChartNETCtl.Height + 17) / 3, 0) - ToolStrip4.Height - 9 * (Me.ClientRectangle.Height / Screen.PrimaryScreen.Bounds.Height) : .Left = XyChartNETCtl.Left + XyChartNETCtl.Width + 10
            End With

            ' l is the difference, possibly negative, between the column's target height and three
            ' equal blocks of list, toolstrip and gap. It is added to ListBox7 so that the bottom
            ' list absorbs rounding and any mismatch in toolstrip heights.
            Dim l As Double = (XyChartNETCtl.Height + 15) - (ListBox6.Height + ToolStrip4.Height + 9 * (Me.ClientRectangle.Height / Screen.PrimaryScreen.Bounds.Height)) * 3

            With ToolStrip3
                .Top = ListBox6.Top + ListBox6.Height + 9 * (Me.ClientRectangle.Height / Screen.PrimaryScreen.Bounds.Height) : .Left = XyChartNETCtl.Left + XyChartNETCtl.Width + 10
            End With
            With ListBox5
                .Top = ToolStrip3.Top + ToolStrip3.Height - 1 : .Height = ListBox6.Height : .Left = XyChartNETCtl.Left + XyChartNETCtl.Width + 10
            End With

            With ToolStrip5
                .Top = ListBox5.Top + ListBox5.Height + 9 * (Me.ClientRectangle.Height / Screen.PrimaryScreen.Bounds.Height) : .Left = XyChartNETCtl.Left + XyChartNETCtl.Width + 10
            End With
            With ListBox7
                .Top = ToolStrip5.Top + ToolStrip5.Height - 1 : .Left = XyChartNETCtl.Left + XyChartNETCtl.Width + 10 : .Height = ListBox5.Height + l

            End With

            ' The grid spans the same width as the chart but starts at 36, just below Panel1's
            ' 24-pixel strip at 12, and is 24 pixels shorter.
            With DataGridView1
                .Left = ListBox1.Left + ListBox1.Width + 10 : .Top = 36
                .Width = Me.ClientRectangle.Width - .Left - 12 - ListBox5.Width - 12
                .Height = Me.ClientRectangle.Height - 44 - 24
            End With

            With SplitContainer1
                .Left = ListBox1.Left + ListBox1.Width + 10 : .Top = 12
                .Width = Me.ClientRectangle.Width - .Left - 12 - ListBox5.Width - 12
                .Height = Me.ClientRectangle.Height - 44
            End With


            ' Label1 and Label2, and below them FlowLayoutPanel2 and FlowLayoutPanel1, are pinned
            ' 105 and 52 pixels left of the chart's right edge at ListBox2's height. Each pair
            ' therefore overlaps at the same positions.
            With Label1
                .BackColor = Color.FromKnownColor(KnownColor.White)
                .Top = ListBox2.Top : .Left = XyChartNETCtl.Left + XyChartNETCtl.Width - 105
            End With
            With Label2
                .BackColor = Color.FromKnownColor(KnownColor.White)
                .Top = ListBox2.Top : .Left = XyChartNETCtl.Left + XyChartNETCtl.Width - 52
            End With

            With Label3
                .BackColor = Color.FromKnownColor(KnownColor.White)
                ' Label3 is placed three quarters down and a third across the chart.
                .Top = XyChartNETCtl.Top + XyChartNETCtl.Height * 0.75
                .Left = XyChartNETCtl.Left + XyChartNETCtl.Width * 0.33

                ' Int truncates the scaled size, so a 960-pixel-wide form on a 1920-pixel screen
                ' gets 14 * 0.5 = 7. On a form narrower than about a fourteenth of the screen the
                ' scaled size would be 0, which Font rejects, so the size is kept at 1 or more.
                Dim fontsize As Integer = Math.Max(1, Int(14 * ((Me.Width) / Screen.PrimaryScreen.Bounds.Width)))

                Dim ourFont As New Font("Microsoft Sans Serif", fontsize, FontStyle.Bold)
                .Font = ourFont

            End With

            With FlowLayoutPanel1
                .BackColor = Color.FromKnownColor(KnownColor.White)
                .Top = ListBox2.Top : .Left = XyChartNETCtl.Left + XyChartNETCtl.Width - 52
            End With
            With FlowLayoutPanel2
                .BackColor = Color.FromKnownColor(KnownColor.White)
                .Top = ListBox2.Top : .Left = XyChartNETCtl.Left + XyChartNETCtl.Width - 105
            End With

            ' The scrollbar's Top is derived from hiloc when intra is positive, otherwise from
            ' heloc when that is positive. If both are zero, Top is left as it was. For example, a
            ' chart height of 700 with hiloc 30 gives 210 + 10 + 20 = 240.
            With HScrollBar1
                If intra > 0 Then
                    .Top = XyChartNETCtl.Height * (hiloc / 100) + (10 + (50 - hiloc))
                ElseIf heloc > 0 Then
                    .Top = XyChartNETCtl.Height * (heloc / 100) + (10 + (50 - heloc))

                End If

                .Left = XyChartNETCtl.Left + 40 : .Width = XyChartNETCtl.Width - 149 : .Height = 10
            End With


            ' LinkLabel2, LinkLabel1 and LinkLabel4 stack upward at 25, 45 and 65 pixels above
            ' ListBox2, while LinkLabel5 sits 20 pixels below FlowLayoutPanel1.
            With LinkLabel1
                .BackColor = Color.FromKnownColor(KnownColor.White)
                .Top = ListBox2.Top - 45 : .Left = XyChartNETCtl.Left + XyChartNETCtl.Width - 105
            End With

            With LinkLabel2
                .BackColor = Color.FromKnownColor(KnownColor.White)
                .Top = ListBox2.Top - 25 : .Left = XyChartNETCtl.Left + XyChartNETCtl.Width - 105
            End With
            With LinkLabel4
                .BackColor = Color.FromKnownColor(KnownColor.White)
                .Top = ListBox2.Top - 65 : .Left = XyChartNETCtl.Left + XyChartNETCtl.Width - 105
            End With
            With LinkLabel5
                .BackColor = Color.FromKnownColor(KnownColor.White)
                .Top = ListBox2.Top + FlowLayoutPanel1.Height + 20 : .Left = XyChartNETCtl.Left + XyChartNETCtl.Width - 105
            End With
            With LinkLabel3
                .BackColor = Color.FromKnownColor(KnownColor.White)
                ' When intra is 0, LinkLabel3 shares LinkLabel4's position; when it is 1, it moves
                ' 20 pixels higher. For any other value, its Top is left unchanged, and the same
                ' holds for GroupBox1's Left below.
                If intra = 0 Then
                    .Top = ListBox2.Top - 65
                ElseIf intra = 1 Then
                    .Top = ListBox2.Top - 85
                End If
                .Left = XyChartNETCtl.Left + XyChartNETCtl.Width - 105
            End With
            With GroupBox1
                .BackColor = Color.FromKnownColor(KnownColor.White)
                .Top = ListBox1.Top
                If intra = 0 Then
                    .Left = XyChartNETCtl.Left + XyChartNETCtl.Width - 120
                ElseIf intra = 1 Then
                    .Left = XyChartNETCtl.Left + XyChartNETCtl.Width - 105
                End If

            End With

            ' The vertical captions of the right-column lists sit 2 pixels to the right of each
            ' list.
            Label12.Left = ListBox6.Left + ListBox6.Width + 2
            Label13.Left = ListBox5.Left + ListBox5.Width + 2
            Label14.Left = ListBox7.Left + ListBox7.Width + 2

            ' Only Label8 to Label10 and LinkLabel5 are toggled here. listlabels, called below,
            ' applies the same threshold to all seven side labels.
            If ListBox2.Height < 120 Then
                Label8.Visible = False
                Label9.Visible = False
                Label10.Visible = False
                LinkLabel5.Visible = False
            Else

                Label8.Visible = True
                Label9.Visible = True
                Label10.Visible = True
                LinkLabel5.Visible = True

                ' Each caption is centred against its list using a fixed allowance (120, 100 or
                ' 110 pixels) for the caption's height. The tops are only updated when the labels
                ' are shown.
                Label8.Top = ListBox1.Top + ((ListBox1.Height - 120) / 2)

                Label9.Top = ListBox2.Top + ((ListBox2.Height - 100) / 2)

                Label10.Top = ListBox3.Top + ((ListBox3.Height - 110) / 2)

                Label12.Top = ListBox6.Top + ((ListBox6.Height - 120) / 2)
                Label13.Top = ListBox5.Top + ((ListBox5.Height - 110) / 2)
                Label14.Top = ListBox7.Top + ((ListBox7.Height - 110) / 2)
            End If

            ' The status label is made narrower when the progress bar is visible so that both fit
            ' on the status strip.
            If ToolStripProgressBar1.Visible = True Then
                ToolStripStatusLabel1.Width = ((Me.ClientRectangle.Width - ToolStripProgressBar1.Width) / 2) + 50
            Else
                ToolStripStatusLabel1.Width = (Me.ClientRectangle.Width / 2) + 150
            End If

            ToolStripComboBox1.Width = ToolStrip1.Width * 0.45


            ' listlabels runs last so that its font, caption and visibility changes apply after
            ' every position above has been set.
            listlabels()

        Catch ex As Exception
            ' Layout errors are only written to the trace listeners, so a failure partway through
            ' leaves the controls below it in their previous places.
            System.Diagnostics.Trace.TraceError(ex.ToString())
        End Try

    End Sub

    Private Sub Form1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try

            ' Ctrl+S reuses ToolStripButton22's click handler, passing the key arguments as the
            ' event arguments.
            If e.Control And e.KeyCode = Keys.S Then
                ToolStripButton22_Click(Me, e)
            End If


            ' Each Ctrl+R block is tied to one timer. It stops that timer and then calls the
            ' routine that redraws that view. If several timers are enabled, one key press runs
            ' several of these blocks in order.
            If e.Control And e.KeyCode = Keys.R And Timer1.Enabled = True Then
                Timer1.Enabled = False
                GraphToolStripMenuItem_Click(Me, e)
            End If

            If e.Control And e.KeyCode = Keys.R And Timer2.Enabled = True Then
                Timer2.Enabled = False
                GraphToolStripMenuItem1_Click(Me, e)
            End If

            If e.Control And e.KeyCode = Keys.R And Timer3.Enabled = True Then
                Timer3.Enabled = False
                ' With Timer3, the refresh depends on which file is loaded. Any filename other
                ' than the two tested only stops the timer.
                If filename = "portfolio.xml" Then
                    TableToolStripMenuItem_Click(Me, e)
                ElseIf filename = "watchlist.xml" Then
                    TableToolStripMenuItem1_Click(Me, e)
                End If
            End If

            If e.Control And e.KeyCode = Keys.R And Timer4.Enabled = True Then
                Timer4.Enabled = False
                ' Rebuilds the charts for the symbol and name last shown.
                createcharts(currentsymbol, currentname)
            End If

            If e.Control And e.KeyCode = Keys.R And Timer5.Enabled = True Then
                Timer5.Enabled = False
                plotintraday(nplot, 0, 0, 0)
            End If

        Catch ex As Exception
        End Try
    End Sub

    Private Sub Form1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
    End Sub

    ''' <summary>
    ''' Applies the main chart's fixed appearance: title font, colours, toolbar, legend, crosshairs,
    ''' green grids and linear scales. It also resets tabletop to 0 and raises HScrollBar1 above the
    ''' chart. Any exception is swallowed, so settings after a failing one are skipped without
    ''' notice.
    ''' </summary>
    Function plotsetup()
        Try
            Dim titlefont As New Font("Arial", 16, FontStyle.Bold Or FontStyle.Italic)
            tabletop = 0
            ' HScrollBar1 overlaps the chart area (see Form1_Resize), so it is brought to the
            ' front to stay visible.
            HScrollBar1.BringToFront()
            With Me.XyChartNETCtl
                .LogEvent.DisplayErrorMsg = False
                .Title.Font = titlefont
                .Title.Color = Color.Blue
                .ZoomWindowColor = Color.Yellow
                ' The gradient is switched off and both of its colours are white, so the
                ' background is plain white.
                .Gradient.GradientOption = XYChartNet.XYChartNETCtl.GradientOptions.GO_None
                .Gradient.StartColor = Color.White
                .Gradient.EndColor = Color.White
                .Gradient.Orientation = XYChartNet.XYChartNETCtl.OrientationOptions.OO_TopLeftBottomRight
                .Plot.Transparent = 1
                .Plot.Border.LineOption = XYChartNET.XYChartNETCtl.LineOptions.LO_None
                .Toolbar.Visible = True
                .Toolbar.BackColor = Color.LightGray
                .Toolbar.Dock = XYChartNet.XYChartNETCtl.PositionOptions.PO_Top
                .Legend.Visible = True
                .Legend.BorderVisible = 0
                .Legend.YScaleVisible = False
                ' The crosshair coordinates are shown in the legend, with lime lines in both
                ' directions.
                With .Crosshairs
                    .YCoordInLegend = True
                    .Color = Color.Lime
                    .Width = XYChartNet.XYChartNETCtl.WidthOptions.WO_Width2
                    .CoordsBackcolor = Color.Lime
                    .HorizontalVisible = True
                    .VerticalVisible = True
                End With

                With .XAxis(0).Grid
                    .LineOption = XYChartNet.XYChartNETCtl.LineOptions.LO_BasicLine
                    .LineColor = Color.Green
                End With
                With .YAxis(0).Grid
                    .LineOption = XYChartNet.XYChartNETCtl.LineOptions.LO_BasicLine
                    .LineColor = Color.Green
                End With
                ' The x axis uses the FS_HorMinSec label format, and both axes use linear scaling.
                With .XAxis(0).Scale
                    .FormatStyle = XYChartNET.XYChartNETCtl.FormatStyles.FS_HorMinSec
                    .ScaleMode = XYChartNET.XYChartNETCtl.ScaleModes.SM_Linear
                End With
                With .YAxis(0).Scale
                    .ScaleMode = XYChartNET.XYChartNETCtl.ScaleModes.SM_Linear
                End With

            End With
        Catch ex As Exception

        End Try
    End Function

End Class
