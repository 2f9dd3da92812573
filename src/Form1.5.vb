' Lays out the controls that sit around the XyChartNETCtl chart and cycles the chart's plot on
' double-click. Both cross-hair methods place the two flow panels, the horizontal scroll bar,
' GroupBox1 and the five link labels relative to the chart's right edge. They then redraw the
' chart label through chartlabel or intradaylabel. The selected layout moves these controls
' further left than the unselected one. The double-click handler uses intra to choose between
' plotintraday and plotchart, and uses nplot to pick the next plot. Any exception in these
' handlers is caught and discarded.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Percentage used to set the scroll bar's vertical position when intra is not positive; a
    ''' value of 0 or less leaves the position unchanged.
    ''' </summary>
    Public heloc As Integer
    ''' <summary>
    ''' Percentage used to set the scroll bar's vertical position whenever intra is positive.
    ''' </summary>
    Public hiloc As Integer
    ''' <summary>
    ''' Passed as the second argument to plotintraday on every intraday double-click.
    ''' </summary>
    Private nodintra As Integer

    Friend WithEvents LinkLabel2 As System.Windows.Forms.LinkLabel

    ''' <summary>
    ''' Unselected layout: right-edge controls use offsets of 52 and 105 pixels, and the scroll bar
    ''' is 149 pixels narrower than the chart.
    ''' </summary>
    Private Sub XyChartNETCtl_CrossHairsNotSelected()
        Try
            ' When tabletop is 1, no control is moved and no label is redrawn.
            If tabletop = 1 Then Exit Sub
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
                If intra > 0 Then
                    ' Places the bar at hiloc percent of the chart height plus 10 + (50 - hiloc);
                    ' for example, a height of 400 and hiloc 75 give 300 + 10 - 25 = 285 after
                    ' rounding to an integer.
                    .Top = XyChartNETCtl.Height * (hiloc / 100) + (10 + (50 - hiloc))
                Else
                    If heloc > 0 Then .Top = XyChartNETCtl.Height * (heloc / 100) + (10 + (50 - heloc))
                End If
                .Left = XyChartNETCtl.Left + 40
                .Width = XyChartNETCtl.Width - 149
                .Height = 10
            End With
            GroupBox1.Left = XyChartNETCtl.Left + XyChartNETCtl.Width - 110
            LinkLabel1.Left = XyChartNETCtl.Left + XyChartNETCtl.Width - 105
            LinkLabel2.Left = XyChartNETCtl.Left + XyChartNETCtl.Width - 105
            LinkLabel3.Left = XyChartNETCtl.Left + XyChartNETCtl.Width - 105
            LinkLabel4.Left = XyChartNETCtl.Left + XyChartNETCtl.Width - 105
            LinkLabel5.Left = XyChartNETCtl.Left + XyChartNETCtl.Width - 105
            ' The label is redrawn only while the first context menu item is enabled:
            ' chartlabel(1) for intra 0, or for intra 1 with intradata entries; intradaylabel for
            ' intra 1 with no entries; nothing for other intra values.
            If ContextMenuStrip1.Items(0).Enabled = True And intra = 0 Then
                chartlabel(1)
            ElseIf ContextMenuStrip1.Items(0).Enabled = True And intra = 1 And intradata.Count > 0 Then
                chartlabel(1)
            ElseIf ContextMenuStrip1.Items(0).Enabled = True And intra = 1 And intradata.Count = 0 Then
                intradaylabel()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same steps as the unselected layout but with wider gaps, offsets of 60 and 140, so the
    ''' panels and labels sit further left and the scroll bar is 35 pixels narrower.
    ''' </summary>
    Private Sub XyChartNETCtl_CrossHairsSelected() Handles XyChartNETCtl.CrossHairsSelected
        Try
            If tabletop = 1 Then Exit Sub
            With FlowLayoutPanel1
                .BackColor = Color.FromKnownColor(KnownColor.White)
                .Top = ListBox2.Top
                .Left = XyChartNETCtl.Left + XyChartNETCtl.Width - 60
            End With
            With FlowLayoutPanel2
                .BackColor = Color.FromKnownColor(KnownColor.White)
                .Top = ListBox2.Top
                .Left = XyChartNETCtl.Left + XyChartNETCtl.Width - 140
            End With
            With HScrollBar1
                If intra > 0 Then
                    .Top = XyChartNETCtl.Height * (hiloc / 100) + (10 + (50 - hiloc))
                Else
                    If heloc > 0 Then .Top = XyChartNETCtl.Height * (heloc / 100) + (10 + (50 - heloc))
                End If
                .Left = XyChartNETCtl.Left + 40
                .Width = XyChartNETCtl.Width - 184
                .Height = 10
            End With
            LinkLabel1.Left = XyChartNETCtl.Left + XyChartNETCtl.Width - 140
            LinkLabel2.Left = XyChartNETCtl.Left + XyChartNETCtl.Width - 140
            LinkLabel3.Left = XyChartNETCtl.Left + XyChartNETCtl.Width - 140
            LinkLabel4.Left = XyChartNETCtl.Left + XyChartNETCtl.Width - 140
            LinkLabel5.Left = XyChartNETCtl.Left + XyChartNETCtl.Width - 140

            If ContextMenuStrip1.Items(0).Enabled = True And intra = 0 Then
                chartlabel(1)
            ElseIf ContextMenuStrip1.Items(0).Enabled = True And intra = 1 And intradata.Count > 0 Then
                chartlabel(1)
            ElseIf ContextMenuStrip1.Items(0).Enabled = True And intra = 1 And intradata.Count = 0 Then
                intradaylabel()
            End If
            ' GroupBox1 is moved after the label redraw here, whereas the unselected layout moves
            ' it before.
            GroupBox1.Left = XyChartNETCtl.Left + XyChartNETCtl.Width - 140
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Steps to the next plot: nplot values 1 to 8 request plot nplot + 1, and 9 wraps to plot 2;
    ''' any other nplot value does nothing.
    ''' </summary>
    Private Sub XyChartNETCtl_PlotDoubleClick(ByVal Index As Integer, ByVal xPos As Integer, ByVal yPos As Integer) Handles XyChartNETCtl.PlotDoubleClick

        Try
            If intra = 1 Then
                Select Case nplot
                    Case 1
                        plotintraday(2, nodintra, 1, 0)
                    Case 2
                        plotintraday(3, nodintra, 1, 0)
                    Case 3
                        plotintraday(4, nodintra, 1, 0)
                    Case 4
                        plotintraday(5, nodintra, 1, 0)
                    Case 5
                        plotintraday(6, nodintra, 1, 0)
                    Case 6
                        plotintraday(7, nodintra, 1, 0)
                    Case 7
                        plotintraday(8, nodintra, 1, 0)
                    Case 8
                        plotintraday(9, nodintra, 1, 0)
                    Case 9
                        plotintraday(2, nodintra, 1, 0)
                End Select
            Else
                ' Outside intraday mode, a double-click only changes the plot while the first
                ' context menu item is enabled.
                If ContextMenuStrip1.Items(0).Enabled = True Then
                    Select Case nplot
                        Case 1
                            plotchart(2)
                        Case 2
                            plotchart(3)
                        Case 3
                            plotchart(4)
                        Case 4
                            plotchart(5)
                        Case 5
                            plotchart(6)
                        Case 6
                            plotchart(7)
                        Case 7
                            plotchart(8)
                        Case 8
                            plotchart(9)
                        Case 9
                            plotchart(2)
                    End Select
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class
