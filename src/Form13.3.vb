' Sets up the main form when it loads: it hides the secondary panels and browsers, styles the tool
' strips, and reads startup choices from two XML files. index.xml supplies the default symbol and
' name, with the first entries of indexsymbol and indexname used when it has no DEFAULT element.
' settings.xml supplies chartcolor. If either XML file fails to load or read, fallback values are
' used and startup carries on. Any other exception shows a critical message and ends the
' application.
Imports System.Xml

Partial Public Class Form13
    Inherits System.Windows.Forms.Form

    Private Sub Form13_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

        ' Any exception in this outer block ends the whole process through End, so a failure in
        ' any setup call is fatal.
        Try

            Button4.Visible = False
            Button12.Visible = False

            ichart.period = 850
            numbase = 0
            Panel14.BringToFront()
            Panel14.BackColor = Color.FromArgb(211, 211, 211)
            Panel16.Visible = False
            WebBrowser2.Visible = False
            WebBrowser3.Visible = False
            WebBrowser4.Visible = False

            createlist()

            ToolStripProgressBar1.Visible = False
            ToolStripProgressBar2.Visible = False
            ' ObjectForScripting lets page script in each browser call public members of this form
            ' through window.external.
            WebBrowser2.ObjectForScripting = Me
            WebBrowser3.ObjectForScripting = Me
            WebBrowser4.ObjectForScripting = Me
            Panel9.Visible = False
            Panel10.Visible = False
            ToolStrip3.BackColor = Color.FromArgb(211, 211, 211)
            ToolStrip4.BackColor = Color.FromArgb(211, 211, 211)
            ToolStrip5.BackColor = Color.FromArgb(211, 211, 211)
            ToolStrip6.BackColor = Color.FromArgb(211, 211, 211)
            ToolStrip7.BackColor = Color.FromArgb(211, 211, 211)
            ToolStrip8.BackColor = Color.FromArgb(211, 211, 211)
            ToolStripTextBox1.ForeColor = Color.LightGray
            ToolStripTextBox1.Text = "Type stock and hit enter"

            ' The status text differs only by the " Trial" suffix, which is added when
            ' verify.active is not 1.
            If verify.active = 1 Then
                ToolStripStatusLabel1.Text = My.Application.Info.ProductName & " v" & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor
            Else
                ToolStripStatusLabel1.Text = My.Application.Info.ProductName & " v" & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & " Trial"
            End If


            ' A failure to add the font file is swallowed, so a missing font file does not stop
            ' startup.
            If ichart.havewings = 0 Then
                Try
                    PrivateFonts.AddFontFile("Wingdings 3.ttf")
                Catch ex As Exception
                End Try
            End If

            Try

                ' The same _xmlDocument is reused for settings.xml later, so the DEFAULT values
                ' must be read before that second Load replaces the document.
                _xmlDocument.Load("index.xml")
                Dim xList = _xmlDocument.GetElementsByTagName("DEFAULT")
                ' Only the first DEFAULT element is used.
                If xList.Count > 0 Then
                    Dim node = xList(0)
                    currentsymbol = node.Item("symbol").InnerText
                    currentname = node.Item("name").InnerText
                Else
                    currentsymbol = indexsymbol.Item(0)
                    currentname = indexname.Item(0)
                End If

                ' This overrides only the display name and leaves currentsymbol as chosen above.
                If ichart.noYahoodata Then
                    currentname = "S&P 500"
                End If

                TradingSimulator.max_eod_iterations = 70
                TradingSimulator.max_intra_iterations = 35

                _xmlDocument.Load("settings.xml")

                Dim ColorNodes As XmlNodeList
                ColorNodes = _xmlDocument.SelectNodes("settings/Color")
                Dim i As Integer = ColorNodes.Count()
                ' The color is read only when exactly one settings/Color node exists; zero or
                ' several nodes give 1. For example, chart text "0" gives 0, while "2" or "abc"
                ' gives 1.
                If i = 1 Then

                    For Each n As XmlNode In ColorNodes
                        Dim sValue As String

                        sValue = n.Item("chart").InnerText
                        ' IsNumeric runs first so the numeric comparison never sees non-numeric
                        ' text, which would throw when converted.
                        If IsNumeric(sValue) AndAlso (sValue = 0 Or sValue = 1) Then
                            chartcolor = CInt(sValue)
                        Else
                            chartcolor = 1
                        End If

                    Next
                Else
                    chartcolor = 1
                End If

            Catch ex As Exception
                ' Any failure in either file, such as a missing file or child element, resets all
                ' four values here, including any already read from index.xml.
                currentsymbol = indexsymbol.Item(0)
                currentname = indexname.Item(0)
                TradingSimulator.max_eod_iterations = 70
                TradingSimulator.max_intra_iterations = 35
                chartcolor = 11
            End Try

            ComboBox2.Visible = False
            ComboBox2.SelectedText = "Day trading"
            ' changecolor runs only after chartcolor has been set on every path.
            changecolor()
            Me.Text = "LorveRio Advanced"
            Me.WindowState = FormWindowState.Maximized
            stplossline = 1
            ListBox4.SelectedIndex = 0
            Button9.Image = My.Resources.suspstance_outline
            TableLayoutPanel1.RowStyles(2).Height = 2
            SplitContainer6.BringToFront()
            showstrip(1)
            RadioButton1.Checked = True

        Catch
            MsgBox("Error loading this application", MsgBoxStyle.Critical)
            End
        End Try

    End Sub


End Class
