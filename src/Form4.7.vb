' Fills and positions the quote summary that sits beside the chart on Form4. chartlabel takes the
' last bar from ichart's price lists, or from intradata in intraday views, and writes date, last,
' open, high, low, previous close, change and percent change into Label2 and Label4. It then reads
' the current and previous values of the indicator chosen by nplot and shows that value, the
' indicator's name and a coloured arrow glyph in Label5 to Label7. The two crosshair handlers move
' the panels, scroll bar and link labels for each crosshair state, then refresh the summary
' through chartlabel(1) or intradaylabel. Values such as intra, nplot, tabletop and the ichart
' lists are read here but never assigned.
Imports System.Drawing.Text

Partial Public Class Form4
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Display text for the summary. labchn and labpchn become the signed change and percent
    ''' change; the others hold the date and prices of the last bar. Being Strings, numeric results
    ''' are converted when assigned.
    ''' </summary>
    Private labpchn As String
    Private lcount As String
    Private lablast As String
    Private labopen As String
    Private labhigh As String
    Private lablow As String
    Private labpre As String
    Private labchn As String
    Private labdate As String
    ''' <summary>
    ''' Indicator readings at the last bar. Fields ending in 1 hold the reading one bar earlier,
    ''' while fastoc/slowstoc and macdata/macsig are compared with each other instead.
    ''' </summary>
    Private franklin As Double
    Private franklin1 As Double
    Private fastoc As Double
    Private slowstoc As Double
    Private rsindex As Double
    Private rsindex1 As Double
    Private aroos As Double
    Private aroos1 As Double
    Private macdata As Double
    Private macsig As Double
    Private mfindex As Double
    Private mfindex1 As Double
    Private prate As Double
    Private prate1 As Double
    Private cmflow As Double
    Private cmflow1 As Double
    ''' <summary>
    ''' Font currently assigned to Label7, kept so the previous arrow font can be disposed once a
    ''' new one replaces it.
    ''' </summary>
    Private arrowFont As Font

    ''' <summary>
    ''' Label4 shows the change and percent change, Label5 the indicator value, Label6 the indicator
    ''' name and Label7 the arrow glyph.
    ''' </summary>
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label

    ''' <summary>
    ''' Any exception in the body is swallowed by the bare Catch, so the method simply stops and
    ''' leaves whatever labels were already set. Passing entry 0 also resets GroupBox1; the
    ''' crosshair handlers pass 1 so the group box keeps its state.
    ''' </summary>
    Public Function chartlabel(Optional entry As Integer = 0)
        Dim j As Integer = 0

        Try
            FlowLayoutPanel1.BringToFront()
            FlowLayoutPanel2.BringToFront()
            Label1.BringToFront()
            Label4.BringToFront()
            Label2.BringToFront()
            FlowLayoutPanel1.Visible = True
            FlowLayoutPanel2.Visible = True
            Label1.Visible = True
            Label4.Visible = True
            Label2.Visible = True
            Label1.Text = ""
            Label2.Text = ""
            Label4.Text = ""
            Label5.Text = ""
            Label6.Text = ""
            Label7.Text = ""
            ' Only a full refresh hides the group box and clears Label15 to Label17.
            If entry = 0 Then
                GroupBox1.Visible = False
                Label15.Text = ""
                Label16.Text = ""
                Label17.Text = ""

                ' The group box sits 120 pixels in from the chart's right edge for intra 0, and
                ' 105 for intra 1.
                If intra = 0 Then
                    GroupBox1.Left = XyChartNETCtl.Left + XyChartNETCtl.Width - 120
                End If

                If intra = 1 Then
                    GroupBox1.Left = XyChartNETCtl.Left + XyChartNETCtl.Width - 105
                End If
            End If

            ' lcount is the index of the last bar, one less than the first entry of countlist.
            lcount = ichart.countlist(0) - 1
            lablast = ichart.closelst(lcount)


            ' An empty last close ends the method with all summary labels already blanked.
            If lablast = "" Then
                Exit Function
            End If

            labopen = ichart.openlst(lcount)
            labhigh = ichart.highlst(lcount)
            lablow = ichart.lowlst(lcount)
            ' Reading index lcount - 1 needs at least two bars; with one bar the index is -1, the
            ' exception is caught and nothing further is shown.
            labpre = ichart.closelst(lcount - 1)

            Dim intracopy As New ArrayList
            ' Work on a copy so that reversing and sorting never reorder intradata itself. After
            ' Reverse, intracopy(0) is the last entry of intradata and intracopy(Count - 2) is its
            ' second entry.
            ' For example, a, b, c, d gives open d and previous b. Both need at least two entries.
            intracopy.AddRange(intradata)

            If intra > 0 Then
                intracopy.Reverse()

                labopen = intracopy(0)
                labpre = intracopy(intracopy.Count - 2)
                ' Sorting ascending puts the highest entry last and the lowest first, using the
                ' default comparison of the stored element type.
                intracopy.Sort()
                labhigh = intracopy(intracopy.Count - 1)
                lablow = intracopy(0)
            End If

            ' For example, a last of 105.5 and a previous of 100 give a change of 5.5 and a
            ' percent change of 5.5.
            labchn = Math.Round(CDbl(lablast) - CDbl(labpre), 2)
            labpchn = Math.Round((CDbl(labchn) / CDbl(labpre)) * 100, 2)

            Dim datetext As String
            Dim monthtext As String
            Dim daytext As String
            Dim month() As String

            ' The date string must have the month at characters 5-6 and the day at 8-9, as in a
            ' yyyy-MM-dd layout; a shorter string throws and ends the method.
            datetext = ichart.datelst(lcount)
            monthtext = datetext.Substring(5, 2)
            daytext = datetext.Substring(8, 2)

            month = New String(11) {"Jan", "Feb", "Mar", "Apr", "May", "Jun", "Jul", "Aug", "Sep", "Oct", "Nov", "Dec"}

            ' monthtext is converted to a number implicitly, so "03" picks month(2), giving "Mar".
            labdate = daytext & " " & month(monthtext - 1)

            ' Each value longer than 7 characters is cut to its first 7, so "1234.56789" shows as
            ' "1234.56". labpchn is not trimmed.
            If lablast.Length > 7 Then
                lablast = lablast.Remove(7, lablast.Length - 7)
            End If
            If labopen.Length > 7 Then
                labopen = labopen.Remove(7, labopen.Length - 7)
            End If
            If labhigh.Length > 7 Then
                labhigh = labhigh.Remove(7, labhigh.Length - 7)
            End If
            If lablow.Length > 7 Then
                lablow = lablow.Remove(7, lablow.Length - 7)
            End If
            If labpre.Length > 7 Then
                labpre = labpre.Remove(7, labpre.Length - 7)
            End If
            If labchn.Length > 7 Then
                labchn = labchn.Remove(7, labchn.Length - 7)
            End If

            Label1.Text = "Last date" & vbCrLf & "Last trade" & vbCrLf & "Day open" & vbCrLf & "Day high" & vbCrLf & _
            "Day low" & vbCrLf & "Previous" & vbCrLf & "Change" & vbCrLf & "% change" & vbCrLf & " "

            Label2.Text = labdate & vbCrLf & lablast & vbCrLf & labopen & vbCrLf & labhigh & vbCrLf & lablow & vbCrLf & _
            labpre

            ' labpchn is a String compared with 0 through implicit conversion. Zero or a gain is
            ' shown green with a "+" added to both change figures; a loss is shown red with its
            ' own minus sign.
            If labpchn < 0 Then
                Label4.ForeColor = Color.Red
                labpchn = labpchn & "%"
            Else
                Label4.ForeColor = Color.FromArgb(0, 204, 0)
                labpchn = "+" & labpchn & "%"
                labchn = "+" & labchn
            End If
            Label4.Text = labchn & vbCrLf & labpchn & vbCrLf & " "

            ' Every indicator is read at the last bar, and most also one bar back, whichever nplot
            ' is active. These reads also need lcount of at least 1.
            franklin = TradingSimulator.franklin(lcount)
            franklin1 = TradingSimulator.franklin(lcount - 1)
            fastoc = stochastic.fastdata(lcount)
            slowstoc = stochastic.slowdata(lcount)
            rsindex = RsiCalculator.rsidata(lcount)
            rsindex1 = RsiCalculator.rsidata(lcount - 1)

            aroos = aroon.oscillator(lcount)
            aroos1 = aroon.oscillator(lcount - 1)
            macdata = MacdIndicator.macddata(lcount)
            macsig = MacdIndicator.signaldata(lcount)
            mfindex = MoneyFlowIndex.mfidata(lcount)
            mfindex1 = MoneyFlowIndex.mfidata(lcount - 1)
            prate = RocCalculator.rocdata(lcount)
            prate1 = RocCalculator.rocdata(lcount - 1)

            cmflow = chaikin.GetMoneyFlowValue(lcount)
            cmflow1 = chaikin.GetMoneyFlowValue(lcount - 1)

            ' Franklin is kept to three decimals and every other indicator to two.
            franklin = Math.Round(franklin, 3)
            franklin1 = Math.Round(franklin1, 3)

            fastoc = Math.Round(fastoc, 2)
            slowstoc = Math.Round(slowstoc, 2)
            rsindex = Math.Round(rsindex, 2)
            rsindex1 = Math.Round(rsindex1, 2)
            aroos = Math.Round(aroos, 2)
            aroos1 = Math.Round(aroos1, 2)
            macdata = Math.Round(macdata, 2)
            macsig = Math.Round(macsig, 2)
            mfindex = Math.Round(mfindex, 2)
            mfindex1 = Math.Round(mfindex1, 2)
            prate = Math.Round(prate, 2)
            prate1 = Math.Round(prate1, 2)
            cmflow = Math.Round(cmflow, 2)
            cmflow1 = Math.Round(cmflow1, 2)

            ' When havewings is 0 the first private font family is tried; if it loads, the unused
            ' Wingdings 3 font is disposed, and if it fails Wingdings 3 is used.
            Dim wingsfont As New Font("Wingdings 3", 11, FontStyle.Regular)
            Dim oldArrow As Font = arrowFont

            If ichart.havewings = 0 Then
                Try
                    Label7.Font = New Font(_privateFonts.Families(0), 11, FontStyle.Regular)
                    wingsfont.Dispose()
                Catch ex As Exception
                    Label7.Font = wingsfont
                End Try
            Else
                Label7.Font = wingsfont
            End If
            ' The old font is disposed only when it is a different object, so a font still on
            ' Label7 is never released.
            arrowFont = Label7.Font
            If oldArrow IsNot Nothing AndAlso oldArrow IsNot arrowFont Then
                oldArrow.Dispose()
            End If
            Label7.ForeColor = Color.Red

            ' Defaults are red and blank; each case below turns them green and sets the glyph to
            ' "p" for a rising reading or "q" otherwise. Any nplot outside 2 to 9 leaves Label5 to
            ' Label7 empty.
            Label5.ForeColor = Color.Red
            Label5.Text = ""
            Label6.Text = ""
            Label7.Text = ""
            Select Case nplot
                Case 2
                    ' A reading equal to 1.79E+308 ends the method, leaving Label5 to Label7
                    ' blank.
                    If franklin = 1.79E+308 Then
                        Exit Function
                    End If
                    Label6.Text = "Franklin" & vbCrLf & "Trend"
                    If franklin >= 0 Then
                        Label5.ForeColor = Color.FromArgb(0, 204, 0)
                    End If
                    Label5.Text = franklin
                    If franklin > franklin1 Then
                        Label7.ForeColor = Color.FromArgb(0, 204, 0)
                        Label7.Text = "p"
                    Else
                        Label7.Text = "q"
                    End If
                Case 3
                    If fastoc = 1.79E+308 Then
                        Exit Function
                    End If
                    Label6.Text = "Stochastic" & vbCrLf & "Trend"
                    ' The fast stochastic value turns green from 30 upward; the arrow rises only
                    ' when the fast line is above the slow line.
                    If fastoc >= 30 Then
                        Label5.ForeColor = Color.FromArgb(0, 204, 0)
                    End If
                    Label5.Text = fastoc
                    If fastoc > slowstoc Then
                        Label7.ForeColor = Color.FromArgb(0, 204, 0)
                        Label7.Text = "p"
                    Else
                        Label7.Text = "q"
                    End If
                Case 4
                    If rsindex = 1.79E+308 Then
                        Exit Function
                    End If
                    Label6.Text = "RSI" & vbCrLf & "Trend"
                    Label5.Text = rsindex
                    ' RSI at 60 or above is green and rising, at 40 or below falling. Between
                    ' those, a reading equal to or above the previous bar counts as rising, so 52
                    ' after 50 is green with "p".
                    If rsindex >= 60 Then
                        Label5.ForeColor = Color.FromArgb(0, 204, 0)
                        Label7.ForeColor = Color.FromArgb(0, 204, 0)
                        Label7.Text = "p"
                    ElseIf (rsindex > 40 And rsindex < 60) Then
                        If rsindex >= rsindex1 Then
                            Label5.ForeColor = Color.FromArgb(0, 204, 0)
                            Label7.ForeColor = Color.FromArgb(0, 204, 0)
                            Label7.Text = "p"
                        Else
                            Label7.Text = "q"
                        End If
                    ElseIf rsindex <= 40 Then
                        Label7.Text = "q"
                    End If
                Case 5
                    If aroos = 1.79E+308 Then
                        Exit Function
                    End If
                    Label6.Text = "Aroon" & vbCrLf & "Trend"
                    Label5.Text = aroos
                    If aroos >= 0 Then
                        Label5.ForeColor = Color.FromArgb(0, 204, 0)
                    End If
                    If aroos >= aroos1 Then
                        Label7.ForeColor = Color.FromArgb(0, 204, 0)
                        Label7.Text = "p"
                    Else
                        Label7.Text = "q"
                    End If
                Case 6
                    If macdata = 1.79E+308 Then
                        Exit Function
                    End If
                    Label6.Text = "MACD" & vbCrLf & "Trend"
                    Label5.Text = macdata
                    If macdata > 0 Then
                        Label5.ForeColor = Color.FromArgb(0, 204, 0)
                    End If
                    ' The arrow compares MACD with its signal line rather than with the previous
                    ' bar.
                    If macdata > macsig Then
                        Label7.ForeColor = Color.FromArgb(0, 204, 0)
                        Label7.Text = "p"
                    Else
                        Label7.Text = "q"
                    End If
                Case 7
                    If mfindex = 1.79E+308 Then
                        Exit Function
                    End If
                    Label6.Text = "MFI" & vbCrLf & "Trend"
                    Label5.Text = mfindex
                    ' Same band logic as RSI with limits 80 and 50: 65 after 70 shows red with
                    ' "q".
                    If mfindex >= 80 Then
                        Label5.ForeColor = Color.FromArgb(0, 204, 0)
                        Label7.ForeColor = Color.FromArgb(0, 204, 0)
                        Label7.Text = "p"
                    ElseIf (mfindex > 50 And mfindex < 80) Then
                        If mfindex >= mfindex1 Then
                            Label5.ForeColor = Color.FromArgb(0, 204, 0)
                            Label7.ForeColor = Color.FromArgb(0, 204, 0)
                            Label7.Text = "p"
                        Else
                            Label7.Text = "q"
                        End If
                    ElseIf mfindex <= 50 Then
                        Label7.Text = "q"
                    End If
                Case 8
                    If prate = 1.79E+308 Then
                        Exit Function
                    End If
                    Label6.Text = "PROC" & vbCrLf & "Trend"
                    Label5.Text = prate
                    If prate > 0 Then
                        Label5.ForeColor = Color.FromArgb(0, 204, 0)
                    End If
                    If prate > prate1 Then
                        Label7.ForeColor = Color.FromArgb(0, 204, 0)
                        Label7.Text = "p"
                    Else
                        Label7.Text = "q"
                    End If
                Case 9
                    If cmflow = 1.79E+308 Then
                        Exit Function
                    End If
                    Label6.Text = "CMF" & vbCrLf & "Trend"
                    Label5.Text = cmflow
                    If cmflow > 0 Then
                        Label5.ForeColor = Color.FromArgb(0, 204, 0)
                    End If
                    If cmflow > cmflow1 Then
                        Label7.ForeColor = Color.FromArgb(0, 204, 0)
                        Label7.Text = "p"
                    Else
                        Label7.Text = "q"
                    End If

            End Select
        Catch
        End Try

    End Function

    ''' <summary>
    ''' Lays out the controls for the state without crosshairs, using the narrower 52 and 105 pixel
    ''' offsets from the chart's right edge. Nothing happens while tabletop is 1.
    ''' </summary>
    Private Sub XyChartNETCtl_CrossHairsNotSelected()
        Try

            If tabletop = 1 Then
                Exit Sub
            End If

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
                    ' The top is a percentage of chart height plus a correction: height 400 with
                    ' location 70 gives 280 + 10 + (50 - 70) = 270. With intra 0 and heloc of 0 or
                    ' less the top stays unchanged.
                    .Top = ((XyChartNETCtl.Height * (hiloc / 100)) + (10 + (50 - hiloc)))
                ElseIf heloc > 0 Then
                    .Top = ((XyChartNETCtl.Height * (heloc / 100)) + (10 + (50 - heloc)))
                End If
                .Left = XyChartNETCtl.Left + 40
                .Width = XyChartNETCtl.Width - 149
                .Height = 10
            End With

            ' Here the group box moves before the labels refresh, and it moves on every path.
            GroupBox1.Left = XyChartNETCtl.Left + XyChartNETCtl.Width - 105
            LinkLabel1.Left = XyChartNETCtl.Left + XyChartNETCtl.Width - 105
            LinkLabel2.Left = XyChartNETCtl.Left + XyChartNETCtl.Width - 105
            LinkLabel3.Left = XyChartNETCtl.Left + XyChartNETCtl.Width - 105
            LinkLabel4.Left = XyChartNETCtl.Left + XyChartNETCtl.Width - 105

            ' The summary refreshes only while the first context menu item is enabled. Daily data
            ' with fewer than 100 bars and intra 2 use intradaylabel; other daily data and intra 1
            ' use chartlabel(1), which keeps the group box contents.
            If ContextMenuStrip1.Items(0).Enabled = True And intra = 0 Then
                If ichart.countlist(0) < 100 Then
                    intradaylabel()
                Else
                    chartlabel(1)
                End If
            ElseIf ContextMenuStrip1.Items(0).Enabled = True And intra = 1 Then
                chartlabel(1)
            ElseIf ContextMenuStrip1.Items(0).Enabled = True And intra = 2 Then
                intradaylabel()
            End If
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Mirror of the layout above for the crosshair state, with offsets of 60 and 140 pixels and a
    ''' scroll bar 35 pixels narrower.
    ''' </summary>
    Private Sub XyChartNETCtl_CrossHairsSelected() Handles XyChartNETCtl.CrossHairsSelected
        Try

            If tabletop = 1 Then
                Exit Sub
            End If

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
                    .Top = ((XyChartNETCtl.Height * (hiloc / 100)) + (10 + (50 - hiloc)))
                ElseIf heloc > 0 Then
                    .Top = ((XyChartNETCtl.Height * (heloc / 100)) + (10 + (50 - heloc)))
                End If
                .Left = XyChartNETCtl.Left + 40
                .Width = XyChartNETCtl.Width - 184
                .Height = 10
            End With

            LinkLabel1.Left = XyChartNETCtl.Left + XyChartNETCtl.Width - 140
            LinkLabel2.Left = XyChartNETCtl.Left + XyChartNETCtl.Width - 140
            LinkLabel3.Left = XyChartNETCtl.Left + XyChartNETCtl.Width - 140
            LinkLabel4.Left = XyChartNETCtl.Left + XyChartNETCtl.Width - 140

            ' The early exit on the intradaylabel path skips the group box move at the end of this
            ' handler.
            If ContextMenuStrip1.Items(0).Enabled = True And intra = 0 Then
                If ichart.countlist(0) < 100 Then
                    intradaylabel()
                    Exit Sub
                Else
                    chartlabel(1)
                End If
            ElseIf ContextMenuStrip1.Items(0).Enabled = True And intra = 1 Then
                chartlabel(1)
            ElseIf ContextMenuStrip1.Items(0).Enabled = True And intra = 2 Then
                intradaylabel()
            End If

            ' The group box moves after the labels refresh, unlike in the handler for the state
            ' without crosshairs.
            GroupBox1.Left = XyChartNETCtl.Left + XyChartNETCtl.Width - 140
        Catch
        End Try
    End Sub

End Class
