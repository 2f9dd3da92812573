' Fills the quote panel beside the chart with the last bar's date, prices, change and exchange,
' plus a trend reading for the one indicator that nplot selects. chartlabel treats the last entry
' of ichart's bar lists as the current bar. In intraday mode (intra = 1) it rebuilds open, high,
' low and previous from the closes of the latest session; in daily mode it reads them straight
' from ichart. It then reads current and prior values from the indicator modules, trims the
' strings to fit, colours them and writes them into Label1, Label2, Label4, Label5, Label6 and
' Label7. An exception or an early GoTo ends the method with some labels still blank.
Imports System.Drawing.Drawing2D
Imports System.Text.RegularExpressions
Imports System.Data.SqlClient
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices.ComTypes
Imports System.Runtime.Serialization.Formatters.Binary
Imports MetaLib
Imports System.Data.OleDb
Imports System.Security.Permissions
Imports System.Drawing.Printing
Imports System.Drawing
Imports System.Xml.XPath

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Compared with the newest intraday bar's date to choose which end-of-day close in eodtointra
    ''' the intraday change is measured from.
    ''' </summary>
    Dim lastdate As DateTime
    Dim exchange As String
    ''' <summary>
    ''' Quote values are held as text so they can be cut to a fixed width before being joined into
    ''' label text.
    ''' </summary>
    Dim labpchn As String
    Dim labexchn As String
    ''' <summary>
    ''' Holds the last bar index as a String; VB converts it back to a number when it is used as a
    ''' list index or in lcount - 1.
    ''' </summary>
    Dim lcount As String
    Dim lablast As String
    Dim labopen As String
    Dim labhigh As String
    Dim lablow As String
    Dim labpre As String
    Dim labchn As String
    ''' <summary>
    ''' Plain fields hold the last bar's value; the 1-suffixed fields hold the bar before it; macsig
    ''' and slowstoc hold the signal and slow lines for the last bar.
    ''' </summary>
    Dim franklin As Double
    Dim franklin1 As Double
    Dim fastoc As Double
    Dim slowstoc As Double
    Dim rsindex As Double
    Dim rsindex1 As Double
    Dim aroos As Double
    Dim aroos1 As Double
    Dim macdata As Double
    Dim macsig As Double
    Dim mfindex As Double
    Dim mfindex1 As Double
    Dim prate As Double
    Dim prate1 As Double
    Dim cmflow As Double
    Dim cmflow1 As Double
    ''' <summary>
    ''' Font last assigned to Label7, kept so it can be disposed once a different font replaces it.
    ''' </summary>
    Dim label7Font As Font

    ''' <summary>
    ''' With entry = 0 the call also hides GroupBox1, clears Label15 to Label17 and repositions the
    ''' box; other values refresh only the quote and trend labels.
    ''' </summary>
    Function chartlabel(Optional entry As Integer = 0)

        Dim firstplace As Integer = 0
        Dim secondplace As Integer = 0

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

            ' Clearing first means an early exit leaves a blank panel rather than values from the
            ' previous symbol.
            Label1.Text = ""
            Label2.Text = ""
            Label4.Text = ""
            Label5.Text = ""
            Label6.Text = ""
            Label7.Text = ""
            If (entry = 0) Then
                GroupBox1.Visible = False

                Label15.Text = ""
                Label16.Text = ""
                Label17.Text = ""

                ' GroupBox1 sits 120 pixels in from the chart's right edge in daily mode and 110
                ' pixels in intraday mode.
                If intra = 0 Then
                    GroupBox1.Left = XyChartNETCtl.Left + XyChartNETCtl.Width - 120
                End If
                If intra = 1 Then
                    GroupBox1.Left = XyChartNETCtl.Left + XyChartNETCtl.Width - 110
                End If
            End If

            ' For lists of 250 bars, lcount becomes "249".
            lcount = ichart.countlist(0) - 1

            If intra = 1 Then
                GroupBox1.Text = "Intraday Call"
                Dim newestdate As Date = ichart.datelst(ichart.countlist(0) - 1)
                Dim newestdateOAD = newestdate.ToOADate
                Dim intraval As Object
                Dim sessioncloses As ArrayList
                intraval = ichart.countlist(0) - 1
                sessioncloses = New ArrayList
                ' Walks back from the last bar while the date is not older than the newest date
                ' and each bar's time is later than the bar before it. It stops at the first time
                ' that does not increase, so only the latest session's closes are collected. Index
                ' 0 is never added.
                Do While intraval > 0
                    Dim currdate As Date = ichart.datelst(intraval)
                    Dim currtime As Object
                    currtime = ichart.timelst(intraval)
                    If currdate.ToOADate >= newestdateOAD And currtime > ichart.timelst(intraval - 1) Then
                        sessioncloses.Add(ichart.closelst(intraval))
                        intraval = intraval - 1
                    Else
                        intraval = intraval + 1
                        Exit Do
                    End If
                Loop
                ' Closes were gathered newest first; reversing puts them in time order, so the
                ' last element is the latest trade and the first is the session open.
                sessioncloses.Reverse()
                lablast = sessioncloses(sessioncloses.Count - 1)
                labopen = sessioncloses(0)
                ' Previous is the close one bar before the last. With fewer than two collected
                ' closes this index throws and the outer Catch ends the method.
                labpre = sessioncloses(sessioncloses.Count - 2)
                ' Sorting ascending puts the session low first and the high last. It must come
                ' after the positional reads above.
                sessioncloses.Sort()
                lablow = sessioncloses(0)
                labhigh = sessioncloses(sessioncloses.Count - 1)
                Try
                    ' If the newest bar is on lastdate, the change is measured from eodtointra(0);
                    ' otherwise from eodtointra(1). Example: last 105 and base 100 give labchn 5
                    ' and labpchn 5, shown as "5%".
                    If newestdateOAD = lastdate.ToOADate Then
                        labchn = Math.Round(lablast - eodtointra(0), 2)
                        labpchn = (Math.Round((labchn / eodtointra(0)) * 100, 2))
                    Else
                        labchn = Math.Round(lablast - eodtointra(1), 2)
                        labpchn = (Math.Round((labchn / eodtointra(1)) * 100, 2))
                    End If
                Catch ex As Exception
                    labchn = 0
                    labpchn = 0
                End Try
                labpchn = labpchn & "%"

                ' The regex fallback below runs only when ichart supplies no exchange name.
                labexchn = ichart.exchange()
                If labexchn = "" Then
                    Dim regex1 As Regex = New Regex("\.NS")
                    Dim regex2 As Regex = New Regex("\.BO")
                    Dim regex3 As Regex = New Regex("NSEI")
                    Dim regex4 As Regex = New Regex("BSESN")
                    ' In these patterns the dot is a literal dot. The search starts at index
                    ' 1, so the first character of the symbol is never tested. NSE is checked
                    ' first, so a symbol matching both NSE and BSE patterns shows NSE.
                    Dim match1 As Match = regex1.Match(currentsymbol, 1)
                    Dim match2 As Match = regex2.Match(currentsymbol, 1)
                    Dim match3 As Match = regex3.Match(currentsymbol, 1)
                    Dim match4 As Match = regex4.Match(currentsymbol, 1)
                    If match1.Success Or match3.Success Then
                        labexchn = "NSE"
                    ElseIf match2.Success Or match4.Success Then
                        labexchn = "BSE"
                    Else
                        labexchn = "N/A"
                    End If
                End If
            Else
                GroupBox1.Text = "Stort Term Call"
                ' The daily path takes the last bar's fields directly from ichart's lists.
                lablast = ichart.closelst(lcount)
                ' An empty last close means there is nothing to show, so the method jumps to the
                ' end with the labels blank.
                If lablast = "" Then
                    GoTo addimages
                End If
                labopen = ichart.openlst(lcount)
                labhigh = ichart.highlst(lcount)
                lablow = ichart.lowlst(lcount)
                labpre = ichart.previousopen
                ' With no previous value, the zero placeholders are later turned into "N/A". The
                ' exchange comes from the symbol suffix, as in the intraday path.
                If labpre = "" Then
                    labpre = "0.0"
                    labchn = "0.0"
                    labpchn = "0.0%"
                    Dim regex1 As Regex = New Regex("\.NS")
                    Dim regex2 As Regex = New Regex("\.BO")
                    Dim regex3 As Regex = New Regex("NSEI")
                    Dim regex4 As Regex = New Regex("BSESN")
                    Dim match1 As Match = regex1.Match(currentsymbol, 1)
                    Dim match2 As Match = regex2.Match(currentsymbol, 1)
                    Dim match3 As Match = regex3.Match(currentsymbol, 1)
                    Dim match4 As Match = regex4.Match(currentsymbol, 1)
                    If match1.Success Or match3.Success Then
                        labexchn = "NSE"
                    ElseIf match2.Success Or match4.Success Then
                        labexchn = "BSE"
                    Else
                        labexchn = "N/A"
                    End If
                Else
                    labchn = ichart.dayschange
                    labpchn = ichart.percentchange
                    labexchn = ichart.exchange()
                End If

            End If

            ' Each indicator is read at the last bar and, where a trend needs it, at the bar
            ' before.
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

            ' Six or more digits before the decimal point will not fit the panel, so the method
            ' stops. IndexOf returns -1 when there is no dot, which passes this check.
            firstplace = lablast.IndexOf(".")
            If firstplace >= 6 Then
                GoTo addimages
            End If
            secondplace = labchn.IndexOf(".")
            firstplace = firstplace + 2
            secondplace = secondplace + 2
            ' Prices are cut to seven characters: "1234.5678" becomes "1234.56" and "98.123456"
            ' becomes "98.1234".
            If lablast.Length > 6 Then
                lablast = lablast.Substring(0, 7)
            End If
            If labopen.Length > 6 Then
                labopen = labopen.Substring(0, 7)
            End If
            If labhigh.Length > 6 Then
                labhigh = labhigh.Substring(0, 7)
            End If
            If lablow.Length > 6 Then
                lablow = lablow.Substring(0, 7)
            End If
            If labpre.Length > 6 Then
                labpre = labpre.Substring(0, 7)
            End If
            ' A change with three or more leading characters before the dot keeps one decimal
            ' digit: "123.456" has its dot at 3, secondplace is 5, and the result is "123.4".
            If labchn.IndexOf(".") >= 3 Then
                labchn = labchn.Remove(secondplace, labchn.Length - secondplace)
            End If

            ' Longer exchange names are shown as four proper-case letters, so "NASDAQ" becomes
            ' "Nasd". "NSE", "BSE" and "N/A" pass through unchanged.
            If labexchn.Length > 4 Then
                labexchn = StrConv(labexchn, vbProperCase)
                labexchn = labexchn.Remove(4, labexchn.Length - 4)
            End If

            ' Values are rounded to two decimals so the Label5 text stays short.
            franklin = Math.Round(franklin, 2)
            franklin1 = Math.Round(franklin1, 2)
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

            ' The colour comes from the numeric sign of the percentage once "%" is stripped: red
            ' below zero, green above it, black at zero. It must run before the "N/A" substitution
            ' below, which could not be compared as a number.
            If (labpchn.Replace("%", "")) < 0 Then
                Label4.ForeColor = Color.Red
            ElseIf (labpchn.Replace("%", "")) > 0 Then
                Label4.ForeColor = Color.FromArgb(0, 204, 0)
            ElseIf (labpchn.Replace("%", "")) = 0 Then
                Label4.ForeColor = Color.Black
            End If

            ' "0.0" marks a missing previous value, so previous, change and percentage all show
            ' "N/A".
            If labpre = "0.0" Then
                labpre = "N/A"
                labchn = "N/A"
                labpchn = "N/A"
            End If

            ' The date is shown as day and short month, for example "5 Mar", built from a fixed
            ' English month table.
            Dim lastbardate As Date = ichart.datelst(lcount)
            Dim monarray() As String = {"Jan", "Feb", "Mar", "Apr", "May", "Jun", "Jul", "Aug", "Sep", "Oct", "Nov", "Dec"}
            Dim lastdatetext As String = lastbardate.Day & " " & monarray(lastbardate.Month - 1)
            ' Label1 holds the captions. Label2 fills the first six rows beside them, and Label4
            ' supplies the change and % change rows.
            Label1.Text = "Last date" & vbNewLine & "Last trade" & vbNewLine & "Day open" & vbNewLine & "Day high" _
            & vbNewLine & "Day low" & vbNewLine & "Previous" & vbNewLine & "Change" & vbNewLine & "% change" & vbNewLine + " "

            Label2.Text = lastdatetext & vbNewLine & lablast & vbNewLine & labopen _
            & vbNewLine & labhigh & vbNewLine & lablow _
            & vbNewLine & labpre


            Label4.Text = labchn & vbNewLine & labpchn & vbNewLine + " "

            ' Wingdings 3 is the fallback symbol font for the trend glyph in Label7.
            Dim f As New Font("Wingdings 3", 11, FontStyle.Regular)
            Dim f1 As New Font("Arial", 8, FontStyle.Bold)
            f1.Dispose()


            ' When ichart.havewings is 0, the first private font family is tried and f is used if
            ' that fails; otherwise f is used directly.
            If ichart.havewings = 0 Then
                Try
                    Label7.Font = New Font(_privateFonts.Families(0), 11, FontStyle.Regular)
                Catch ex As Exception
                    Label7.Font = f
                End Try
            Else
                Label7.Font = f
            End If
            ' If f was not assigned to Label7, it is disposed at once.
            If Label7.Font IsNot f Then
                f.Dispose()
            End If
            ' The font from the previous call is disposed unless it is the one Label7 still uses.
            ' This keeps a single owned font alive across repeated calls.
            If label7Font IsNot Nothing AndAlso label7Font IsNot Label7.Font Then
                label7Font.Dispose()
            End If
            label7Font = Label7.Font

            ' Red is the default for the value and the glyph; each case below switches them to
            ' green on its rising condition.
            Label7.ForeColor = Color.Red
            Label5.ForeColor = Color.Red
            Label5.Text = ""
            Label6.Text = ""
            Label7.Text = ""

            ' nplot chooses the indicator: 2 Franklin, 3 Stochastic, 4 RSI, 5 Aroon, 6 MACD, 7
            ' MFI, 8 PROC, 9 CMF. Any other value leaves Label5 to Label7 empty.
            Select Case nplot

                Case 2

                    ' A reading equal to 1.79E+308 is treated as unavailable and ends the method
                    ' with the trend labels blank; each case applies the same check.
                    If franklin = 1.79E+308 Then
                        GoTo addimages
                    End If
                    Label6.Text = "Franklin" & vbNewLine & "Trend"
                    If franklin >= 0 Then
                        Label5.ForeColor = Color.FromArgb(0, 204, 0)
                    End If
                    Label5.Text = franklin
                    ' Chr(112) is shown in green when the value rose against the prior bar, and
                    ' Chr(113) in red otherwise; the later cases follow the same convention.
                    If franklin > franklin1 Then
                        Label7.ForeColor = Color.FromArgb(0, 204, 0)
                        Label7.Text = Chr(112)
                    Else
                        Label7.Text = Chr(113)
                    End If
                Case 3

                    If fastoc = 1.79E+308 Then
                        GoTo addimages
                    End If
                    Label6.Text = "Stochastic" & vbNewLine & "Trend"
                    ' The value turns green at 30 or above, while the glyph follows the fast line
                    ' against the slow line.
                    If fastoc >= 30 Then
                        Label5.ForeColor = Color.FromArgb(0, 204, 0)
                    End If
                    Label5.Text = fastoc
                    If (fastoc > slowstoc) Then ' it is to be stockuptrend witnessed
                        Label7.ForeColor = Color.FromArgb(0, 204, 0)
                        Label7.Text = Chr(112)
                    Else
                        Label7.Text = Chr(113)
                    End If
                Case 4

                    If rsindex = 1.79E+308 Then
                        GoTo addimages
                    End If
                    Label6.Text = "RSI" & vbNewLine & "Trend"
                    Label5.Text = rsindex
                    ' At 60 or above RSI counts as rising. Between 40 and 60 it depends on
                    ' direction: 55 after 52 is green and up, 52 after 55 is red and down. At 40
                    ' or below it is always down.
                    If rsindex >= 60 Then
                        Label5.ForeColor = Color.FromArgb(0, 204, 0)
                        Label7.ForeColor = Color.FromArgb(0, 204, 0)
                        Label7.Text = Chr(112)
                    ElseIf (rsindex > 40 And rsindex < 60) Then
                        If rsindex >= rsindex1 Then
                            Label5.ForeColor = Color.FromArgb(0, 204, 0)
                            Label7.ForeColor = Color.FromArgb(0, 204, 0)
                            Label7.Text = Chr(112)
                        Else
                            Label7.Text = Chr(113)

                        End If

                    ElseIf (rsindex <= 40) Then
                        Label7.Text = Chr(113)
                    End If
                Case 5

                    If aroos = 1.79E+308 Then
                        GoTo addimages
                    End If
                    Label6.Text = "Aroon" & vbNewLine & "Trend"
                    Label5.Text = aroos
                    ' The value turns green at zero or above; the glyph is up when the oscillator
                    ' did not fall from the prior bar, so ties count as rising.
                    If aroos >= 0 Then
                        Label5.ForeColor = Color.FromArgb(0, 204, 0)
                    End If
                    If aroos >= aroos1 Then ' it is to be stockuptrend witnessed
                        Label7.ForeColor = Color.FromArgb(0, 204, 0)
                        Label7.Text = Chr(112)
                    Else
                        Label7.Text = Chr(113)
                    End If
                Case 6

                    If macdata = 1.79E+308 Then
                        GoTo addimages
                    End If
                    Label6.Text = "MACD" & vbNewLine & "Trend"
                    Label5.Text = macdata
                    ' The value turns green above zero; the glyph is up only when the MACD line is
                    ' strictly above its signal line.
                    If macdata > 0 Then
                        Label5.ForeColor = Color.FromArgb(0, 204, 0)
                    End If
                    If macdata > macsig Then ' it is to be stockuptrend witnessed
                        Label7.ForeColor = Color.FromArgb(0, 204, 0)
                        Label7.Text = Chr(112)
                    Else
                        Label7.Text = Chr(113)
                    End If
                Case 7

                    If mfindex = 1.79E+308 Then
                        GoTo addimages
                    End If
                    Label6.Text = "MFI" & vbNewLine & "Trend"
                    Label5.Text = mfindex
                    ' MFI bands mirror the RSI case but at 80 and 50: at 80 or above it is up,
                    ' between 50 and 80 it follows direction against the prior bar, and at 50 or
                    ' below it is down.
                    If mfindex >= 80 Then
                        Label5.ForeColor = Color.FromArgb(0, 204, 0)
                        Label7.ForeColor = Color.FromArgb(0, 204, 0)
                        Label7.Text = Chr(112)
                    ElseIf mfindex > 50 And mfindex < 80 Then
                        If mfindex >= mfindex1 Then
                            Label5.ForeColor = Color.FromArgb(0, 204, 0)
                            Label7.ForeColor = Color.FromArgb(0, 204, 0)
                            Label7.Text = Chr(112)
                        Else
                            Label7.Text = Chr(113)

                        End If

                    ElseIf mfindex <= 50 Then
                        Label7.Text = Chr(113)
                    End If
                Case 8

                    If prate = 1.79E+308 Then
                        GoTo addimages
                    End If
                    Label6.Text = "PROC" & vbNewLine & "Trend"
                    Label5.Text = prate
                    ' The value turns green above zero; the glyph is up only when the rate exceeds
                    ' the prior bar's rate.
                    If prate > 0 Then
                        Label5.ForeColor = Color.FromArgb(0, 204, 0)
                    End If
                    If prate > prate1 Then ' it is to be stockuptrend witnessed
                        Label7.ForeColor = Color.FromArgb(0, 204, 0)
                        Label7.Text = Chr(112)
                    Else
                        Label7.Text = Chr(113)
                    End If
                Case 9

                    If cmflow = 1.79E+308 Then
                        GoTo addimages
                    End If
                    Label6.Text = "CMF" & vbNewLine & "Trend"
                    Label5.Text = cmflow
                    ' The value turns green above zero; the glyph is up only when money flow
                    ' exceeds the prior bar's value.
                    If cmflow > 0 Then
                        Label5.ForeColor = Color.FromArgb(0, 204, 0)
                    End If
                    If cmflow > cmflow1 Then ' it is to be stockuptrend witnessed
                        Label7.ForeColor = Color.FromArgb(0, 204, 0)
                        Label7.Text = Chr(112)
                    Else
                        Label7.Text = Chr(113)
                    End If
            End Select
        Catch ex As Exception

        End Try

' Common exit for every GoTo above; labels not yet written keep the text they were cleared to at
' the start.
addimages:
    End Function
End Class
