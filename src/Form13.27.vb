' Loads the news channel list for the form's browser view, and handles the toolbar and menu items
' that open web pages or search for a ticker. browsersetup stops the chart timers and clears the
' current selection. It then fills ToolStripComboBox2 with each channel's section name and
' newschannel with its link in the same order, so one index refers to the same channel in both,
' and lays out the browser panels. Most other handlers hand a fixed address to the shell and
' swallow any failure. ToolStripButton22 is also run by Enter in ToolStripTextBox1: it moves
' ListBox1 to a ticker, or otherwise opens Form2 or a directory browser, depending on
' database(numbase).
Imports System.Xml

Partial Public Class Form13
    Inherits System.Windows.Forms.Form

    '//BROWSER ENGINE
    Public Function browsersetup()
        Try
            'BROWSER ENGINE
            news = 1

            ' Nothing in this method re-enables Timer2 to Timer5, so they are still stopped when
            ' it returns.
            Timer2.Enabled = False
            Timer3.Enabled = False
            Timer4.Enabled = False

            Timer5.Enabled = False
            splitTimeroff()
            clearselect()

            selchart = 0
            ' Clearing both lists together keeps combo index i paired with newschannel(i), and
            ' stops repeated calls from adding the channels twice.
            ToolStripComboBox2.Items.Clear()
            newschannel.Clear()
            ' The relative file name is resolved against the process's current directory. A
            ' missing file or malformed XML throws here, which jumps to the Catch and skips every
            ' layout step below, leaving both lists empty.
            _xmlDocument.Load("news.xml")

            ' GetElementsByTagName finds channel elements at any depth. For example, a channel
            ' with section "Markets" and a link child puts "Markets" at combo index 0 and its link
            ' at newschannel(0).
            Dim nodes As XmlNodeList = _xmlDocument.GetElementsByTagName("channel")

            For Each nd As XmlNode In nodes

                ' Item returns Nothing when a child element is absent, so a channel without
                ' section or link throws here and no later channels are listed.
                ToolStripComboBox2.Items.Add(nd.Item("section").InnerText)
                newschannel.Add(nd.Item("link").InnerText)
            Next
            ' These four lists hold the entries of a previously read feed and are emptied so no
            ' stale headlines remain.
            titlelist.Clear()
            linklist.Clear()
            descrip.Clear()
            newsdate.Clear()

            Panel14.BringToFront()
            ToolStripStatusLabel2.Text = ""
            ' The Double result is converted to an Integer width, e.g. a strip 801 pixels wide
            ' gives 360.45, stored as 360.
            ToolStripComboBox1.Width = ToolStrip1.Width * 0.45
            ToolStripButton1.Enabled = False 'back button deactivated
            ToolStripButton2.Enabled = False 'fwd button deactivated

            ' With Panel1 collapsed, Panel2 fills SplitContainer1. SplitContainer2's splitter sits
            ' 30 pixels from its edge.
            SplitContainer1.Panel1Collapsed = True
            SplitContainer2.SplitterDistance = 30
            SplitContainer1.BorderStyle = BorderStyle.FixedSingle
            ' Script errors on loaded pages no longer raise dialogs in WebBrowser1.
            WebBrowser1.ScriptErrorsSuppressed = True

        Catch ex As Exception
            MsgBox("The news channel list could not be loaded: " & ex.Message, MsgBoxStyle.Exclamation)
        End Try

    End Function

    ''' <summary>
    ''' Process.Start opens the address with the system's default handler. If no handler exists the
    ''' exception is swallowed, so the click does nothing visible; the link handlers below follow
    ''' this same pattern.
    ''' </summary>
    Private Sub ToolStripButton20_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton20.Click
        Try
            System.Diagnostics.Process.Start("http://www.tradingsuite.example")
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ToolStripButton21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton21.Click
        Try
            System.Diagnostics.Process.Start("https://www.youtube.com/channel/UC0000000000000000000000")
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ToolStripButton16_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton16.Click
        Try
            System.Diagnostics.Process.Start("https://www.x.com/exampletrader")
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ToolStripMenuItem41_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem41.Click
        Try
            System.Diagnostics.Process.Start("https://youtu.be/EXAMPLEVID1")
        Catch ex As Exception

        End Try
    End Sub

	Private Sub ToolStripMenuItem4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem4.Click
		Try
			System.Diagnostics.Process.Start("http://www.tradingsuite.example/Support.html")
		Catch ex As Exception

		End Try
	End Sub

	Private Sub ToolStripMenuItem5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem5.Click
		Try
			System.Diagnostics.Process.Start("http://www.investopedia.com/university/technical/")
		Catch ex As Exception
		End Try

	End Sub

	Private Sub ToolStripMenuItem7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem7.Click
		Try
			System.Diagnostics.Process.Start("http://www.investopedia.com/terms/s/sma.asp")
		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' The MsgBox call sits outside the Try, so only the work after the answer is guarded.
	''' </summary>
	Private Sub ExplainBuyStopLossAndHoldValuesToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExplainBuyStopLossAndHoldValuesToolStripMenuItem.Click
		Dim myDialog As MsgBoxResult

		myDialog = MsgBox("Franklin Oscillator Indicator moves in a wave like cycle, so by simulating future stock prices it is possible to estimate the next possible peak or valley of Franklin Oscillator." & vbCrLf & vbCrLf & "Based on these the trailing stop-loss and trailing target levels are estimated. The signal line forms a straight line at that level where the next buy or sell signal is estimated to happen. So this is an advanced predictive tool that leads the price change." & vbCrLf & vbCrLf & "When price is between signal level and target, it is HOLD. When price is between signal level and stop-loss it is WATCH and when price move above stop-loss it will give EXIT signal." & vbCrLf & vbCrLf & "Would you like to run the backtesting tool to plot these levels on the price chart?", MsgBoxStyle.YesNo, "Explanation of target and stop loss levels")
		Try
			If myDialog = vbNo Then
			ElseIf myDialog = vbYes Then
				' backtips is set before the call so Form17's button handler can see it. Me is
				' passed as sender, and any exception from Form17 is swallowed.
				backtips = 1
				Form17.Button1_Click(Me, e)
			End If
		Catch ex As Exception

		End Try
	End Sub

	''' <summary>
	''' Clicking the label runs the same explanation and Yes/No flow as the menu item.
	''' </summary>
	Private Sub Label20_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label20.Click
		Try
			ExplainBuyStopLossAndHoldValuesToolStripMenuItem_Click(Me, e)
		Catch ex As Exception
		End Try
	End Sub

	Private Sub ToolStripMenuItem8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem8.Click
		Try
			System.Diagnostics.Process.Start("http://www.investopedia.com/terms/e/ema.asp")
		Catch ex As Exception
		End Try
	End Sub

	Private Sub ToolStripMenuItem9_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem9.Click
		Try
			System.Diagnostics.Process.Start("https://www.youtube.com/watch?v=EXAMPLEVID2")
		Catch ex As Exception
		End Try
	End Sub

	Private Sub ToolStripMenuItem10_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem10.Click
		Try
			System.Diagnostics.Process.Start("http://www.investopedia.com/terms/s/stochasticoscillator.asp")
		Catch ex As Exception
		End Try
	End Sub

	Private Sub ToolStripMenuItem11_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem11.Click
		Try
			System.Diagnostics.Process.Start("http://www.investopedia.com/terms/r/rsi.asp")
		Catch ex As Exception
		End Try
	End Sub

	Private Sub ToolStripMenuItem12_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem12.Click
		Try
			System.Diagnostics.Process.Start("http://www.investopedia.com/terms/a/aroonoscillator.asp")
		Catch ex As Exception
		End Try
	End Sub

	Private Sub ToolStripMenuItem13_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem13.Click
		Try
			System.Diagnostics.Process.Start("http://www.investopedia.com/terms/m/macd.asp")
		Catch ex As Exception
		End Try
	End Sub

	Private Sub ToolStripMenuItem14_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem14.Click
		Try
			System.Diagnostics.Process.Start("http://www.investopedia.com/terms/m/mfi.asp")
		Catch ex As Exception
		End Try
	End Sub

	Private Sub ToolStripMenuItem15_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem15.Click
		Try
			System.Diagnostics.Process.Start("http://www.investopedia.com/terms/p/pricerateofchange.asp")
		Catch ex As Exception
		End Try
	End Sub

	Private Sub ToolStripMenuItem16_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem16.Click
		Try
			System.Diagnostics.Process.Start("http://www.investopedia.com/terms/c/chaikinoscillator.asp")
		Catch ex As Exception
		End Try
	End Sub

	Private Sub ToolStripMenuItem17_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem17.Click
		Try
			System.Diagnostics.Process.Start("https://www.investopedia.com/stock-trading-4689660")
		Catch ex As Exception

		End Try
	End Sub

	''' <summary>
	''' On an empty ListBox1, index 0 is out of range and the exception is swallowed, so the click
	''' does nothing.
	''' </summary>
	Private Sub ToolStripButton45_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton45.Click
		Try
			ListBox1.SelectedIndex = 0
		Catch ex As Exception

		End Try
	End Sub

	Private Sub ToolStripMenuItem18_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem18.Click
		Try
			System.Diagnostics.Process.Start("http://www.investopedia.com/university/futures/")
		Catch ex As Exception
		End Try
	End Sub

	Private Sub ToolStripMenuItem19_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem19.Click
		Try
			System.Diagnostics.Process.Start("http://www.investopedia.com/university/options/")
		Catch ex As Exception
		End Try
	End Sub

	Private Sub ToolStripMenuItem20_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem20.Click
		Try
			System.Diagnostics.Process.Start("http://www.investopedia.com/university/commodities/")
		Catch ex As Exception
		End Try
	End Sub

	Private Sub ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem2.Click
		Try
			System.Diagnostics.Process.Start("http://www.investopedia.com/terms/i/ichimoku-cloud.asp")
		Catch ex As Exception
		End Try
	End Sub

	Private Sub ToolStripMenuItem21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem21.Click
		Try
			System.Diagnostics.Process.Start("http://www.investopedia.com/terms/a/adx.asp")
		Catch ex As Exception
		End Try
	End Sub

	Private Sub ToolStripMenuItem22_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem22.Click
		Try
			System.Diagnostics.Process.Start("http://www.investopedia.com/terms/h/heikinashi.asp")
		Catch ex As Exception
		End Try
	End Sub

	Private Sub ToolStripMenuItem23_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem23.Click
		Try
			System.Diagnostics.Process.Start("http://www.investopedia.com/terms/w/williamsr.asp")
		Catch ex As Exception
		End Try
	End Sub

	Private Sub ToolStripMenuItem24_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem24.Click
		Try
			System.Diagnostics.Process.Start("http://www.investopedia.com/terms/a/atr.asp")
		Catch ex As Exception
		End Try
	End Sub

	Private Sub ToolStripMenuItem25_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem25.Click
		Try
			System.Diagnostics.Process.Start("http://www.investopedia.com/terms/t/trailingstop.asp")
		Catch ex As Exception
		End Try
	End Sub

	Private Sub ToolStripMenuItem26_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem26.Click
		Try
			System.Diagnostics.Process.Start("http://www.investopedia.com/terms/b/bollingerbands.asp")
		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' Searches stockname for the exact text in ToolStripTextBox1, using a case-sensitive string
	''' comparison. The match position is used directly as the ListBox1 index, so the list's rows
	''' must be in stockname order. For example, with stockname = {"AAA", "BBB"} and text "BBB",
	''' index reaches 1 and row 1 is selected.
	''' </summary>
	Private Sub ToolStripButton22_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton22.Click
		Dim i As Integer = 0
		Dim selected As Integer = 0
		Dim selectlist
		Dim index As Integer = 0
		Dim q As Integer = 0
		Dim searchname

		Try
			' i acts as the found marker and index counts the position; both stop changing at the
			' first match.
			For Each ticker In stockname
				If Equals(ToolStripTextBox1.Text, ticker) Then
					selectlist = index
					i = 1
					Exit For
				End If
				index = index + 1
			Next
			If i = 1 Then
				' The text is cleared before the selection changes.
				ToolStripTextBox1.Text = ""
				ListBox1.SelectedIndex = selectlist
			ElseIf database(numbase) = "YAHOO" Then
				Form2.Show()
				Form2.BringToFront()
				Form2.RadioButton2.Checked = True
				Form2.TextBox1.Text = ToolStripTextBox1.Text
				Form2.exch = ComboBox1.SelectedItem
			Else
				' For other sources the user picks a security from a directory browser. It starts
				' in realdir when pdata is "Intraday" and in eoddir otherwise.
				Dim selsec As TradingTools.Security
				If pdata = "Intraday" Then
					selsec = _metaLib.ShowMetaStockDirectoryBrowser("Search Metastock Files", realdir)
				Else
					selsec = _metaLib.ShowMetaStockDirectoryBrowser("Search Metastock Files", eoddir)
				End If
				' Nothing is returned when the browser is dismissed without a choice, and then the
				' handler ends silently.
				If selsec IsNot Nothing Then
					' This second scan matches the chosen security's name the same way, with q as
					' the position and selected as the found marker.
					For Each ticker In stockname
						If Equals(selsec.Name, ticker) Then
							searchname = q
							selected = 1
							Exit For
						End If
						q = q + 1
					Next
					If selected = 1 Then
						ToolStripTextBox1.Text = ""
						ListBox1.SelectedIndex = searchname
					Else
						' The message appears only when a security was chosen but its name is not
						' in stockname.
						MsgBox("This security is not found in this stocklist", MsgBoxStyle.Information)
					End If
				End If
			End If

		Catch ex As Exception
		End Try
	End Sub

	Private Sub ToolStripTextBox1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripTextBox1.GotFocus
		' Every time the box gains focus its text is wiped, so any earlier entry must be typed
		' again.
		ToolStripTextBox1.ForeColor = Color.Black
		ToolStripTextBox1.Text = Nothing
	End Sub

	Private Sub ToolStripTextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ToolStripTextBox1.KeyDown
		' Only Enter runs the search; the KeyEventArgs is passed on as the click's EventArgs, and
		' other keys reach the box normally.
		If e.KeyCode = Keys.Enter Then
			ToolStripButton22_Click(Me, e)
		End If
	End Sub
End Class
