Imports System.Net
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports System.Management
Imports System.Security.AccessControl
Module verify
    ''' <summary>
    ''' Relative path, so File.Exists and the writers resolve it against the process's current
    ''' working directory, not the executable's folder.
    ''' </summary>
    Public licfile As String = "config.dat"
    ''' <summary>
    ''' Inside trial, the parameter of the same name shadows this field.
    ''' </summary>
    Public trialperiod As Integer = 30
    Public purchaseurl As String = "http://www.vendor.example/Purchase.html"
    ''' <summary>
    ''' Key for XOR-encoding outgoing requests when test is 0; incoming replies use dekey instead.
    ''' </summary>
    Private enkey As String = "ENCRYPT_KEY_HERE"
    Private dekey As String = "DECRYPT_KEY_HERE"
    ''' <summary>
    ''' trial sets trialID from the reply. license sets productversion through an implicit
    ''' conversion, so a non-numeric proversion value throws; it is distinct from the local String
    ''' productversion variables.
    ''' </summary>
    Public trialID, productversion As Integer
    ''' <summary>
    ''' Server text. trial stores it only when timeincrement is 0, while register and license store
    ''' it whenever the reply carries it; usermessage and productmessage are filled only by license.
    ''' </summary>
    Public message As String = ""
    Public usermessage As String = ""
    Public productmessage As String = ""
    Public active As Integer = 0
    Public trialremaining As Integer = 0
    ''' <summary>
    ''' Appended as the last group of the version string sent to the server, e.g. version 2.1.5 with
    ''' revision 0 gives "2150".
    ''' </summary>
    Public revision As Integer = 0

    ''' <summary>
    ''' Returns the MAC of the first adapter whose IPEnabled flag is true, with colons stripped
    ''' ("00:1A:2B:3C:4D:5E" becomes "001A2B3C4D5E"). It returns an empty string if no adapter
    ''' qualifies, and Nothing if WMI throws, which callers' = "" tests also treat as empty.
    ''' </summary>
    Public Function GetMACAddress() As String
        Dim mc As System.Management.ManagementClass
        Dim moc As System.Management.ManagementObjectCollection
        Dim mo As System.Management.ManagementObject
        Dim macAddress As String = String.Empty
        Try
            mc = New System.Management.ManagementClass("Win32_NetworkAdapterConfiguration")
            moc = mc.GetInstances
            For Each mo In moc
                If (macAddress = String.Empty) Then
                    If (CBool(mo("IPEnabled")) = True) Then macAddress = mo("MacAddress").ToString
                End If
                ' Every enumerated object is disposed, including those visited after a MAC has
                ' been found.
                mo.Dispose()
            Next
            macAddress = macAddress.Replace(":", "")
            Return macAddress
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Uses late-bound COM to find the drive of the application's base directory and returns its
    ''' serial as hex. A drive that isn't ready yields Hex(-1L), sixteen F characters, and any
    ''' failure returns Nothing.
    ''' </summary>
    Public Function GetDriveSerialNumber() As String
        Dim objFSO, objDrive As Object
        Dim nDriveSno As Long

        Try
            objFSO = CreateObject("Scripting.FileSystemObject")
            objDrive = objFSO.GetDrive(objFSO.GetDriveName(System.AppDomain.CurrentDomain.BaseDirectory))

            If objDrive.IsReady Then
                ' CLng widens to Long, so a negative serial is printed by Hex at Long width.
                nDriveSno = CLng(objDrive.SerialNumber)
            Else
                nDriveSno = -1
            End If
            objDrive = Nothing
            objFSO = Nothing

            GetDriveSerialNumber = Hex(nDriveSno)
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Takes the ProcessorId of the first processor instance; if that property is Nothing, ToString
    ''' throws and the function returns Nothing.
    ''' </summary>
    Public Function getCPU_ID() As String
        'Processors Serial numbers
        Dim ProcessorID As String
        Try
            ProcessorID = String.Empty
            Dim mc As System.Management.ManagementClass
            Dim moc As System.Management.ManagementObjectCollection
            Dim mo As System.Management.ManagementObject

            mc = New System.Management.ManagementClass("Win32_Processor")
            moc = mc.GetInstances

            For Each mo In moc
                If (ProcessorID = String.Empty) Then
                    ProcessorID = mo.Properties("ProcessorId").Value.ToString()
                End If
            Next
            Return ProcessorID
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' XORs each UTF-8 byte of Text with the key bytes in rotation, then Base64-encodes the result.
    ''' b wraps to 0 after the key's last index, so a 5-byte text with a 3-byte key uses key bytes
    ''' 0,1,2,0,1. An empty key makes K_Bytes(0) throw and returns Nothing, and an empty text
    ''' returns an empty Base64 string.
    ''' </summary>
    Private Function CipherEncrypt(ByVal Text As String, ByVal Key As String) _
       As String
        Dim t, k, b As Long
        Try
            Dim T_Bytes() As Byte = Encoding.UTF8.GetBytes(Text)
            Dim K_Bytes() As Byte = Encoding.UTF8.GetBytes(Key)
            t = UBound(T_Bytes)
            k = UBound(K_Bytes)
            b = 0
            For i As Long = 0 To t
                T_Bytes(i) = T_Bytes(i) Xor K_Bytes(b)
                If b < k Then
                    b = b + 1
                Else
                    b = 0
                End If
            Next
            Return Convert.ToBase64String(T_Bytes)
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Mirror of CipherEncrypt: Base64-decode, then XOR with the same rotation. The result is read
    ''' as ASCII, so only 7-bit content comes back unchanged; input that is not valid Base64 returns
    ''' Nothing.
    ''' </summary>
    Private Function CipherDecrypt(ByVal Text As String, ByVal Key As String) _
        As String
        Dim t, k, b As Long
        Try
            Dim T_Bytes() As Byte = Convert.FromBase64String(Text)
            Dim K_Bytes() As Byte = Encoding.UTF8.GetBytes(Key)
            t = UBound(T_Bytes)
            k = UBound(K_Bytes)
            b = 0
            For i As Long = 0 To t
                T_Bytes(i) = T_Bytes(i) Xor K_Bytes(b)
                If b < k Then
                    b = b + 1
                Else
                    b = 0
                End If
            Next
            Return Encoding.ASCII.GetString(T_Bytes, 0, T_Bytes.Length)
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Plain Base64 without a key, used for the test = 1 exchange.
    ''' </summary>
    Private Function CipherEncrypt64(ByVal Text As String) As String
        Try
            Dim T_Bytes() As Byte = Encoding.UTF8.GetBytes(Text)
            Return Convert.ToBase64String(T_Bytes)
        Catch ex As Exception
        End Try
    End Function

    Private Function CipherDecrypt64(ByVal Text As String) As String
        Try
            Dim T_Bytes() As Byte = Convert.FromBase64String(Text)
            Return Encoding.ASCII.GetString(T_Bytes, 0, T_Bytes.Length)
        Catch ex As Exception
        End Try
    End Function

    Private Function UnixTimestampToDateTime(ByVal _UnixTimeStamp As Long) As DateTime
        Return New DateTime(1970, 1, 1, 0, 0, 0).AddSeconds(_UnixTimeStamp)
    End Function

    ''' <summary>
    ''' Whole seconds since 1970-01-01 with no time-zone conversion, so a local time is counted as
    ''' given; 1970-01-01 00:00:10 gives 10.
    ''' </summary>
    Private Function DateTimeToUnixTimestamp(ByVal _DateTime As DateTime) As Long
        Return CLng(_DateTime.Subtract(New DateTime(1970, 1, 1, 0, 0, 0)).TotalSeconds)
    End Function

    ''' <summary>
    ''' Builds a zero-padded "year-MM-dd HH:mm:ss" string from the current UTC time, e.g. month 3
    ''' becomes "03". The implicit Integer-to-String assignments make the Length checks possible.
    ''' </summary>
    Private Function getlastdate()
        Try
            Dim now2 As DateTime = Now.ToUniversalTime
            Dim month As String = now2.Month
            Dim day As String = now2.Day
            Dim hour As String = now2.Hour
            Dim minute As String = now2.Minute
            Dim second As String = now2.Second
            Dim dtime As String
            If month.Length = 1 Then month = month.Insert(0, "0")
            If day.Length = 1 Then day = day.Insert(0, "0")
            If hour.Length = 1 Then hour = hour.Insert(0, "0")
            If minute.Length = 1 Then minute = minute.Insert(0, "0")
            If second.Length = 1 Then second = second.Insert(0, "0")
            dtime = now2.Year & "-" & month & "-" & day & " " & hour & ":" & minute & ":" & second
            Return dtime
        Catch ex As Exception


        End Try
    End Function

    ''' <summary>
    ''' POSTs "encry=" plus the payload as a form body and returns the first line of the reply. The
    ''' string "null" stands for every failure: a non-200 status, a timeout after 35 seconds, or any
    ''' exception.
    ''' </summary>
    Private Function authorize(ByVal encry As String)
        Dim encoding As New System.Text.ASCIIEncoding()
        Dim byte1() As Byte
        Dim resp As String
        Dim statuscode As Integer = 0
        Try
            Dim verifysite = "https://www.vendor.example/cgi-bin/verify.cgi"
            ' These ServicePointManager settings are process-wide, so they also apply to any later
            ' web request in the application.
            System.Net.ServicePointManager.Expect100Continue = True
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
            Dim parameters As String = "encry=" & encry
            Dim myWebRequest As HttpWebRequest = DirectCast(WebRequest.Create(verifysite), HttpWebRequest)
            myWebRequest.Referer = "http://www2.vendor.example/"
            byte1 = encoding.GetBytes(parameters)
            myWebRequest.Method = "POST"
            myWebRequest.ContentType = "application/x-www-form-urlencoded"
            myWebRequest.ContentLength = byte1.Length
            myWebRequest.UserAgent = "Mozilla/5.0 (Windows NT 5.1; rv:2.0.1) Gecko/20100101 Firefox/4.0.1"
            myWebRequest.Accept = "*/*"
            ' Setting Proxy to Nothing bypasses the system proxy and connects directly.
            myWebRequest.Proxy = Nothing
            myWebRequest.Timeout = 35000
            Dim posting As Stream = myWebRequest.GetRequestStream()
            posting.Write(byte1, 0, byte1.Length)
            posting.Close()
            ' GetResponse throws for error statuses, which land in the Catch, so only non-error
            ' codes other than 200 reach the else branch below.
            Dim myWebResponse As HttpWebResponse = DirectCast(myWebRequest.GetResponse(), HttpWebResponse)
            If Not (myWebResponse Is Nothing) Then
                statuscode = myWebResponse.StatusCode
            End If
            If statuscode = 200 Then
                ' Only the first line is read; an empty body makes resp Nothing.
                resp = New StreamReader(myWebResponse.GetResponseStream).ReadLine()
                ' The response is never closed, so Abort is what releases the connection.
                myWebRequest.Abort()
                Return resp
            Else
                myWebRequest.Abort()
                Return "null"
            End If
        Catch ex As Exception
            Return "null"
        End Try

    End Function

    ''' <summary>
    ''' Returns a KeyValuePair(Of Integer, Integer) as Object. Key 1 means the trial is usable, with
    ''' Value as days remaining; key 0 carries a code: 0 no identifiers or product name, 1 no reply,
    ''' 2 minute limit reached, 3 days used up, 4 status 1, 5 identifier mismatch, 6 bonus expired,
    ''' 7 exception, 8 negative days, 9 save failed. The initial (0,-1) survives when no branch
    ''' matches, e.g. trialstatus 2.
    ''' </summary>
    Public Function trial(ByVal trialperiod As Integer, ByVal timeincrement As Integer, Optional ByVal timelimit As Integer = 0, Optional ByVal test As Integer = 0)
        Try
            Dim output As New KeyValuePair(Of Integer, Integer)(0, -1)
            Dim productname As String = My.Application.Info.ProductName
            Dim productversion As String = My.Application.Info.Version.Major & My.Application.Info.Version.Minor &
          My.Application.Info.Version.Build & revision
            Dim chipID As String = getCPU_ID()
            Dim diskserial As String = GetDriveSerialNumber()
            Dim mac As String = GetMACAddress()
            Dim compname As String = Environment.MachineName
            ' And binds tighter than Or, so this reads (all three identifiers empty) Or (no
            ' product name).
            If chipID = "" And diskserial = "" And mac = "" Or productname = "" Then
                output = New KeyValuePair(Of Integer, Integer)(0, 0)
                Return output
            End If

            ' The MAC is sent only as a fallback: any disk or chip ID replaces it with "NULL", and
            ' each empty field is sent as "NULL" so the server's echo can be compared field by
            ' field.
            If diskserial <> "" Or chipID <> "" Then
                mac = "NULL"
            End If
            If diskserial = "" Then
                diskserial = "NULL"
            End If
            If chipID = "" Then
                chipID = "NULL"
            End If

            ' Values are joined unescaped, so a name containing & or = would change how the fields
            ' split.
            Dim realmessage As String = "check=trial&product=" & productname & "&version=" & productversion & "&computername=" & compname & "&chipID=" & chipID & "&driveID=" & diskserial & "&macID=" & mac & "&minsupdate=" & timeincrement & "&trialperiod=" & trialperiod


            Dim encry As String
            Dim decry As String
            Dim response As String
            ' test picks the encoding and is prefixed as a digit, e.g. "0" plus the Base64 text.
            ' Any value other than 0 or 1 leaves decry Nothing, so Split throws below and the
            ' result is code 7.
            If test = 0 Then
                encry = CipherEncrypt(realmessage, enkey)
                encry = test & encry
                response = authorize(encry)
                decry = CipherDecrypt(response, dekey)
            ElseIf test = 1 Then
                encry = CipherEncrypt64(realmessage)
                encry = test & encry
                response = authorize(encry)
                decry = CipherDecrypt64(response)
            End If
            If decry = "null" Then
                output = New KeyValuePair(Of Integer, Integer)(0, 1)
                Return output
            End If
            Dim I As Integer = 0
            Dim verStr As String
            Dim diskstatus As String
            Dim chipstatus As String
            Dim macstatus As String
            Dim trialstatus As Integer
            Dim minsused As Integer
            Dim daysused As Integer
            Dim lastU As Integer
            Dim bonusU As Integer
            Dim firstU As Integer
            Dim wrtns As Integer
            Dim strng() As String = decry.Split(";"c)
            For Each itm In strng
                Select Case itm
                    Case "sendback"
                        verStr = strng(I + 1)
                    Case "trialID"
                        trialID = strng(I + 1)
                    Case "chipID"
                        chipstatus = strng(I + 1)
                    Case "driveID"
                        diskstatus = strng(I + 1)
                    Case "macID"
                        macstatus = strng(I + 1)
                    Case "firstUTC"
                        firstU = strng(I + 1)
                    Case "bonusUTC"
                        bonusU = strng(I + 1)
                    Case "lastUTC"
                        lastU = strng(I + 1)
                    Case "daysused"
                        daysused = strng(I + 1)
                    Case "minsused"
                        minsused = strng(I + 1)
                    Case "status"
                        trialstatus = strng(I + 1)
                    Case "message"
                        ' Only the call with timeincrement 0 overwrites the shared message.
                        If timeincrement = 0 Then
                            message = strng(I + 1)
                        End If
                End Select
                I = I + 1
            Next
            ' daysused is already an Integer, so only the negative test can fire here.
            If Not IsNumeric(daysused) Or daysused < 0 Then
                output = New KeyValuePair(Of Integer, Integer)(0, 8)
                Return output
            End If
            ' The server must echo all three identifiers exactly as sent, including the "NULL"
            ' substitutions.
            If chipID = chipstatus And diskserial = diskstatus And mac = macstatus Then
                If trialstatus = 0 Then
                    ' With period 30, daysused 12 and no bonus the result is (1,18). With
                    ' timelimit 60, minsused 60 gives (0,2) instead.
                    If daysused < trialperiod And bonusU = 0 Then
                        Dim remaining = trialperiod - daysused
                        If timelimit = 0 Then
                            output = New KeyValuePair(Of Integer, Integer)(1, remaining)
                        ElseIf minsused < timelimit Then
                            output = New KeyValuePair(Of Integer, Integer)(1, remaining)
                        Else
                            output = New KeyValuePair(Of Integer, Integer)(0, 2)
                        End If
                    ElseIf daysused >= trialperiod And bonusU = 0 Then
                        output = New KeyValuePair(Of Integer, Integer)(0, 3)
                    ElseIf daysused >= trialperiod And bonusU > 0 Then
                        If lastU < bonusU Then
                            ' bonusU and lastU are seconds, so a gap of 200000 gives 200000/86400
                            ' ≈ 2.31, truncated to 2, plus 1, for 3 days.
                            Dim remaining = Math.Truncate((bonusU - lastU) / (60 * 60 * 24)) + 1
                            output = New KeyValuePair(Of Integer, Integer)(1, remaining)
                        Else
                            output = New KeyValuePair(Of Integer, Integer)(0, 6)
                        End If
                    End If
                ElseIf trialstatus = 1 Then
                    output = New KeyValuePair(Of Integer, Integer)(0, 4)
                End If
            Else
                output = New KeyValuePair(Of Integer, Integer)(0, 5)
            End If
            ' Local clock time truncated to whole seconds.
            Dim currdate = New DateTime(Now.Year, Now.Month, Now.Day, Now.Hour, Now.Minute, Now.Second)
            ' Under implicit conversion the ToString result is parsed back to a DateTime using the
            ' current culture before being counted.
            Dim unixtime As Integer = DateTimeToUnixTimestamp(currdate.ToString)
            ' Saved record: trialID, an empty serial (the doubled semicolon), computer name,
            ' lastUTC and trialstatus. modules later reads lastUTC from it.
            Dim msg As String = "trialID" & ";" & trialID & ";" & "serial" & ";" & ";" & "computer" & ";" & compname & ";" & "lastUTC" & ";" & unixtime & ";" & "trialstatus" & ";" & trialstatus
            ' Saved whatever the outcome above; a failed save replaces any result with code 9.
            wrtns = WritetoConfig(msg)
            If wrtns = 0 Then
                output = New KeyValuePair(Of Integer, Integer)(0, 9)
            End If
            Return output
        Catch ex As Exception
            Dim output As New KeyValuePair(Of Integer, Integer)(0, 7)
            Return output
        End Try
    End Function

    ''' <summary>
    ''' Sends serial and password and returns a KeyValuePair(Of Integer, String) as Object: key 1
    ''' with the server's sendback text on success, or key 0 with a message. Only a full identifier
    ''' match saves the decoded reply to licfile.
    ''' </summary>
    Public Function register(ByVal serial As String, ByVal password As String, ByVal test As Integer)
        Try
            Dim output As New KeyValuePair(Of Integer, String)(0, "Unable to verify license. This program needs to close.")
            Dim productname As String = My.Application.Info.ProductName
            Dim productversion As String = My.Application.Info.Version.Major & My.Application.Info.Version.Minor &
       My.Application.Info.Version.Build & revision

            Dim chipID As String = getCPU_ID()
            Dim diskserial As String = GetDriveSerialNumber()
            Dim mac As String = GetMACAddress()
            Dim compname As String = Environment.MachineName
            If chipID = "" And diskserial = "" And mac = "" Or productname = "" Then
                output = New KeyValuePair(Of Integer, String)(0, "Unable to complete activation on this computer.")
                Return output
            End If
            ' Same identifier fallback as in trial: the MAC is kept only when neither disk nor
            ' chip ID was found.
            If diskserial <> "" Or chipID <> "" Then
                mac = "NULL"
            End If
            If diskserial = "" Then
                diskserial = "NULL"
            End If
            If chipID = "" Then
                chipID = "NULL"
            End If

            Dim realmessage As String = "check=register&product=" & productname & "&version=" & productversion & "&computername=" & compname & "&chipID=" & chipID & "&driveID=" & diskserial & "&macID=" & mac & "&serial=" & serial & "&password=" & password

            Dim encry As String
            Dim decry As String
            Dim response As String


            ' Same encoding switch as trial; a test other than 0 or 1 ends in the Catch message.
            If test = 0 Then
                encry = CipherEncrypt(realmessage, enkey)
                encry = test & encry
                response = authorize(encry)
                decry = CipherDecrypt(response, dekey)
            ElseIf test = 1 Then
                encry = CipherEncrypt64(realmessage)
                encry = test & encry
                response = authorize(encry)
                decry = CipherDecrypt64(response)
            End If

            If decry = "null" Then
                output = New KeyValuePair(Of Integer, String)(0, "Unable to complete activation. Please check your internet connection and try again.")
                Return output
            End If

            Dim wrtns As Integer
            Dim I As Integer = 0
            Dim msgnew As String
            Dim cusstatus As Integer
            Dim compstatus As Integer
            Dim expirationUTC As Integer
            Dim diskstatus As String
            Dim chipstatus As String
            Dim macstatus As String
            Dim strng() As String = decry.Split(";"c)
            For Each itm In strng
                Select Case itm
                    Case "sendback"
                        msgnew = strng(I + 1)
                    Case "cusstatus"
                        cusstatus = strng(I + 1)
                    Case "compstatus"
                        compstatus = strng(I + 1)
                    Case "serial"
                        ' serial is ByVal, so overwriting it from the reply does not change the
                        ' caller's value.
                        serial = strng(I + 1)
                    Case "chipID"
                        chipstatus = strng(I + 1)
                    Case "driveID"
                        diskstatus = strng(I + 1)
                    Case "macID"
                        macstatus = strng(I + 1)
                    Case "expirationUTC"
                        expirationUTC = strng(I + 1)
                    Case "message"
                        message = strng(I + 1)
                End Select
                I = I + 1
            Next
            ' A missing sendback leaves msgnew Nothing, which VB compares equal to "".
            If msgnew = "" Then
                output = New KeyValuePair(Of Integer, String)(0, "Server response error. Unable to complete activation.")
                Return output
            End If
            ' A status of 1 or -1 in either field returns the server's own text as a failure; any
            ' other non-zero value falls to the "disabled" branch.
            If cusstatus = 1 Or cusstatus = -1 Or compstatus = 1 Or compstatus = -1 Then
                output = New KeyValuePair(Of Integer, String)(0, msgnew)
                Return output
            End If
            If cusstatus = 0 And compstatus = 0 Then
                If chipID = chipstatus And diskserial = diskstatus And mac = macstatus Then
                    output = New KeyValuePair(Of Integer, String)(1, msgnew)
                Else
                    output = New KeyValuePair(Of Integer, String)(0, "Unable to complete activation. Not able to identify this PC.")
                    Return output
                End If
            Else
                output = New KeyValuePair(Of Integer, String)(0, "Unable to complete activation. This license is disabled.")
                Return output
            End If
            ' The whole decoded reply is persisted, so later modules lookups search this reply's
            ' keys.
            wrtns = WritetoConfig(decry)
            If wrtns = 0 Then
                output = New KeyValuePair(Of Integer, String)(0, "Unable to complete activation. License file not created.")
            End If
            Return output
        Catch ex As Exception
            Dim output As New KeyValuePair(Of Integer, String)(0, "Unable to complete activation. Server response error.")
            Return output
        End Try
    End Function

    ''' <summary>
    ''' Same exchange as register, but it reports run and minute counts instead of a password and
    ''' also collects user, product and version messages. A full identifier match returns key 1 with
    ''' the sendback text and saves the reply.
    ''' </summary>
    Public Function license(ByVal serial As String, ByVal countruns As Integer, ByVal countmins As Integer, ByVal test As Integer)

        Try
            Dim output As New KeyValuePair(Of Integer, String)(0, "Unable to verify license. This program needs to close.")
            Dim productname As String = My.Application.Info.ProductName
            Dim productversion As String = My.Application.Info.Version.Major & My.Application.Info.Version.Minor &
            My.Application.Info.Version.Build & revision

            Dim chipID As String = getCPU_ID()
            Dim diskserial As String = GetDriveSerialNumber()
            Dim mac As String = GetMACAddress()
            Dim compname As String = Environment.MachineName


            If chipID = "" And diskserial = "" And mac = "" Or productname = "" Then
                output = New KeyValuePair(Of Integer, String)(0, "Unable to verify license information. This program needs to close.")
                Return output
            End If
            ' Same identifier fallback as in trial and register.
            If diskserial <> "" Or chipID <> "" Then
                mac = "NULL"
            End If
            If diskserial = "" Then
                diskserial = "NULL"
            End If
            If chipID = "" Then
                chipID = "NULL"
            End If

            Dim realmessage As String = "check=verify&product=" & productname & "&version=" & productversion & "&computername=" & compname & "&chipID=" & chipID & "&driveID=" & diskserial & "&macID=" & mac & "&serial=" & serial & "&countruns=" & countruns & "&countmins=" & countmins

            Dim encry As String
            Dim decry As String
            Dim response As String
            If test = 0 Then
                encry = CipherEncrypt(realmessage, enkey)
                encry = test & encry
                response = authorize(encry)
                decry = CipherDecrypt(response, dekey)
            ElseIf test = 1 Then
                encry = CipherEncrypt64(realmessage)
                encry = test & encry
                response = authorize(encry)
                decry = CipherDecrypt64(response)
            End If


            If decry = "null" Then
                output = New KeyValuePair(Of Integer, String)(0, "Unable to verify license. Please check your internet connection and try again.")
                Return output
            End If

            Dim wrtns As Integer
            Dim I As Integer = 0
            Dim msgnew As String
            Dim cusstatus As Integer
            Dim compstatus As Integer
            Dim expirationUTC As Integer
            Dim diskstatus As String
            Dim chipstatus As String
            Dim macstatus As String
            Dim strng() As String = decry.Split(";"c)
            For Each itm In strng
                Select Case itm
                    Case "sendback"
                        msgnew = strng(I + 1)
                    Case "cusstatus"
                        cusstatus = strng(I + 1)
                    Case "compstatus"
                        compstatus = strng(I + 1)
                    Case "serial"
                        serial = strng(I + 1)
                    Case "chipID"
                        chipstatus = strng(I + 1)
                    Case "driveID"
                        diskstatus = strng(I + 1)
                    Case "macID"
                        macstatus = strng(I + 1)
                    Case "expirationUTC"
                        expirationUTC = strng(I + 1)
                    Case "message"
                        message = strng(I + 1)
                    Case "usermessage"
                        usermessage = strng(I + 1)
                    Case "promessage"
                        productmessage = strng(I + 1)
                    Case "proversion"
                        ' Qualified with the module name because the local String productversion
                        ' shadows the field.
                        verify.productversion = strng(I + 1)
                End Select
                I = I + 1
            Next
            If msgnew = "" Then
                output = New KeyValuePair(Of Integer, String)(0, "Server response error. Unable to verify license. Program needs to close")
                Return output
            End If

            If cusstatus = 1 Or cusstatus = -1 Or compstatus = 1 Or compstatus = -1 Then
                output = New KeyValuePair(Of Integer, String)(0, msgnew)
                Return output
            End If
            If cusstatus = 0 And compstatus = 0 Then
                If chipID = chipstatus And diskserial = diskstatus And mac = macstatus Then
                    output = New KeyValuePair(Of Integer, String)(1, msgnew)
                Else
                    ' When the server echoes "NULL" for both disk and chip, only the MAC was
                    ' compared, so a change of network adapter is the likely mismatch.
                    If diskstatus = "NULL" And chipstatus = "NULL" Then
                        output = New KeyValuePair(Of Integer, String)(0, "Unable to verify license for this PC. Please ensure your network hasn't changed.")
                    Else
                        output = New KeyValuePair(Of Integer, String)(0, "Unable to verify license for this PC. This application needs to close.")
                    End If
                    Return output
                End If
            Else
                output = New KeyValuePair(Of Integer, String)(0, "This license is disabled. This application needs to close")
                Return output
            End If
            ' Reached only after a full match with both statuses 0; a failed save replaces the
            ' success result.
            wrtns = WritetoConfig(decry)
            If wrtns = 0 Then
                output = New KeyValuePair(Of Integer, String)(0, "Unable to create license file. This application needs to close.")
            End If
            Return output
        Catch ex As Exception
            Dim output As New KeyValuePair(Of Integer, String)(0, "Unable to verify license. Server response error. Please try later.")
            Return output
        End Try
    End Function

    ''' <summary>
    ''' Looks up the value stored after key name in the saved record and compares it with lastUTC.
    ''' It returns 1 when the value is greater (e.g. 500 against 400), and 0 when the value is 0 or
    ''' absent or not greater. It returns -1 when the file is missing or anything throws, such as a
    ''' non-numeric value.
    ''' </summary>
    Public Function modules(ByVal name As String)
        Dim lastuser As Integer
        Dim lastutc As Integer
        Try
            If IO.File.Exists(licfile) Then
                Dim inputstr As String
                inputstr = ReadfromConfig()
                Dim I As Integer = 0
                For Each itm In inputstr.Split(";"c)
                    Select Case itm
                        Case name
                            ' The record is split again on each match; the value is the element
                            ' after the key, as in trial.
                            lastuser = inputstr.Split(";"c)(I + 1)
                        Case "lastUTC"
                            lastutc = inputstr.Split(";"c)(I + 1)
                    End Select
                    I = I + 1
                Next
                If lastuser = 0 Then
                    modules = 0
                ElseIf lastuser > lastutc Then
                    modules = 1
                Else : modules = 0
                End If
            Else : modules = -1
            End If
        Catch ex As Exception
            modules = -1
        End Try

    End Function

    ''' <summary>
    ''' Encrypts str as ASCII with Rijndael in CBC mode, using a fixed 16-byte key and IV and the
    ''' default PKCS7 padding, and writes it as one Base64 line to licfile. Returns 1 on success and
    ''' 0 on any exception.
    ''' </summary>
    Public Function WritetoConfig(ByVal str As String)
        Try
            Dim FileName As String = licfile
            Dim tKey As RijndaelManaged = New RijndaelManaged
            tKey.Key = System.Text.Encoding.ASCII.GetBytes("FILEKEY_16_CHARS")
            tKey.IV = System.Text.Encoding.ASCII.GetBytes("FILE_IV_16_CHARS")
            tKey.Mode = CipherMode.CBC
            Dim mStream As MemoryStream = New MemoryStream
            Dim tEncryptor As ICryptoTransform = tKey.CreateEncryptor
            Dim tStream As CryptoStream = New CryptoStream(mStream, tEncryptor, CryptoStreamMode.Write)
            Dim btArray As Byte() = System.Text.Encoding.ASCII.GetBytes(str)
            tStream.Write(btArray, 0, btArray.Length)
            ' FlushFinalBlock emits the padded last block; reading mStream before it would lose
            ' the record's tail.
            tStream.FlushFinalBlock()
            Dim encryptByte As Byte() = mStream.ToArray
            mStream.Close()
            tStream.Close()
            Dim toString As String
            toString = Convert.ToBase64String(encryptByte, 0, encryptByte.Length)

            If Not IO.File.Exists(FileName) Then
                Using sw As IO.StreamWriter = IO.File.CreateText(FileName)
                    sw.WriteLine(toString)
                End Using
            Else
                ' This StreamWriter constructor overwrites, so both branches leave exactly one
                ' line in the file.
                Using sw As IO.StreamWriter = New IO.StreamWriter(FileName)
                    sw.WriteLine(toString)
                End Using
            End If
            WritetoConfig = 1
        Catch ex As Exception
            WritetoConfig = 0
        End Try
    End Function

    ''' <summary>
    ''' Reads the last line of licfile and decrypts it with the same key, IV and mode as
    ''' WritetoConfig. It returns Nothing on any failure: a missing or empty file (toRead stays
    ''' Nothing and the Base64 decode throws), bad Base64, or bad padding.
    ''' </summary>
    Public Function ReadfromConfig()
        Dim toRead As String
        Try
            Dim FileName As String = licfile
            ' The fixed file number 1 fails if another legacy FileOpen already holds that number.
            FileOpen(1, FileName, OpenMode.Input)
            ' Each iteration overwrites toRead, so only the final line survives.
            While Not EOF(1)
                toRead = LineInput(1)
            End While
            FileClose(1)
            Dim tKey As RijndaelManaged = New RijndaelManaged
            tKey.Key = System.Text.Encoding.ASCII.GetBytes("FILEKEY_16_CHARS")
            tKey.IV = System.Text.Encoding.ASCII.GetBytes("FILE_IV_16_CHARS")
            tKey.Mode = CipherMode.CBC
            Dim mStream As MemoryStream = New MemoryStream
            Dim tEncryptor As ICryptoTransform = tKey.CreateDecryptor
            Dim tStream As CryptoStream = New CryptoStream(mStream, tEncryptor, CryptoStreamMode.Write)
            Dim decryptStr As String = String.Empty
            ' The inner Finally closes both streams even when decoding or decryption throws; the
            ' outer Catch then supplies the Nothing result.
            Try
                Dim encryptByte As Byte()
                encryptByte = System.Convert.FromBase64String(toRead)
                tStream.Write(encryptByte, 0, encryptByte.Length)
                tStream.FlushFinalBlock()
                Dim encryptDataTemp As Byte()
                encryptDataTemp = mStream.ToArray
                decryptStr = System.Text.Encoding.ASCII.GetString(encryptDataTemp, 0, encryptDataTemp.Length)
            Finally
                mStream.Close()
                tStream.Close()
            End Try
            ReadfromConfig = decryptStr
        Catch ex As Exception
            Exit Function
        End Try
    End Function
End Module
