' Runs the startup splash: checks the license or trial, tunes embedded-browser emulation from the
' installed Internet Explorer version, loads market data on a background worker, then opens the
' main form. Load first calls svcCheck, then verifies the license and starts Timer1 and
' BackgroundWorker1. The worker signals progress to the timer through k, and RunWorkerCompleted
' picks Form13 or Form1 from the license state, the module and svcversion. The single XmlDocument
' xd is reloaded in turn with settings.xml, index.xml and settings.xml again, so each use reads
' only the file it has just loaded.
Imports System.Xml
Imports System.IO
Imports Microsoft.Win32
Public Class Splashscreen
    ''' <summary>
    ''' j counts progress-bar ticks. k is the worker status read by the timer: 0 still loading, 1
    ''' data loaded, 2 failed, 3 fallback data via NoYahoo. svcversion holds the browser major
    ''' version times 1000. indsym and indnam hold parallel index symbols and names.
    ''' </summary>
    Dim j = 0, k = 0, indsym As New ArrayList, indnam As New ArrayList, xd As New XmlDocument, svcversion = 0, activemodule As String
    ''' <summary>
    ''' Any exception in the license or XML steps shows a fatal message and ends the process; End
    ''' statements reached inside the Try stop the program directly.
    ''' </summary>
    Private Sub Splashscreen_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim mycount As String
            ' svcCheck must run first because the revision below and the form choice on completion
            ' both depend on svcversion.
            svcCheck()
            If svcversion > 8000 Then
                verify.revision = 2
            Else
                verify.revision = 1
            End If
            Dim licfile As String = verify.licfile
            If System.IO.File.Exists(licfile) = True Then
                Dim obj As Object = verify.ReadfromConfig()
                Dim i2 As Integer = 0
                Dim sarray As String()
                ' The config text is a ";"-separated token list in which the token after "serial"
                ' is the serial; with no such token mycount stays empty and the trial path is
                ' taken.
                sarray = obj.Split(";")
                Dim word As String
                For Each word In sarray
                    If word = "serial" Then
                        mycount = sarray(i2 + 1)
                        Exit For
                    End If
                    i2 = i2 + 1
                Next
                If mycount = "" Then
                    ' The pair's Key is a status (1 valid, 0 retry, anything else fatal) and its
                    ' Value is the number of trial days remaining, shown only when under 10.
                    Dim retval = verify.trial(verify.trialperiod, 0, 0, 0)
                    Dim rowPair As KeyValuePair(Of Integer, Integer) = retval
                    If rowPair.Key = 1 Then
                        If rowPair.Value < 10 Then
                            MsgBox(CStr(rowPair.Value) & " days remaining in trial.", vbInformation)
                        End If
                        verify.active = 0
                        verify.trialremaining = rowPair.Value
                    ElseIf rowPair.Key = 0 Then
                        ' The same trial call is retried with the last argument 1; if it still
                        ' does not return 1, Form16 replaces the splash and loading stops here.
                        Dim retval1 = verify.trial(verify.trialperiod, 0, 0, 1)
                        rowPair = retval1
                        If rowPair.Key = 1 Then
                            MsgBox(CStr(rowPair.Value) & " days remaining in trial.", vbInformation)
                            verify.active = 0
                            verify.trialremaining = rowPair.Value
                        Else
                            Form16.Show()
                            Me.Close()
                            Return
                        End If
                    Else
                        MsgBox("Unable to verify license. This application needs to close.", vbCritical)
                        End
                    End If
                    If verify.message <> "" Then
                        MsgBox(verify.message, vbInformation, "Message from server")
                    End If
                Else
                    ' Same status scheme as the trial check, but Value is a message string shown
                    ' when the retry with last argument 1 fails.
                    Dim retval = verify.license(mycount, 1, 0, 0)
                    Dim rowPair As KeyValuePair(Of Integer, String) = retval
                    If rowPair.Key = 0 Then
                        Dim retval1 = verify.license(mycount, 1, 0, 1)
                        rowPair = retval1
                        If rowPair.Key = 1 Then
                            verify.active = 1
                        Else
                            MsgBox(rowPair.Value, vbExclamation)
                            End
                        End If
                    ElseIf rowPair.Key = 1 Then
                        verify.active = 1
                    Else
                        MsgBox("Unable to verify license. This application needs to close.", vbCritical)
                        End
                    End If
                    ' Only the first non-empty server message is shown, checked in the order
                    ' message, usermessage, productmessage.
                    If verify.message <> "" Then
                        MsgBox(verify.message, vbInformation, "Message from server")
                    ElseIf verify.usermessage <> "" Then
                        MsgBox(verify.usermessage, vbInformation, "Message from server")
                    ElseIf verify.productmessage <> "" Then
                        MsgBox(verify.productmessage, vbInformation, "Message from server")
                    End If
                End If
            Else
                MsgBox("Some files are missing, This program needs to close.", vbCritical)
                End
            End If
            Label1.BackColor = Color.FromArgb(238, 214, 116)
            PictureBox1.Visible = False
            ' The bar starts empty and Timer1_Tick grows it as a fraction of PictureBox1's width,
            ' which still has a width although PictureBox1 is hidden.
            PictureBox2.Width = 0
            PictureBox2.BackColor = Color.Red
            Timer1.Enabled = True
            Timer1.Interval = 50
            ' Every YAHOO element adds a symbol and name; a DEFAULT element, if any, replaces the
            ' whole list with its first entry, and the worker later uses only indsym(0).
            xd.Load("index.xml")
            Dim xnl As XmlNodeList
            xnl = xd.GetElementsByTagName("YAHOO")
            For Each xn As XmlNode In xnl
                indsym.Add(xn.Item("symbol").InnerText)
                indnam.Add(xn.Item("name").InnerText)
            Next
            xnl = xd.GetElementsByTagName("DEFAULT")
            If xnl.Count > 0 Then
                indsym.Clear()
                indnam.Clear()
                Dim xn As XmlNode = xnl(0)
                indsym.Add(xn.Item("symbol").InnerText)
                indnam.Add(xn.Item("name").InnerText)
            End If
            ' The worker starts only after indsym is filled, since DoWork reads indsym(0).
            BackgroundWorker1.WorkerSupportsCancellation = True
            BackgroundWorker1.RunWorkerAsync()
        Catch ex As Exception
            MsgBox("Error loading some required files. This application needs to close.", vbCritical)
            End
        End Try
    End Sub
    ''' <summary>
    ''' Advanced is checked after Basic, so it wins when both report 1; if neither does, the result
    ''' stays Nothing and the completion handler treats that as an error.
    ''' </summary>
    Public Function modulecheck()
        Try
            If verify.modules("Basic") = 1 Then
                activemodule = "Basic"
            End If
            If verify.modules("Advanced") = 1 Then
                activemodule = "Advanced"
            End If
            modulecheck = activemodule
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Derives svcversion from the major version number: the 64-bit registry view first, then
    ''' Wow6432Node, then a settings.xml override when the value is below 9000. All failures are
    ''' swallowed, leaving svcversion at 0 or its last value.
    ''' </summary>
    Public Function svcCheck()
        Try
            Dim AppName As String = "LorveRio"
            Dim key As RegistryKey
            Try
                key = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Internet Explorer", False)
                Dim svcversionstr As Object = key.GetValue("svcVersion", "")
                Dim version As Object = key.GetValue("version", "")
                ' svcVersion is preferred over version; e.g. "11.0.9600" keeps the text before the
                ' first dot, "11", which gives 11000.
                If svcversionstr <> "" Then
                    If svcversionstr.IndexOf(".") = -1 Then
                        svcversion = svcversionstr * 1000
                    Else
                        Dim pointindex = svcversionstr.IndexOf(".")
                        svcversion = (svcversionstr.Substring(0, pointindex)) * 1000
                    End If
                ElseIf version <> "" Then
                    If version.IndexOf(".") = -1 Then
                        svcversion = version * 1000
                    Else
                        Dim pointindex = version.IndexOf(".")
                        svcversion = (version.Substring(0, pointindex)) * 1000
                    End If
                End If
                key.Close()
            Catch ex As Exception
            End Try
            If svcversion = 0 Then
                Try
                    key = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Wow6432Node\Microsoft\Internet Explorer", False)
                    Dim svcversionstr As Object = key.GetValue("svcVersion", "")
                    Dim version As Object = key.GetValue("version", "")
                    If svcversionstr <> "" Then
                        If svcversionstr.IndexOf(".") = -1 Then
                            svcversion = svcversionstr * 1000
                        Else
                            Dim pointindex = svcversionstr.IndexOf(".")
                            svcversion = (svcversionstr.Substring(0, pointindex)) * 1000
                        End If
                    ElseIf version <> "" Then
                        If version.IndexOf(".") = -1 Then
                            svcversion = version * 1000
                        Else
                            Dim pointindex = version.IndexOf(".")
                            svcversion = (version.Substring(0, pointindex)) * 1000
                        End If
                    End If
                    key.Close()
                Catch ex As Exception
                End Try
            End If
            ' A BROWSER_EMULATION node in settings.xml replaces any value below 9000, including a
            ' detected 8000.
            If svcversion < 9000 Then
                Try
                    xd.Load("settings.xml")
                    Dim xnl As XmlNodeList
                    xnl = xd.GetElementsByTagName("BROWSER_EMULATION")
                    If xnl.Count > 0 Then
                        Dim xn As XmlNode = xnl(0)
                        svcversion = xn.Item("svcVersion").InnerText
                    End If
                Catch ex As Exception
                End Try
            End If
            ' Registers the executable's file name under FEATURE_BROWSER_EMULATION with svcversion
            ' as a DWORD, so hosted WebBrowser controls emulate that IE version.
            If svcversion > 8000 Then
                AppName = System.IO.Path.GetFileName(System.Reflection.Assembly.GetEntryAssembly.Location)
                Try
                    Using regKey As Microsoft.Win32.RegistryKey = _
                My.Computer.Registry.CurrentUser.OpenSubKey( _
                "Software\Microsoft\Internet Explorer\Main\FeatureControl\FEATURE_BROWSER_EMULATION", True)
                        ' OpenSubKey returns Nothing when the key is absent, so SetValue throws
                        ' and the empty Catch skips that registry write.
                        regKey.SetValue(AppName, svcversion, Microsoft.Win32.RegistryValueKind.DWord)
                    End Using
                Catch ex As Exception
                End Try
                ' The machine-wide Wow6432Node key needs write access there; if opening or writing
                ' fails, only the per-user entry may have been set.
                Try
                    Using regKey As Microsoft.Win32.RegistryKey = _
    My.Computer.Registry.LocalMachine.OpenSubKey( _
    "Software\Wow6432Node\Microsoft\Internet Explorer\Main\FeatureControl\FEATURE_BROWSER_EMULATION", True)
                        regKey.SetValue(AppName, svcversion, Microsoft.Win32.RegistryValueKind.DWord)
                    End Using
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Runs every Interval ms on the UI thread and animates the bar from the worker status in k.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            Dim j2 As Double
            ' While connected or on fallback, each tick adds 5 ms to Interval, which shrinks j2
            ' and makes each tick fill a larger share.
            If k = 1 Then
                Label1.Text = "Connected!"
                Timer1.Interval = Timer1.Interval + 5
            ElseIf k = 2 Then
                ' A failed load stops the timer here, before any further drawing.
                Timer1.Stop()
            ElseIf k = 3 Then
                noYahoodata = True
                Label1.Text = "Yahoo not connecting!"
                Timer1.Interval = Timer1.Interval + 5
            End If
            ' Width works out to Width1 * j * Interval / 12500; at 50 ms it fills after 250 ticks.
            j2 = 12500 / Timer1.Interval
            If PictureBox2.Width < PictureBox1.Width Then
                ' Example: with width 300, j = 100 and Interval 50, j2 = 250, so the bar becomes
                ' 120 wide.
                PictureBox2.Width = PictureBox1.Width * (j / j2)
                ' i3 = 420 times the fill ratio. Below 240 (about 57% full) the colour runs red to
                ' orange; above it, green stays 240 and red falls to 40 when full.
                Dim i3 As Double = (2 * ((PictureBox2.Width / PictureBox1.Width)) * 210)
                If i3 < 240 Then
                    PictureBox2.BackColor = Color.FromArgb(250, i3, 0)
                Else
                    PictureBox2.BackColor = Color.FromArgb(250 - (i3 * 0.5), 240, 0)
                End If
                j = j + 1
            ElseIf k = 1 Then
                Timer1.Stop()
            ElseIf k = 3 Then
                Timer1.Stop()
            Else
                Label1.Text = "Please wait.."
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sets shared globals, fetches data for the first index symbol and builds every indicator in
    ''' sequence; on total failure it shows a message and ends the process.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Try
            period = 850
            If IsFontInstalled("Wingdings 3") Then
                havewings = 1
            Else
                havewings = 0
            End If
            ' The cookie read is kept in a local that is never read again.
            Dim cookieread = getCookies()
            ' A result of 200 means success; otherwise the partner source is tried for two years
            ' of daily bars.
            Dim index1 As Object = ichart.YahooAPI(indsym(0), 75, 1)
            If index1 <> 200 Then
                yahooresponse = False
                index1 = ichart.YahooPartner(indsym(0), "2y", "1d")
            End If
            If index1 = 200 Then
                k = 1
            End If
            ' Only a licensed user gets the NoYahoo fallback, and k = 3 is set whatever it
            ' returns.
            If index1 <> 200 And verify.active = 1 Then
                index1 = NoYahoo()
                k = 3
            End If
            ' MovingAverage.create(12) runs before the EMA list is built and create(26) after it,
            ' so this order is kept.
            If index1 = 200 Then
                MovingAverage.Ema12Values.Clear()
                MovingAverage.create(12)
                Try
                    xd.Load("settings.xml")
                    ' Custom EMA periods are used only when exactly one EODcharts node exists;
                    ' zero or several nodes, or any read error, fall back to 12 and 26.
                    Dim symnode As XmlNodeList = xd.SelectNodes("settings/YAHOO/EODcharts")
                    Dim count As Integer = symnode.Count
                    If count = 1 Then
                        Dim mnode As XmlNode = symnode(0)
                        MovingAverage.emalist.Clear()
                        MovingAverage.createall(CInt(mnode.Item("ema1").InnerText), 0)
                        MovingAverage.createall(CInt(mnode.Item("ema2").InnerText), ichart.countlist(0))
                    Else
                        MovingAverage.emalist.Clear()
                        MovingAverage.createall(12, 0)
                        MovingAverage.createall(26, ichart.countlist(0))
                    End If
                Catch ex As Exception
                    MovingAverage.emalist.Clear()
                    MovingAverage.createall(12, 0)
                    MovingAverage.createall(26, ichart.countlist(0))
                End Try
                MovingAverage.create(26)
                TradingSimulator.create(50, 25, 5)
                MacdIndicator.create()
                stochastic.create(30, 16)
                RsiCalculator.create(14)
                aroon.create(25)
                MoneyFlowIndex.create(14)
                RocCalculator.create(12)
                chaikin.create(21)
            Else
                ' k = 2 lets the timer stop before the process ends.
                BackgroundWorker1.CancelAsync()
                k = 2
                MsgBox("Unable to connect to the data server. This application needs to close." & vbCrLf & "Either your net connection has failed or your license is not activated.", vbCritical)
                End
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Chooses the next form. A licensed user is routed by module; a trial user only by svcversion.
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        Try
            If verify.active = 1 Then
                modulecheck()
                ' Unlike the trial branch, this check is strictly above 9000, so a value of
                ' exactly 9000 opens Form1.
                If activemodule = "Advanced" Then
                    If svcversion > 9000 Then
                        verify.revision = 2
                        Form13.Show()
                        Me.Close()
                    Else
                        verify.revision = 1
                        ' Form1 shows placeholder trade labels whenever it is opened with revision
                        ' 1.
                        Form1.Label15.Text = "Buy at: N/A"
                        Form1.Label16.Text = "Stop Loss N/A"
                        Form1.Label17.Text = "Hold above N/A"
                        Form1.Show()
                        Me.Close()
                    End If
                ElseIf activemodule = "Basic" Then
                    verify.revision = 1
                    Form1.Label15.Text = "Buy at: N/A"
                    Form1.Label16.Text = "Stop Loss N/A"
                    Form1.Label17.Text = "Hold above N/A"
                    Form1.Show()
                    Me.Close()
                Else
                    MsgBox("Unable to verify module information. This application needs to close!", vbExclamation)
                    Me.Close()
                    End
                End If
            Else
                If svcversion > 8000 Then
                    verify.revision = 2
                    Form13.Show()
                    Me.Close()
                Else
                    verify.revision = 1
                    Form1.Label15.Text = "Buy at: N/A"
                    Form1.Label16.Text = "Stop Loss N/A"
                    Form1.Label17.Text = "Hold above N/A"
                    Form1.Show()
                    Me.Close()
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' When the family is missing, Font substitutes another, so a name that differs from the
    ''' requested one, ignoring case, means the font is not installed.
    ''' </summary>
    Public Shared Function IsFontInstalled(ByVal FontName As String) As Boolean
        Try
            Using TestFont As New Font(FontName, 10)
                Return (String.Compare(FontName, TestFont.Name, StringComparison.InvariantCultureIgnoreCase) = 0)
            End Using
        Catch
            Return False
        End Try
    End Function
End Class
