' Rebuilds the buy-list table when the toolbar button is clicked. It reads the entries for the
' current data source from buylist.xml, fetches the latest prices for each symbol, and fills
' DataGridView1 with one row per entry plus blank padding rows. It then colors the rows and trims
' the numeric cells. When database(numbase) is "YAHOO", quotes come from ichart for each XML node.
' Otherwise each symbol goes to intraday, reading from realdir or eoddir, whichever holds the
' newer last record. The handler shares form fields such as the timers, tabletop/charttop,
' filename and buylist/buyname, and any exception ends in a message box.
#Region "Imports"

Imports System.IO
Imports System.Xml
Imports Microsoft.VisualBasic
Imports System.ComponentModel
Imports System.Security.Permissions
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography

#End Region

Partial Public Class Form13
    Inherits System.Windows.Forms.Form

#Region " Windows automatic generate "

    ''' <summary>
    ''' The four lists filled below are index-aligned: entry k of each comes from the same XML node,
    ''' in document order.
    ''' </summary>
    Private Sub ToolStripButton43_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton43.Click
        Dim gridrows As New List(Of Stringvalue6)
        Dim symLst As New ArrayList()
        Dim namLst As New ArrayList()
        Dim buyDateLst As New ArrayList()
        Dim priceLst As New ArrayList()
        Try
            ' Nothing changes while BackgroundWorker3 is still running; the click is simply
            ' ignored.
            If BackgroundWorker3.IsBusy = True Then
                Exit Sub
            End If
            WebBrowser1.Stop()
            ' When the news flag is 1, it is reset, the browser page is emptied and
            ' SplitContainer1 is moved behind the other controls.
            If news = 1 Then
                news = 0
                WebBrowser1.DocumentText = "<html></html>"
                SplitContainer1.SendToBack()
            End If
            demo = 0
            fundamental = 0
            ' Timers 2, 3, 4, 5, 7 and 8 are stopped here. Timer3 is switched back on later only
            ' when live data was actually used.
            Timer2.Enabled = False
            Timer3.Enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False
            Timer7.Enabled = False
            Timer8.Enabled = False
            ' The relative path resolves against the process working directory. The same
            ' _xmlDocument is reloaded again inside each branch.
            _xmlDocument.Load("buylist.xml")
            selchart = 3
            Call tabControl(3, 1, 0)
            WebBrowser3.DocumentText = tabletab(WebBrowser3.Width - 35, WebBrowser3.Height - 75)
            WebBrowser3.BringToFront()
            ' Only elements whose tag equals database(numbase) are read. Each needs symbol, name,
            ' date and price children; if one is missing, the indexer yields Nothing and the outer
            ' Catch shows the message box.
            Dim xmllist As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
            For Each t2 As XmlNode In xmllist
                symLst.Add(t2("symbol").InnerText)
                namLst.Add(t2("name").InnerText)
                buyDateLst.Add(t2("date").InnerText)
                priceLst.Add(t2("price").InnerText)
            Next
            ' An empty list still shows a grid of blank rows. At a screen height of 1080,
            ' Int(1080/22) is 49, and the loop from 0 to 49 adds 50 rows.
            If symLst.Count = 0 Then
                Panel13.BringToFront()
                DataGridView1.BringToFront()
                ToolStripProgressBar2.Value = 0
                ToolStripProgressBar2.Visible = False
                DataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                For i = 0 To Int(Screen.PrimaryScreen.Bounds.Height / 22) Step +1
                    gridrows.Add(New Stringvalue6(" ", " ", " ", " ", " ", " ", " ", " ", " ", " ", ""))
                Next
                DataGridView1.DataSource = gridrows
                filename = "buylist.xml"
                DataGridView1.CurrentCell.Selected = False
                Call clearselect()
                tabletop = 1
                charttop = 0
                DataGridView1.Enabled = True
                Exit Sub
            End If
            If ToolStripProgressBar1.Visible Then
                ' The status label takes half of the width not used by ProgressBar1, plus 50
                ' pixels.
                ToolStripStatusLabel1.Width = (Me.ClientRectangle.Width - ToolStripProgressBar1.Width) / 2 + 50
            Else
                ToolStripStatusLabel1.Width = Me.ClientRectangle.Width / 2 + 150
            End If
            ToolStripStatusLabel2.Text = ""
            ToolStripProgressBar2.Minimum = 0
            ToolStripProgressBar2.Maximum = 100
            ToolStripProgressBar2.Value = 5
            ToolStripProgressBar2.Visible = True
            Dim n As Integer = 0
            If database(numbase) = "YAHOO" Then
                _xmlDocument.Load("buylist.xml")
                Dim xmllst As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
                For Each t As XmlNode In xmllst
                    ' symLst was built from the same tag list, so the count matches the nodes. For
                    ' example, with 3 of 4 nodes done the value is 3/4*100 = 75.
                    ToolStripProgressBar2.Value = n / symLst.Count * 100
                    Dim Symbol = t("symbol").InnerText
                    Dim Name = t("name").InnerText
                    Dim str = t("date").InnerText
                    ' The date text is taken as month/day/year and reordered to year-month-day for
                    ' CDate. With fewer than three parts, or an invalid date, today's date is used
                    ' instead.
                    Dim date1 = str.Split(CChar("/"))
                    Dim ndate As Date
                    Try
                        ndate = (CDate(date1(2) & "-" & date1(0) & "-" & date1(1)))
                    Catch ex As Exception
                        ndate = CDate(Date.Today.Year & "-" & Date.Today.Month & "-" & Date.Today.Day)
                    End Try
                    Dim pprice = t("price").InnerText
                    Dim quotestatus
                    ' The Onemonth request is used only when yahooresponse is True and there are
                    ' fewer than 6 symbols. Otherwise YahooPartner is called with "5d" and "1d".
                    If ichart.yahooresponse = True And symLst.Count < 6 Then
                        quotestatus = ichart.Onemonth(Symbol)
                    Else
                        quotestatus = ichart.YahooPartner(Symbol, "5d", "1d")
                    End If
                    ' A status of 200 is treated as success. The index ii points at the last entry
                    ' of ichart's returned lists.
                    If quotestatus = 200 Then
                        Dim ii = ichart.countlist(0) - 1
                        Dim date2 As Date = ichart.datelst(ii)
                        Dim time1 As Date
                        Try
                            time1 = ichart.timelst(ii)
                        Catch ex As Exception
                            time1 = date2
                        End Try
                        Dim days
                        Try
                            ' Counts held days inclusively: a last bar on the purchase day gives
                            ' 1, and the next day gives 2.
                            days = date2.ToOADate - ndate.ToOADate + 1
                        Catch ex As Exception
                            days = 1
                        End Try
                        Dim last = ichart.closelst(ii)
                        Dim open = ichart.previousopen()
                        ' An "N/A" open is turned into Nothing so that the check below restores
                        ' "N/A" and also forces the day percent to "N/A".
                        If Equals(open, "N/A") Then
                            open = Nothing
                        End If
                        Dim high = ichart.highlst(ii)
                        Dim low = ichart.lowlst(ii)
                        Dim percent = ichart.percentchange()
                        If open Is Nothing Then
                            open = "N/A"
                            percent = "N/A"
                        End If
                        Dim pricechange
                        Try
                            ' The result is rounded to three decimals before scaling, which leaves
                            ' one decimal of percent. For example, last 11 and price 10 give 0.1,
                            ' so the cell shows 10%. A failed conversion gives "0".
                            pricechange = Math.Round((last - pprice) / pprice, 3) * 100
                        Catch ex As Exception
                            pricechange = "0"
                        End Try
                        gridrows.Add(New Stringvalue6(Symbol, Name, t("date").InnerText, pprice, days, time1, last, high, low, percent, pricechange & "%"))
                    Else
                        ' When the fetch fails, the symbol keeps its row with N/A values and both
                        ' percentages set to 0%.
                        gridrows.Add(New Stringvalue6(Symbol, Name, t("date").InnerText, pprice, "N/A", "N/A", "N/A", "N/A", "N/A", "0%", "0%"))
                    End If
                    n += 1
                Next
                ichart.clear()
                If ichart.yahooresponse = True Then
                    Timer3.Enabled = True
                End If
            Else
                ' These variables live outside the symbol loop. The inner loop sets name, date0,
                ' buyingdate and price only on a match, so with duplicate symbols the last
                ' matching node supplies them for every duplicate row.
                Dim loadstatus As Integer = 0
                Dim days
                Dim time1
                Dim last
                Dim high
                Dim low
                Dim percent
                Dim change
                Dim name
                Dim date0
                Dim price
                Dim buyingdate As Date
                _xmlDocument.Load("buylist.xml")
                Dim xmllst As XmlNodeList = _xmlDocument.GetElementsByTagName(database(numbase))
                For Each a In symLst
                    For Each t2 As XmlNode In xmllst
                        If Equals(a, t2("symbol").InnerText) Then
                            name = t2("name").InnerText
                            date0 = t2("date").InnerText
                            Dim str = t2("date").InnerText
                            Dim date1 = str.Split(CChar("/"))
                            Try
                                buyingdate = (CDate(date1(2) & "-" & date1(0) & "-" & date1(1)))
                            Catch ex As Exception
                                buyingdate = CDate(Date.Today.Year & "-" & Date.Today.Month & "-" & Date.Today.Day)
                            End Try
                            price = t2("price").InnerText
                        End If
                    Next
                    ' Source choice for each symbol: if realdir is empty, or the symbol is absent
                    ' there, end-of-day data is loaded from eoddir. If the symbol is absent from
                    ' eoddir, realdir is used. Otherwise realdir is used only when its last record
                    ' date is on or after eoddir's.
                    If realdir <> "" Then
                        _metaLib.OpenDirectory(realdir, FileAccess.Read)
                        If _metaLib.OpenSecuritySymbol(a) = False Then
                            _metaLib.CloseDirectory()
                            loadstatus = intraday.getEOD(a, eoddir)
                        Else
                            Dim mlastdate As Date
                            Try
                                _metaLib.SeekForLastRecord()
                                Dim reclast = _metaLib.ReadPriceRecord()
                                Dim d = reclast.Date.MLDate
                                ' The yyyyMMdd text is split into year, month and day and joined
                                ' with hyphens, then converted implicitly to a Date.
                                Dim lastParts() = {d.Substring(0, 4), d.Substring(4, 2), d.Substring(6, 2)}
                                mlastdate = Join(lastParts, "-")
                            Catch
                                _metaLib.CloseDirectory()
                                Throw
                            End Try
                            _metaLib.CloseDirectory()
                            _metaLib.OpenDirectory(eoddir, FileAccess.Read)
                            If _metaLib.OpenSecuritySymbol(a) = False Then
                                _metaLib.CloseDirectory()
                                loadstatus = intraday.getdata(a, realdir)
                                ' Timer3 is enabled whenever realdir data is loaded.
                                Timer3.Enabled = True
                            Else
                                _metaLib.SeekForLastRecord()
                                Dim rec = _metaLib.ReadPriceRecord()
                                Dim eodmldate = rec.Date.MLDate
                                Dim eodparts() = {eodmldate.Substring(0, 4), eodmldate.Substring(4, 2), eodmldate.Substring(6, 2)}
                                Dim eoddate As Date = Join(eodparts, "-")
                                _metaLib.CloseDirectory()
                                If mlastdate.ToOADate >= eoddate.ToOADate Then
                                    loadstatus = intraday.getdata(a, realdir)
                                    Timer3.Enabled = True
                                Else
                                    loadstatus = intraday.getEOD(a, eoddir)
                                End If
                            End If
                        End If
                    Else
                        loadstatus = intraday.getEOD(a, eoddir)
                    End If
                    If loadstatus = 200 Then
                        Dim ldate As Date = intraday.lastdate()
                        Dim ltime = intraday.lasttime
                        ' Held days are counted inclusively from the purchase date, the same way
                        ' as in the YAHOO branch.
                        days = ldate.ToOADate - buyingdate.ToOADate + 1
                        ' The date and time texts are concatenated into one value and then passed
                        ' through ToUniversalTime and ToLocalTime.
                        time1 = (CDate(ldate & ltime)).ToUniversalTime.ToLocalTime
                        last = intraday.lasttrade()
                        high = intraday.high()
                        low = intraday.low()
                        change = Math.Round(intraday.dayschange(), 2)
                        ' Unlike the YAHOO branch, this keeps two decimals and puts the day change
                        ' in column 9. For example, last 11.5 and price 10 give 15.
                        percent = Math.Round(((last - price) / price) * 100, 2)
                    Else
                        ' When loading fails, the row shows the purchase price as the last price
                        ' and zeros elsewhere.
                        time1 = date0
                        days = "1"
                        last = price
                        high = "0.0"
                        low = "0.0"
                        change = "0.0"
                        percent = "0.0"
                    End If
                    n += 1
                    gridrows.Add(New Stringvalue6(a, name, date0, price, days, time1, last, high, low, change, percent & "%"))
                    ' The bar jumps straight from 5 to 50 once more than half the symbols are
                    ' processed; there are no finer steps.
                    If n > symLst.Count / 2 Then
                        ToolStripProgressBar2.Value = 50
                    End If
                Next
                ichart.clear()
            End If
            DataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            Dim nn
            ' Padding fills the rest of the screen at 22 pixels per row. With height 1080 and n =
            ' 10, Int(860/22) is 39, so 40 rows are added. If the data rows already exceed the
            ' height, 16 blank rows are added.
            If n * 22 <= Screen.PrimaryScreen.Bounds.Height Then
                nn = Int((Screen.PrimaryScreen.Bounds.Height - n * 22) / 22)
            Else
                nn = 15
            End If
            For i = 0 To nn Step +1
                gridrows.Add(New Stringvalue6(" ", " ", " ", " ", " ", " ", " ", " ", " ", " ", ""))
            Next
            DataGridView1.DataSource = gridrows
            ' All eleven bound columns are read-only.
            DataGridView1.Columns(0).ReadOnly = True
            DataGridView1.Columns(1).ReadOnly = True
            DataGridView1.Columns(2).ReadOnly = True
            DataGridView1.Columns(3).ReadOnly = True
            DataGridView1.Columns(4).ReadOnly = True
            DataGridView1.Columns(5).ReadOnly = True
            DataGridView1.Columns(6).ReadOnly = True
            DataGridView1.Columns(7).ReadOnly = True
            DataGridView1.Columns(8).ReadOnly = True
            DataGridView1.Columns(9).ReadOnly = True
            DataGridView1.Columns(10).ReadOnly = True
            DataGridView1.Columns(7).DisplayIndex = 7
            DataGridView1.Columns(8).DisplayIndex = 8
            DataGridView1.Columns(9).DisplayIndex = 9
            DataGridView1.Columns(10).DisplayIndex = 10
            ' Only the first n rows, the data rows, are colored by the sign of column 10: red for
            ' negative, green for positive and yellow for zero. "N/A" fails CDbl and the row keeps
            ' its default color.
            For m = 0 To n - 1 Step +1
                Dim perc = CStr(DataGridView1.Rows(m).Cells(10).Value)
                Try
                    Dim s1 As Boolean = CDbl(perc.Replace("%", "")) < 0
                    If s1 = True Then
                        DataGridView1.Rows(m).DefaultCellStyle.BackColor = Color.FromArgb(255, 215, 215)
                    ElseIf CDbl(perc.Replace("%", "")) > 0 Then
                        DataGridView1.Rows(m).DefaultCellStyle.BackColor = Color.FromArgb(230, 255, 230)
                    ElseIf CDbl(perc.Replace("%", "")) = 0 Then
                        DataGridView1.Rows(m).DefaultCellStyle.BackColor = Color.FromArgb(255, 255, 225)
                    End If
                Catch ex As Exception
                End Try
            Next
            For m = 0 To n - 1 Step +1
                ' Column 9 is light blue when the value is zero or more and red when negative.
                ' Non-numeric values such as "N/A" are skipped by the Catch.
                Dim daypct = CStr(DataGridView1.Rows(m).Cells(9).Value)
                Try
                    Dim s1 As Boolean = CDbl(daypct.Replace("%", "")) >= 0
                    If s1 = True Then
                        DataGridView1.Rows(m).Cells(9).Style.BackColor = Color.LightBlue
                    ElseIf CDbl(daypct.Replace("%", "")) < 0 Then
                        DataGridView1.Rows(m).Cells(9).Style.BackColor = Color.FromArgb(255, 215, 215)
                    End If
                Catch ex As Exception
                End Try
            Next
            ' Cells 6 to 8 are cut, not rounded, to six characters; for example, "123.4567"
            ' becomes "123.45". An exception on one cell skips the remaining cells of that row.
            For m = 0 To n - 1 Step +1
                Try
                    Dim s1 As Boolean = DataGridView1.Rows(m).Cells(6).Value.ToString().Length > 6
                    If s1 = True Then
                        DataGridView1.Rows(m).Cells(6).Value = DataGridView1.Rows(m).Cells(6).Value.ToString().Substring(0, 6)
                    End If
                    Dim s2 As Boolean = DataGridView1.Rows(m).Cells(7).Value.ToString().Length > 6
                    If s2 = True Then
                        DataGridView1.Rows(m).Cells(7).Value = DataGridView1.Rows(m).Cells(7).Value.ToString().Substring(0, 6)
                    End If
                    Dim s3 As Boolean = DataGridView1.Rows(m).Cells(8).Value.ToString().Length > 6
                    If s3 = True Then
                        DataGridView1.Rows(m).Cells(8).Value = DataGridView1.Rows(m).Cells(8).Value.ToString().Substring(0, 6)
                    End If
                Catch ex As Exception
                End Try
            Next
            ' buylist and buyname are filled only when buylist is empty and autoscan is off, so
            ' repeated clicks do not append the same symbols again.
            If buylist.Count = 0 And autoscan = False Then
                buylist.AddRange(symLst)
                buyname.AddRange(namLst)
                ListBox2.Items.Clear()
                For Each i In buyname
                    ListBox2.Items.Add(i)
                Next
            End If
            filename = "buylist.xml"
            DataGridView1.CurrentCell.Selected = False
            Panel13.BringToFront()
            DataGridView1.BringToFront()
            DataGridView1.ClearSelection()
            Timer2.Enabled = False
            Timer4.Enabled = False
            Timer5.Enabled = False
            Call clearselect()
            tabletop = 1
            charttop = 0
            DataGridView1.Enabled = True
            ToolStripProgressBar2.Value = 100
            ToolStripProgressBar2.Visible = False
            ToolStripStatusLabel2.Text = "Last update " & Now.ToLocalTime
        Catch ex As Exception
            ' The close is wrapped in its own Try because the directory may already be closed or
            ' may never have been opened.
            Try
                _metaLib.CloseDirectory()
            Catch ex2 As Exception
            End Try
            Timer3.Enabled = False
            tabletop = 1
            charttop = 0
            ToolStripProgressBar2.Value = 100
            ToolStripProgressBar2.Visible = False
            MsgBox("The buylist file could be empty or has some error. If this error persists, you can recreate the buylist.", MsgBoxStyle.Exclamation)
            ToolStripStatusLabel2.Text = "Last update " & Now.ToLocalTime
        End Try
    End Sub

#End Region

End Class
