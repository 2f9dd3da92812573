' Builds and refreshes the intraday chart for currentsymbol, fills the quote panel, and loads the
' RSS news channels listed in news.xml. plotlive downloads quotes through intraday and fills
' DataArray as time/close and time/volume pairs for a two-pane chart. It then calls intradaylabel
' for the quote panel and starts Timer5, whose ticks replot during daytime hours. LinkLabel1
' switches between intraday and end-of-day charts. LinkLabel2 fills the channel combo and picks a
' default channel, and picking a channel passes its link to newsreader. ProcessRSSItem parses one
' feed into four form-level lists kept index-aligned.
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Xml
Imports XYChartNet

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws the chart only when the download returns 200. Any other status shows a message and
    ''' re-enables the chart control. An exception shows a different message and disables the chart
    ''' control. Both failure paths hide the progress bar and leave Timer5 off.
    ''' </summary>
    Public Function plotlive()

        Dim intcount As Integer
        Dim res
        Dim ko As Integer = 0
        Dim fontsize As Integer

        Try

            intra = 1
            ' Setting news to 0 means the channel combo handler will not call WebBrowser1.Stop
            ' until something sets it back to 1.
            news = 0

            SplitContainer1.SendToBack()


            ToolStripProgressBar2.Minimum = 0
            ToolStripProgressBar2.Maximum = 100
            ToolStripProgressBar2.Value = 0
            ToolStripProgressBar2.Visible = True
            ToolStripProgressBar2.Value = 20

            res = intraday.download(currentsymbol)

            If res = 200 Then

                ' Runs before any of intraday's lists or extremes are read below.
                intraday.timeperiod(timeinterval)

                ToolStripStatusLabel2.Text = ""

                ToolStripProgressBar2.Value = 50
                plotsetup()

                ' Stops the other refresh timers so that only Timer5, enabled at the end, keeps
                ' redrawing this view.
                Timer1.Enabled = False
                Timer2.Enabled = False
                Timer3.Enabled = False
                Timer4.Enabled = False
                Timer5.Enabled = False


                splitTimeroff()


                Label3.Visible = False
                intcount = 0

                With XyChartNETCtl
                    .NumProfiles = 2
                    .NumXScales = 1
                    .NumYScales = 2
                    ' Two stacked Y panes: price in the upper 70 percent and volume in the lower
                    ' 30. Each stack holds one of the two Y scales.
                    .YStacking = True
                    .NumYStacks = 2
                    .YStack(0).HeightPercentage = 70.0#
                    .YStack(1).HeightPercentage = 30.0#

                    .YStack(0).NumYScales = 1
                    .YStack(1).NumYScales = 1

                    With .XAxis(0).Scale
                        .LabelColor = Color.Black
                        .TicksColor = Color.Black
                        .FormatStyle = XYChartNETCtl.FormatStyles.DateTime
                        .DateTimeFormat = "h:mm"
                        ' The first timestamp sets the date in the axis label and the left end of
                        ' the manual X range. The right end is 23700 seconds later, so the axis
                        ' width does not depend on the sample count. X values are OLE Automation
                        ' dates, as are the data columns below.
                        .Label = "Intraday [" & UnixTimestampToDateTime(intraday.datelst(0)).ToLocalTime.Date & "]"
                        .ScaleMode = XYChartNETCtl.ScaleModes.Manual
                        .ScaleManualMin = UnixTimestampToDateTime(intraday.datelst(0)).ToLocalTime.ToOADate()
                        .ScaleManualMax = UnixTimestampToDateTime(intraday.datelst(0) + 23700).ToLocalTime.ToOADate
                    End With

                    With .YAxis(0).Scale
                        .Visible = True
                        .LabelVertical = "Closing Value"
                        .LabelColor = Color.Black
                        .TicksColor = Color.Black
                        .ScaleMode = XYChartNETCtl.ScaleModes.Manual
                        ' Pads the price range: a max of 200 gives a top of 200.24, and a mini of
                        ' 100 gives a bottom of 99.82, which keeps the line off the pane edges.
                        .ScaleManualMax = intraday.max * 1.0012
                        .ScaleManualMin = intraday.mini * 0.9982
                    End With

                    With .YAxis(1)
                        With .Grid
                            .LineOption = XYChartNETCtl.LineOptions.LINE
                            .LineColor = Color.Green
                        End With
                        With .Scale
                            .Visible = True
                            .LabelColor = Color.Black
                            .LabelVertical = "Volume"
                            .TicksColor = Color.Black
                        End With
                    End With

                    With .Profile(0)
                        .XScale = 0
                        .YScale = 0
                        .LineOption = XYChartNETCtl.LineOptions.LINE

                        .LineWidth = XYChartNETCtl.WidthOptions.MEDIUM
                        .LineStyle = XYChartNETCtl.StyleOptions.SOLID
                        .MarkerOption = XYChartNETCtl.LineOptions.NOLINE
                        .LineColor = Color.Blue


                    End With

                    With .Profile(1)
                        .XScale = 0
                        ' The volume profile draws against Y scale 1, which sits in the lower
                        ' stack.
                        .YScale = 1
                        .LineOption = XYChartNETCtl.LineOptions.LINE

                        .LineWidth = XYChartNETCtl.WidthOptions.THIN
                        .LineStyle = XYChartNETCtl.StyleOptions.SOLID
                        .MarkerOption = XYChartNETCtl.LineOptions.NOLINE
                        .LineColor = Color.Red

                    End With

                    .Profile(0).Label = "close value"
                    .Profile(1).Label = "volume"

                End With

                With XyChartNETCtl
                    .NumProfiles = 2
                    .Profile(0).NumSamples = intraday.countlist
                    .Profile(1).NumSamples = intraday.countlist
                    ' Columns 0 and 1 hold time and close for profile 0, and columns 2 and 3 hold
                    ' time and volume for profile 1. ReDim upper bounds are inclusive, so the
                    ' array has NumSamples + 1 rows, and the loop fills rows 0 to NumSamples - 1.
                    ReDim DataArray(.Profile(1).NumSamples, (2 * .NumProfiles) - 1)

                End With

                ToolStripProgressBar2.Value = 70
                ' ko and intcount advance together, so row ko holds sample intcount, with the same
                ' time written to both X columns.
                While intcount < intraday.countlist

                    DataArray(ko, 0) = UnixTimestampToDateTime(intraday.datelst(intcount)).ToLocalTime.ToOADate()
                    DataArray(ko, 1) = intraday.closelst(intcount)

                    DataArray(ko, 2) = UnixTimestampToDateTime(intraday.datelst(intcount)).ToLocalTime.ToOADate()
                    DataArray(ko, 3) = intraday.vollst(intcount)

                    intcount += 1
                    ko += 1
                End While


                ' Scales the overlay font with the form's share of screen width, truncated by Int;
                ' a 960 wide form on a 1920 screen gives 7. Font needs a size above zero, so it is
                ' kept at 1 or more.
                fontsize = Math.Max(1, Int(14 * (Me.Width / Screen.PrimaryScreen.Bounds.Width)))
                Dim intfont As New Font("Microsoft Sans Serif", fontsize, FontStyle.Bold)

                ' Equal volume extremes are treated as missing volume data. With one sample or
                ' none, the message changes and moves to the vertical middle of the chart, placed
                ' from the chart's current Top and Height.
                If intraday.volmax = intraday.volmin Then
                    Label3.Top = XyChartNETCtl.Top + (XyChartNETCtl.Height * 0.75)
                    Label3.Text = "Volume data for this chart is not available"
                    If intraday.countlist <= 1 Then
                        Label3.Top = XyChartNETCtl.Top + (XyChartNETCtl.Height / 2)
                        Label3.Text = "Not enough data to plot this chart"
                    End If
                    Label3.Font = intfont

                    Label3.Visible = True
                    Label3.BringToFront()

                End If

                ' The data is assigned after every profile and sample count is set, then Refresh
                ' draws it.
                XyChartNETCtl.ChartData = DataArray
                XyChartNETCtl.Refresh()


                Dim newFont As New Font("Microsoft Sans Serif", 8, FontStyle.Bold)
                LinkLabel1.Visible = True
                LinkLabel2.Visible = True
                LinkLabel3.Visible = True
                ' Places LinkLabel3 65 pixels above ListBox2.
                LinkLabel3.Top = ListBox2.Top - 65
                LinkLabel4.Visible = False

                LinkLabel1.Font = newFont
                ' This text sends the next LinkLabel1 click down the createcharts branch rather
                ' than the intraday one.
                LinkLabel1.Text = "Endofday charts"
                LinkLabel1.BringToFront()
                LinkLabel2.BringToFront()
                LinkLabel3.BringToFront()

                intradaylabel()

                ToolStripProgressBar2.Value = 100
                ToolStripProgressBar2.Visible = False
                ToolStripStatusLabel2.Text = "Last update " & Now.ToLocalTime


                XyChartNETCtl.Enabled = True
                XyChartNETCtl.Focus()

                showstrip(2)
                ' Timer5 is enabled only on success, and in this file only here.
                Timer5.Enabled = True


            Else
                Timer5.Enabled = False
                MsgBox("Unable to download the intraday quotes", MsgBoxStyle.OkOnly)
                XyChartNETCtl.Enabled = True

                ToolStripProgressBar2.Value = 0
                ToolStripProgressBar2.Visible = False

            End If

        Catch ex As Exception
            Timer5.Enabled = False
            MsgBox("Error downloading intraday quotes", MsgBoxStyle.OkOnly)
            ToolStripProgressBar2.Value = 0
            ToolStripProgressBar2.Visible = False
            XyChartNETCtl.Enabled = False

        End Try

    End Function


    ''' <summary>
    ''' Chooses the chart mode from the link's current text. In intraday mode it records the
    ''' previous and last values that intradaylabel left in labpre and lablast, or labpre twice when
    ''' ichart.yahooresponse is True. It then backfills with the arguments "3d" and "1m" and plots.
    ''' Every exception is absorbed silently.
    ''' </summary>
    Private Sub LinkLabel1_Click(sender As Object, e As EventArgs) Handles LinkLabel1.Click

        Try
            ' Resets timeinterval to 1 and asks any running simulation to cancel before either
            ' chart is built.
            timeinterval = 1
            TradingSimulator.cancelsimulation = True

            If LinkLabel1.Text = "Intraday charts" Then

                eodtointra.Clear()
                lastdate = ichart.datelst(lcount)
                eodtointra.Add(labpre)
                eodtointra.Add(lablast)

                If ichart.yahooresponse = True Then
                    eodtointra.Clear()
                    eodtointra.Add(labpre)
                    eodtointra.Add(labpre)
                End If


                ichart.equity_backfill(currentsymbol, "3d", "1m")
                plotintraday(nplot, 0, 0, 1)
                ' With nodintra 600 the scroll value becomes 200, while 300 gives exactly 100 and
                ' leaves the bar unchanged. A value beyond the bar's Maximum throws, and the empty
                ' Catch absorbs it.
                If nodintra / 3 > 100 Then
                    HScrollBar1.Value = nodintra / 3
                End If
            Else
                createcharts(currentsymbol, currentname)
            End If

        Catch ex As Exception

        End Try


    End Sub

    Private Sub Timer5_Tick(sender As Object, e As EventArgs) Handles Timer5.Tick

        Try

            ' Each tick re-disables the other timers, so they stay off while Timer5 drives the
            ' view.
            Timer1.Enabled = False
            Timer2.Enabled = False
            Timer3.Enabled = False
            Timer4.Enabled = False
            Call splitTimeroff()
            ' Replots for local hours 9 through 16 inclusive. At 17:00 or before 9:00 the timer
            ' turns itself off.
            If Now.Hour > 8 And Now.Hour < 17 Then

                ' Unlike the link click, this call passes nodintra as the second argument and 0 as
                ' the last.
                plotintraday(nplot, nodintra, 0, 0)


            Else
                Timer5.Enabled = False


            End If
        Catch ex As Exception


        End Try


    End Sub


    ''' <summary>
    ''' Writes captions to Label1, values to Label2, and the coloured change to Label4. The labels
    ''' are cleared first, so every early Exit, and any exception caught below, leaves them empty.
    ''' </summary>
    Public Function intradaylabel()

        Dim pricecut As Integer
        Dim changecut As Integer
        Dim posex As Integer
        Dim ppos As Integer


        Try

            SplitContainer1.SendToBack()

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

            pricecut = 0
            changecut = 0

            ' The last and second-to-last closes become the last trade and previous value. With
            ' fewer than two samples an index falls out of range and the Catch leaves the panel
            ' empty.
            lablast = intraday.closelst(intraday.countlist - 1)

            If lablast = "" Then
                Exit Function
            End If

            labopen = intraday.open(0)
            labhigh = intraday.max
            lablow = intraday.mini
            labpre = intraday.closelst(intraday.countlist - 2)
            labexchn = ichart.exchange


            ' Example: a last value of 105.5 with a previous of 100 gives labchn 5.5 and labpchn
            ' 5.5, shown as +5.5 and +5.5%. A zero change also gets the plus sign.
            If labpre > 0 Then
                labchn = Math.Round((lablast - labpre), 2)
                labpchn = Math.Round((labchn / labpre) * 100, 2)
            Else
                Exit Function
            End If

            If labchn >= 0 Then
                labchn = "+" + labchn
                labpchn = "+" + labpchn
            End If
            labpchn = labpchn + "%"

            ' Truncation keeps one digit after the point, measured on lablast: in "1234.567" the
            ' point is at 4, so pricecut is 6 and the result is "1234.5". A point at index 6 or
            ' beyond ends the method with the panel empty.
            posex = lablast.IndexOf(".")

            If posex >= 6 Then
                Exit Function
            End If

            ppos = labchn.IndexOf(".")


            pricecut = posex + 2

            changecut = ppos + 2

            ' Open, high, low and previous are cut at lablast's pricecut, and only when their own
            ' point sits at index 2 or later. None of this runs unless lablast is longer than
            ' pricecut. The change string is cut from its own point with its sign counted, so
            ' "+5.567" gives ppos 2 and becomes "+5.5".
            If lablast.Length > pricecut Then

                If lablast.IndexOf(".") >= 2 Then
                    lablast = lablast.Remove(pricecut, lablast.Length - pricecut)
                End If


                If labopen.IndexOf(".") >= 2 Then
                    labopen = labopen.Remove(pricecut, labopen.Length - pricecut)
                End If

                If labhigh.IndexOf(".") >= 2 Then
                    labhigh = labhigh.Remove(pricecut, labhigh.Length - pricecut)
                End If

                If lablow.IndexOf(".") >= 2 Then
                    lablow = lablow.Remove(pricecut, lablow.Length - pricecut)
                End If

                If labpre.IndexOf(".") >= 2 Then
                    labpre = labpre.Remove(pricecut, labpre.Length - pricecut)
                End If

                If labchn.IndexOf(".") >= 0 Then
                    labchn = labchn.Remove(changecut, labchn.Length - changecut)
                End If

            End If


            ' Exchange names longer than four characters become proper case and are cut to six, so
            ' "NEW YORK" becomes "New Yo". Names of four characters or fewer stay as they are.
            If labexchn.Length > 4 Then
                labexchn = StrConv(labexchn, VbStrConv.ProperCase)
                If labexchn.Length > 6 Then
                    labexchn = labexchn.Remove(6, labexchn.Length - 6)
                End If
            End If

            Label1.Text = "Exchange" & vbCrLf & "Last trade" & vbCrLf & "Day open" & vbCrLf & "Day high" & vbCrLf & "Day low" & vbCrLf & "Previous" & vbCrLf & "Change" & vbCrLf & "% change" & vbCrLf & " "

            Label2.Text = labexchn & vbCrLf & lablast & vbCrLf & labopen & vbCrLf & labhigh & vbCrLf & lablow & vbCrLf & labpre

            ' The sign is read back from the formatted percent with "%" removed: negative shows
            ' red, zero or positive shows green.
            If CDbl(labpchn.Replace("%", "")) < 0 Then
                Label4.ForeColor = Color.Red
            Else
                Label4.ForeColor = Color.FromArgb(0, 204, 0)
            End If

            Label4.Text = labchn & vbCrLf & labpchn & vbCrLf & " "

        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Fetches one RSS URL and appends every item to titlelist, linklist, descrip and newsdate.
    ''' Nothing is cleared here, so entries accumulate across calls. Failures other than a non-200
    ''' status end in the Catch, which shows no message.
    ''' </summary>
    Public Function ProcessRSSItem(ByVal rssURL As String)

        Dim res As Integer = 0
        Dim req As System.Net.WebRequest
        Dim httpResponse As System.Net.HttpWebResponse


        ToolStripProgressBar2.Minimum = 0
        ToolStripProgressBar2.Maximum = 100
        ToolStripProgressBar2.Value = 0
        ToolStripProgressBar2.Visible = True
        ToolStripProgressBar2.Value = 20


        Try

            req = Net.WebRequest.Create(rssURL)
            ' The request bypasses any proxy and times out after 15 seconds.
            req.Proxy = Nothing
            req.Timeout = 15000


            httpResponse = CType(req.GetResponse(), System.Net.HttpWebResponse)


            ' res stays 0 when no response object comes back, which leads to the connection
            ' message.
            If httpResponse Is Nothing = False Then
                res = CType(httpResponse.StatusCode, Integer)
            End If

            If res = 200 Then


                Dim respStream As Stream
                Dim xDoc As XmlDocument
                Dim itemlist As XmlNodeList
                Dim tnode As XmlNode
                Dim link As String
                Dim title As String
                Dim descr As String
                Dim pdate As Date
                Dim i As Integer

                ToolStripProgressBar2.Value = 60
                respStream = httpResponse.GetResponseStream()
                xDoc = New XmlDocument
                xDoc.Load(respStream)
                ' Only item elements under rss/channel at the document root are read. A document
                ' with another root yields no items.
                itemlist = xDoc.SelectNodes("rss/channel/item")
                title = ""
                link = ""
                descr = ""

                ' Each field appends one entry per item, using "" or today's date when the element
                ' is missing, which keeps the four lists at matching indexes. pubDate text goes
                ' through VB's implicit String-to-Date conversion, and text that cannot convert
                ' throws into the Catch.
                For i = 0 To itemlist.Count - 1

                    tnode = itemlist.Item(i).SelectSingleNode("title")

                    If tnode IsNot Nothing Then
                        title = tnode.InnerText
                        titlelist.Add(title)
                    Else
                        title = ""
                        titlelist.Add(title)
                    End If

                    tnode = itemlist.Item(i).SelectSingleNode("link")

                    If tnode IsNot Nothing Then
                        link = tnode.InnerText
                        linklist.Add(link)
                    Else
                        link = ""
                        linklist.Add(link)
                    End If

                    tnode = itemlist.Item(i).SelectSingleNode("description")

                    If tnode IsNot Nothing Then
                        descr = tnode.InnerText
                        descrip.Add(descr)
                    Else
                        descr = ""
                        descrip.Add(descr)
                    End If


                    tnode = itemlist.Item(i).SelectSingleNode("pubDate")

                    If tnode IsNot Nothing Then
                        pdate = tnode.InnerText
                        newsdate.Add(pdate)
                    Else
                        pdate = Now.Date
                        newsdate.Add(pdate)
                    End If

                    ' The bar is hidden on the first item, so a feed with no items leaves it
                    ' visible at 60.
                    ToolStripProgressBar2.Value = 100
                    ToolStripProgressBar2.Visible = False
                Next i


            Else
                MsgBox("Unable to connect to remote server. Please check your internet connection and try again", MsgBoxStyle.OkOnly)

            End If

            req.Abort()

        Catch exc As Exception
            If req IsNot Nothing Then
                req.Abort()
            End If

        End Try


    End Function

    ''' <summary>
    ''' Rebuilds the channel combo from news.xml and selects a default channel. Each selection
    ''' raises SelectedIndexChanged, which loads that channel's feed. Any failure outside the inner
    ''' block shows the feed message.
    ''' </summary>
    Private Sub LinkLabel2_Click(sender As Object, e As EventArgs) Handles LinkLabel2.Click

        Dim settingsNode As XmlNodeList
        Dim setnode As XmlNode


        Dim settingsNode2 As XmlNodeList
        Dim setnode2 As XmlNode
        Dim setvalue As String


        Try
            clearselect()

            ToolStripComboBox2.Items.Clear()

            newschannel.Clear()

            ' _xmlDocument is form-level and is later replaced by index.xml, which is why news.xml
            ' is loaded again before the channels are scanned a second time.
            _xmlDocument.Load("news.xml")

            settingsNode = _xmlDocument.GetElementsByTagName("channel")

            ' Each channel adds its section to the combo and its link to newschannel at the same
            ' index, the pairing the SelectedIndexChanged handler depends on. A channel missing
            ' either element throws to the outer Catch.
            For Each setnode In settingsNode

                ToolStripComboBox2.Items.Add(setnode("section").InnerText)
                newschannel.Add(setnode("link").InnerText)


            Next

            setvalue = ""

            ' When several YAHOO elements exist, the last one's section wins.
            settingsNode2 = _xmlDocument.GetElementsByTagName("YAHOO")
            For Each setnode2 In settingsNode2

                setvalue = setnode2("section").InnerText

            Next


            If setvalue <> "" Then
                ToolStripComboBox2.SelectedItem = setvalue
            Else

                Try
                    Dim regs As Regex
                    Dim regs2 As Regex
                    Dim m As Match
                    Dim m2 As Match

                    Dim settingnode As XmlNodeList
                    Dim setnode3 As XmlNode
                    Dim currentdefaultsymbol As String


                    _xmlDocument.Load("index.xml")
                    settingnode = _xmlDocument.GetElementsByTagName("DEFAULT")
                    ' With no DEFAULT element in index.xml, nothing is selected and no feed loads.
                    If settingnode.Count > 0 Then
                        setnode3 = settingnode(0)
                        currentdefaultsymbol = setnode3("symbol").InnerText


                        regs = New Regex("NSEI")
                        regs2 = New Regex("BSESN")

                        ' A start index of 1 skips the first character, so "^NSEI" matches while a
                        ' bare "NSEI" does not. A match on either pattern selects the first
                        ' channel.
                        m = regs.Match(currentdefaultsymbol, 1)
                        m2 = regs2.Match(currentdefaultsymbol, 1)

                        If m.Success Or m2.Success = True Then
                            ToolStripComboBox2.SelectedIndex = 0

                        Else
                            ' Otherwise the code looks for one fixed section name among the
                            ' channels and selects it when found.
                            _xmlDocument.Load("news.xml")
                            settingsNode = _xmlDocument.GetElementsByTagName("channel")

                            For Each setnode In settingsNode
                                If String.Equals("Reuters Market News", setnode("section").InnerText) Then

                                    ToolStripComboBox2.SelectedItem = "Reuters Market News"
                                    Exit For
                                End If
                            Next

                            ' An unset SelectedItem is Nothing, which VB compares equal to "", so
                            ' no match falls back to the first channel.
                            If ToolStripComboBox2.SelectedItem = "" Then
                                ToolStripComboBox2.SelectedIndex = 0
                            End If

                        End If

                    End If

                Catch ex As Exception
                    ' Any failure while reading index.xml also falls back to the first channel. If
                    ' the combo is empty, this line throws to the outer Catch.
                    ToolStripComboBox2.SelectedIndex = 0
                End Try


            End If
        Catch ex As Exception

            MsgBox("Unable to load the RSS news channel. Please check if the news feed link is valid.", MsgBoxStyle.OkOnly)

        End Try


    End Sub

    Private Sub ToolStripComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ToolStripComboBox2.SelectedIndexChanged

        Try

            ' When news is 1 the browser is stopped before the next feed is passed to newsreader.
            If news = 1 Then
                WebBrowser1.Stop()
            End If

            ' An index of -1, as while the items are cleared, makes the lookup throw, and the
            ' empty Catch ignores it.
            newsreader(newschannel(ToolStripComboBox2.SelectedIndex))
        Catch ex As Exception


        End Try


    End Sub



End Class
