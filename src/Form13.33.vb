' Rebuilds a data file from a delimited source file, driven by a settings line. RefreshCSV reads
' the settings line from custom.dat or import.dat and loads every line of the source file that the
' line names. It rewrites each row's date and time as digit strings followed by its value columns,
' sorts the rows oldest first and keeps only the newest ones. It then overwrites the data file
' with the settings line plus those rows and starts BackgroundWorker3, or disables Timer5 when no
' row could be parsed. The shared field customindicator picks both the data file and the row
' layout, and any error outside a single row ends the call silently.
Imports System.Net.Sockets
Imports System.IO
Imports System.IO.Ports
Imports Microsoft.Win32
Imports System.Math
Imports MetaLib
Imports System.Net.Mail
Imports System.Management

Partial Public Class Form13
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Always returns Nothing, since no value is ever assigned or returned, so callers see its
    ''' effect only in the rewritten file, BackgroundWorker3 and Timer5. The outer Catch swallows
    ''' every exception, so a failure before the first StreamWriter opens leaves the data file as it
    ''' was.
    ''' </summary>
    Public Function RefreshCSV()
        Try
            ' Column offset of the date field in each source row. It is raised to 2 only in the
            ' default layout and stays 0 for the custom layout, whatever ii is.
            Dim h As Integer = 0
            Dim J As String
            Dim separators() As [String] = {",", ";", "."}
            Dim settingslines As New ArrayList
            Dim sourcelines As New ArrayList
            Dim df As New ArrayList
            ' A positive customindicator selects custom.dat, and zero or a negative value selects
            ' import.dat. The layout choice below tests customindicator = 0, so a negative value
            ' reads import.dat but builds rows with the custom field counts.
            If customindicator > 0 Then
                J = "custom.dat"
            Else
                J = "import.dat"
            End If
            ' FileShare.ReadWrite allows the file to be opened even while another writer still
            ' holds it open.
            Using fs As New FileStream(J, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                Using sr As New StreamReader(fs)
                    While sr.Peek() >= 0
                        settingslines.Add(sr.ReadLine())
                        ' Only the first line of J is read. It holds the settings and is written
                        ' back unchanged as line one below. An empty J makes settingslines(0) throw.
                        Exit While
                    End While
                End Using
            End Using
            ' The settings line is split on commas whatever separator the source uses. Index 1 is
            ' the source path, 3 the separator position, 4 ii, 5 jj and 6 jk. Fewer than seven
            ' fields, or text in 3 to 6 that cannot convert to a number, throws, and the outer
            ' Catch ends the call.
            Dim settingfields() As String = settingslines(0).split(",")
            Dim sourcepath As String = settingfields(1)
            ' Field 3 is a position in separators: 0 is a comma, 1 a semicolon, 2 a full stop. Any
            ' other value throws, and the outer Catch ends the call with nothing written.
            Dim separator As String = separators(settingfields(3))
            ' ii sets the column offset in the default layout and the number of value columns in
            ' the custom layout.
            Dim ii As Integer = settingfields(4)
            ' jj chooses the date format handled by the Select Case blocks. A value outside 0 to 5
            ' matches no Case, so every row is skipped and Timer5 is disabled.
            Dim jj As Integer = settingfields(5)
            ' jk is the largest number of rows kept, counted from the newest end.
            Dim jk As Integer = settingfields(6)
            ' The whole source file is loaded before any row is parsed. A header line is kept only
            ' if its columns happen to parse as a date and time.
            Using fs As New FileStream(sourcepath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                Using sr As New StreamReader(fs)
                    While sr.Peek() >= 0
                        sourcelines.Add(sr.ReadLine())
                    End While
                End Using
            End Using
            ' Default layout: each output row has seven fields, a date string, a time string and
            ' five values. Any error inside the loop, such as a missing column, a short date or a
            ' failed CDate, is caught for that row alone, and the row is left out.
            If customindicator = 0 Then
                ' With ii at 1, two leading columns come before the date, so parsing starts at
                ' column 2.
                If ii = 1 Then
                    h = 2
                End If
                For Each line As Object In sourcelines
                    Try
                        ' The row is split on the separator chosen by settings field 3. A value
                        ' that itself contains that character shifts every later column.
                        Dim rf() As String = line.split(separator)
                        Select Case jj
                            Case 0
                                ' Format 0 reads a slash date "a/b/yyyy" in column h and the time
                                ' in h+1. The output date is the year, then the first part, then
                                ' the second, so "5/3/2021" becomes "20210503".
                                Dim datefield As String = rf(h)
                                Dim dateparts() As String = datefield.Split("/")
                                Dim d As String = dateparts(0)
                                Dim M As String = dateparts(1)
                                Dim Y As String = dateparts(2)
                                Dim timefield As String = rf(h + 1)
                                Dim timeparts() As String = timefield.Split(":")
                                Dim hh As String = timeparts(0)
                                Dim mm As String = timeparts(1)
                                Dim ss
                                ' Seconds are optional, so "9:07" gives ss "00". With four or more
                                ' colon parts ss stays Nothing, and the padding below throws and
                                ' drops the row.
                                If timeparts.Length = 3 Then
                                    ss = timeparts(2)
                                ElseIf timeparts.Length = 2 Then
                                    ss = "00"
                                End If
                                ' Single digits are padded so each date and time has a fixed
                                ' width, which the text comparison of first and last rows depends
                                ' on. Parts of three or more digits are kept as they are.
                                If d.Length = 1 Then d = d.Insert(0, "0")
                                If M.Length = 1 Then M = M.Insert(0, "0")
                                If hh.Length = 1 Then hh = hh.Insert(0, "0")
                                If mm.Length = 1 Then mm = mm.Insert(0, "0")
                                If ss.Length = 1 Then ss = ss.Insert(0, "0")
                                ' CDate throws on text it cannot read as a date. A row with an
                                ' impossible date or time is therefore caught and dropped before
                                ' anything reaches df.
                                Dim parseddate As Date = CDate(Y & "-" & d & "-" & M & " " & hh & ":" & mm & ":" & ss)
                                Dim ds As String = Y & d & M
                                Dim ff As String = (hh & mm & ss)
                                ' Output row: date, time, then columns h+2 to h+6. A row with
                                ' fewer than h+7 columns throws here and is dropped.
                                df.Add(ds & "," & ff & "," & rf(h + 2) & "," & rf(h + 3) & "," & rf(h + 4) & "," & rf(h + 5) & "," & rf(h + 6))
                            Case 1
                                ' Format 1 takes the two leading slash parts in the opposite order
                                ' to format 0, so "3/5/2021" becomes "20210503".
                                Dim datefield As String = rf(h)
                                Dim dateparts() As String = datefield.Split("/")
                                Dim d As String = dateparts(1)
                                Dim M As String = dateparts(0)
                                Dim Y As String = dateparts(2)
                                Dim timefield As String = rf(h + 1)
                                Dim timeparts() As String = timefield.Split(":")
                                Dim hh As String = timeparts(0)
                                Dim mm As String = timeparts(1)
                                Dim ss
                                If timeparts.Length = 3 Then
                                    ss = timeparts(2)
                                ElseIf timeparts.Length = 2 Then
                                    ss = "00"
                                End If
                                If d.Length = 1 Then d = d.Insert(0, "0")
                                If M.Length = 1 Then M = M.Insert(0, "0")
                                If hh.Length = 1 Then hh = hh.Insert(0, "0")
                                If mm.Length = 1 Then mm = mm.Insert(0, "0")
                                If ss.Length = 1 Then ss = ss.Insert(0, "0")
                                Dim parseddate As Date = CDate(Y & "-" & d & "-" & M & " " & hh & ":" & mm & ":" & ss)
                                Dim ds As String = Y & d & M
                                Dim ff As String = (hh & mm & ss)
                                df.Add(ds & "," & ff & "," & rf(h + 2) & "," & rf(h + 3) & "," & rf(h + 4) & "," & rf(h + 5) & "," & rf(h + 6))
                            Case 2
                                ' Format 2 is dash separated with the year first. Only the first
                                ' four characters of the first part are kept, so "2021-5-3"
                                ' becomes "20210503", and a first part shorter than four
                                ' characters throws.
                                Dim datefield As String = rf(h)
                                Dim dateparts() As String = datefield.Split("-")
                                Dim d As String = dateparts(1)
                                Dim M As String = dateparts(2)
                                Dim Y As String = dateparts(0).Substring(0, 4)
                                Dim timefield As String = rf(h + 1)
                                Dim timeparts() As String = timefield.Split(":")
                                Dim hh As String = timeparts(0)
                                Dim mm As String = timeparts(1)
                                Dim ss
                                If timeparts.Length = 3 Then
                                    ss = timeparts(2)
                                ElseIf timeparts.Length = 2 Then
                                    ss = "00"
                                End If
                                If d.Length = 1 Then d = d.Insert(0, "0")
                                If M.Length = 1 Then M = M.Insert(0, "0")
                                If hh.Length = 1 Then hh = hh.Insert(0, "0")
                                If mm.Length = 1 Then mm = mm.Insert(0, "0")
                                If ss.Length = 1 Then ss = ss.Insert(0, "0")
                                Dim parseddate As Date = CDate(Y & "-" & d & "-" & M & " " & hh & ":" & mm & ":" & ss)
                                Dim ds As String = Y & d & M
                                Dim ff As String = (hh & mm & ss)
                                df.Add(ds & "," & ff & "," & rf(h + 2) & "," & rf(h + 3) & "," & rf(h + 4) & "," & rf(h + 5) & "," & rf(h + 6))
                            Case 3
                                ' Format 3 is dash separated with the year last, and the output is
                                ' year, second part, first part. So "5-3-2021" becomes "20210305",
                                ' and the year piece is cut to its first four characters.
                                Dim datefield As String = rf(h)
                                Dim dateparts() As String = datefield.Split("-")
                                Dim d As String = dateparts(1)
                                Dim M As String = dateparts(0)
                                Dim Y As String = dateparts(2).Substring(0, 4)
                                Dim timefield As String = rf(h + 1)
                                Dim timeparts() As String = timefield.Split(":")
                                Dim hh As String = timeparts(0)
                                Dim mm As String = timeparts(1)
                                Dim ss
                                If timeparts.Length = 3 Then
                                    ss = timeparts(2)
                                ElseIf timeparts.Length = 2 Then
                                    ss = "00"
                                End If
                                If d.Length = 1 Then d = d.Insert(0, "0")
                                If M.Length = 1 Then M = M.Insert(0, "0")
                                If hh.Length = 1 Then hh = hh.Insert(0, "0")
                                If mm.Length = 1 Then mm = mm.Insert(0, "0")
                                If ss.Length = 1 Then ss = ss.Insert(0, "0")
                                Dim parseddate As Date = CDate(Y & "-" & d & "-" & M & " " & hh & ":" & mm & ":" & ss)
                                Dim ds As String = Y & d & M
                                Dim ff As String = (hh & mm & ss)
                                df.Add(ds & "," & ff & "," & rf(h + 2) & "," & rf(h + 3) & "," & rf(h + 4) & "," & rf(h + 5) & "," & rf(h + 6))
                            Case 4
                                ' Format 4 uses packed digit strings with no separators. The
                                ' output date is the first eight characters of column h in their
                                ' own order, and the time is the first six characters of column
                                ' h+1. Nothing is padded, and a shorter column throws and drops
                                ' the row.
                                Dim d As String = rf(h)
                                Dim M As String = d.Substring(4, 2)
                                Dim Y As String = d.Substring(6, 2)
                                Dim yearpart As String = d.Substring(0, 4)
                                Dim timefield As String = rf(h + 1)
                                Dim hh As String = timefield.Substring(0, 2)
                                Dim mm As String = timefield.Substring(2, 2)
                                Dim ss As String = timefield.Substring(4, 2)
                                Dim parseddate As Date = CDate(yearpart & "-" & M & "-" & Y & " " & hh & ":" & mm & ":" & ss)
                                Dim ds As String = yearpart & M & Y
                                ' Hh names the same variable as hh, since Visual Basic identifiers
                                ' ignore case.
                                Dim ff As String = Hh & mm & ss
                                df.Add(ds & "," & ff & "," & rf(h + 2) & "," & rf(h + 3) & "," & rf(h + 4) & "," & rf(h + 5) & "," & rf(h + 6))
                            Case 5
                                ' Format 5 keeps date, time and AM/PM in one space-separated
                                ' column, so the value columns start at h+1 instead of h+2.
                                Dim datefield As String = rf(h)
                                ' This Substring throws when the column is shorter than fifteen
                                ' characters, so such rows are dropped before any other step.
                                Dim ampmmm As String = datefield.Substring(13, 2)
                                Dim fieldparts() As String = datefield.Split(" ")
                                Dim d As String = fieldparts(0)
                                Dim dateparts() As String = d.Split("/")
                                ' The three slash parts are written as third, first, second, and
                                ' only the first two are padded. For "5/3/2021 1:07:09 PM" the
                                ' date becomes "20210503" and the time "130709".
                                Dim M As String = dateparts(0)
                                Dim Y As String = dateparts(1)
                                Dim dd As String = dateparts(2)
                                If M.Length = 1 Then M = M.Insert(0, "0")
                                If Y.Length = 1 Then Y = Y.Insert(0, "0")
                                Dim timefield As String = fieldparts(1)
                                Dim timeparts() As String = timefield.Split(":")
                                Dim hh As String = timeparts(0)
                                Dim mm As String = timeparts(1)
                                Dim ss
                                If timeparts.Length = 3 Then
                                    ss = timeparts(2)
                                ElseIf timeparts.Length = 2 Then
                                    ss = "00"
                                End If
                                If hh.Length = 1 Then hh = hh.Insert(0, "0")
                                If mm.Length = 1 Then mm = mm.Insert(0, "0")
                                If ss.Length = 1 Then ss = ss.Insert(0, "0")
                                ' A third space-separated piece must exist. Without an AM/PM
                                ' marker, fieldparts(2) throws and the row is dropped. "12" with PM
                                ' is left unchanged.
                                If (fieldparts(2) = "PM" Or fieldparts(2) = "pm") And hh <> 12 Then
                                    ' hh is a String, and adding the number 12 converts it, so
                                    ' "01" becomes 13 and is stored back as "13".
                                    hh += 12
                                ElseIf (fieldparts(2) = "AM" Or fieldparts(2) = "am") And hh = 12 Then
                                    ' Midnight: "12" with AM becomes "00".
                                    hh = "00"
                                End If
                                Dim parseddate As Date = CDate(dd & "-" & M & "-" & Y & " " & hh & ":" & mm & ":" & ss)
                                Dim ds As String = dd & M & Y
                                Dim ff As String = (hh & mm & ss)
                                ' Five value columns, h+1 to h+5, so each row again has seven
                                ' fields.
                                df.Add(ds & "," & ff & "," & rf(h + 1) & "," & rf(h + 2) & "," & rf(h + 3) & "," & rf(h + 4) & "," & rf(h + 5))
                        End Select
                    Catch ex As Exception
                    End Try
                Next line
            Else
                ' Custom layout: h stays 0, and each Case handles the date and time exactly as in
                ' the first loop. ii sets the width: eight fields when it is 0 or 2, and nine
                ' otherwise.
                For Each line As Object In sourcelines
                    Try
                        Dim rf() As String = line.split(separator)
                        Select Case jj
                            Case 0
                                Dim datefield As String = rf(h)
                                Dim dateparts() As String = datefield.Split("/")
                                Dim d As String = dateparts(0)
                                Dim M As String = dateparts(1)
                                Dim Y As String = dateparts(2)
                                Dim timefield As String = rf(h + 1)
                                Dim timeparts() As String = timefield.Split(":")
                                Dim hh As String = timeparts(0)
                                Dim mm As String = timeparts(1)
                                Dim ss
                                If timeparts.Length = 3 Then
                                    ss = timeparts(2)
                                ElseIf timeparts.Length = 2 Then
                                    ss = "00"
                                End If
                                If d.Length = 1 Then d = d.Insert(0, "0")
                                If M.Length = 1 Then M = M.Insert(0, "0")
                                If hh.Length = 1 Then hh = hh.Insert(0, "0")
                                If mm.Length = 1 Then mm = mm.Insert(0, "0")
                                If ss.Length = 1 Then ss = ss.Insert(0, "0")
                                Dim parseddate As Date = CDate(Y & "-" & d & "-" & M & " " & hh & ":" & mm & ":" & ss)
                                Dim ds As String = Y & d & M
                                Dim ff As String = (hh & mm & ss)
                                ' ii of 0 or 2 keeps columns h+2 to h+7. Any other value also
                                ' keeps h+8, so a row needs eight or nine columns or it is
                                ' dropped.
                                If ii = 0 Or ii = 2 Then
                                    df.Add(ds & "," & ff & "," & rf(h + 2) & "," & rf(h + 3) & "," & rf(h + 4) & "," & rf(h + 5) & "," & rf(h + 6) & "," & rf(h + 7))
                                Else
                                    df.Add(ds & "," & ff & "," & rf(h + 2) & "," & rf(h + 3) & "," & rf(h + 4) & "," & rf(h + 5) & "," & rf(h + 6) & "," & rf(h + 7) & "," & rf(h + 8))
                                End If
                            Case 1
                                Dim datefield As String = rf(h)
                                Dim dateparts() As String = datefield.Split("/")
                                Dim d As String = dateparts(1)
                                Dim M As String = dateparts(0)
                                Dim Y As String = dateparts(2)
                                Dim timefield As String = rf(h + 1)
                                Dim timeparts() As String = timefield.Split(":")
                                Dim hh As String = timeparts(0)
                                Dim mm As String = timeparts(1)
                                Dim ss
                                If timeparts.Length = 3 Then
                                    ss = timeparts(2)
                                ElseIf timeparts.Length = 2 Then
                                    ss = "00"
                                End If
                                If d.Length = 1 Then d = d.Insert(0, "0")
                                If M.Length = 1 Then M = M.Insert(0, "0")
                                If hh.Length = 1 Then hh = hh.Insert(0, "0")
                                If mm.Length = 1 Then mm = mm.Insert(0, "0")
                                If ss.Length = 1 Then ss = ss.Insert(0, "0")
                                Dim parseddate As Date = CDate(Y & "-" & d & "-" & M & " " & hh & ":" & mm & ":" & ss)
                                Dim ds As String = Y & d & M
                                Dim ff As String = (hh & mm & ss)
                                If ii = 0 Or ii = 2 Then
                                    df.Add(ds & "," & ff & "," & rf(h + 2) & "," & rf(h + 3) & "," & rf(h + 4) & "," & rf(h + 5) & "," & rf(h + 6) & "," & rf(h + 7))
                                Else
                                    df.Add(ds & "," & ff & "," & rf(h + 2) & "," & rf(h + 3) & "," & rf(h + 4) & "," & rf(h + 5) & "," & rf(h + 6) & "," & rf(h + 7) & "," & rf(h + 8))
                                End If
                            Case 2
                                Dim datefield As String = rf(h)
                                Dim dateparts() As String = datefield.Split("-")
                                Dim d As String = dateparts(1)
                                Dim M As String = dateparts(2)
                                Dim Y As String = dateparts(0).Substring(0, 4)
                                Dim timefield As String = rf(h + 1)
                                Dim timeparts() As String = timefield.Split(":")
                                Dim hh As String = timeparts(0)
                                Dim mm As String = timeparts(1)
                                Dim ss
                                If timeparts.Length = 3 Then
                                    ss = timeparts(2)
                                ElseIf timeparts.Length = 2 Then
                                    ss = "00"
                                End If
                                If d.Length = 1 Then d = d.Insert(0, "0")
                                If M.Length = 1 Then M = M.Insert(0, "0")
                                If hh.Length = 1 Then hh = hh.Insert(0, "0")
                                If mm.Length = 1 Then mm = mm.Insert(0, "0")
                                If ss.Length = 1 Then ss = ss.Insert(0, "0")
                                Dim parseddate As Date = CDate(Y & "-" & d & "-" & M & " " & hh & ":" & mm & ":" & ss)
                                Dim ds As String = Y & d & M
                                Dim ff As String = (hh & mm & ss)
                                If ii = 0 Or ii = 2 Then
                                    df.Add(ds & "," & ff & "," & rf(h + 2) & "," & rf(h + 3) & "," & rf(h + 4) & "," & rf(h + 5) & "," & rf(h + 6) & "," & rf(h + 7))
                                Else
                                    df.Add(ds & "," & ff & "," & rf(h + 2) & "," & rf(h + 3) & "," & rf(h + 4) & "," & rf(h + 5) & "," & rf(h + 6) & "," & rf(h + 7) & "," & rf(h + 8))
                                End If
                            Case 3
                                Dim datefield As String = rf(h)
                                Dim dateparts() As String = datefield.Split("-")
                                Dim d As String = dateparts(1)
                                Dim M As String = dateparts(0)
                                Dim Y As String = dateparts(2).Substring(0, 4)
                                Dim timefield As String = rf(h + 1)
                                Dim timeparts() As String = timefield.Split(":")
                                Dim hh As String = timeparts(0)
                                Dim mm As String = timeparts(1)
                                Dim ss
                                If timeparts.Length = 3 Then
                                    ss = timeparts(2)
                                ElseIf timeparts.Length = 2 Then
                                    ss = "00"
                                End If
                                If d.Length = 1 Then d = d.Insert(0, "0")
                                If M.Length = 1 Then M = M.Insert(0, "0")
                                If hh.Length = 1 Then hh = hh.Insert(0, "0")
                                If mm.Length = 1 Then mm = mm.Insert(0, "0")
                                If ss.Length = 1 Then ss = ss.Insert(0, "0")
                                Dim parseddate As Date = CDate(Y & "-" & d & "-" & M & " " & hh & ":" & mm & ":" & ss)
                                Dim ds As String = Y & d & M
                                Dim ff As String = (hh & mm & ss)
                                If ii = 0 Or ii = 2 Then
                                    df.Add(ds & "," & ff & "," & rf(h + 2) & "," & rf(h + 3) & "," & rf(h + 4) & "," & rf(h + 5) & "," & rf(h + 6) & "," & rf(h + 7))
                                Else
                                    df.Add(ds & "," & ff & "," & rf(h + 2) & "," & rf(h + 3) & "," & rf(h + 4) & "," & rf(h + 5) & "," & rf(h + 6) & "," & rf(h + 7) & "," & rf(h + 8))
                                End If
                            Case 4
                                Dim d As String = rf(h)
                                Dim M As String = d.Substring(4, 2)
                                Dim Y As String = d.Substring(6, 2)
                                Dim yearpart As String = d.Substring(0, 4)
                                Dim timefield As String = rf(h + 1)
                                Dim hh As String = timefield.Substring(0, 2)
                                Dim mm As String = timefield.Substring(2, 2)
                                Dim ss As String = timefield.Substring(4, 2)
                                Dim parseddate As Date = CDate(yearpart & "-" & M & "-" & Y & " " & hh & ":" & mm & ":" & ss)
                                Dim ds As String = yearpart & M & Y
                                Dim ff As String = hh & mm & ss
                                If ii = 0 Or ii = 2 Then
                                    df.Add(ds & "," & ff & "," & rf(h + 2) & "," & rf(h + 3) & "," & rf(h + 4) & "," & rf(h + 5) & "," & rf(h + 6) & "," & rf(h + 7))
                                Else
                                    df.Add(ds & "," & ff & "," & rf(h + 2) & "," & rf(h + 3) & "," & rf(h + 4) & "," & rf(h + 5) & "," & rf(h + 6) & "," & rf(h + 7) & "," & rf(h + 8))
                                End If
                            Case 5
                                Dim datefield As String = rf(h)
                                Dim ampmmm As String = datefield.Substring(13, 2)
                                Dim fieldparts() As String = datefield.Split(" ")
                                Dim d As String = fieldparts(0)
                                Dim dateparts() As String = d.Split("/")
                                Dim M As String = dateparts(0)
                                Dim Y As String = dateparts(1)
                                Dim dd As String = dateparts(2)
                                If M.Length = 1 Then M = M.Insert(0, "0")
                                If Y.Length = 1 Then Y = Y.Insert(0, "0")
                                Dim timefield As String = fieldparts(1)
                                Dim timeparts() As String = timefield.Split(":")
                                Dim hh As String = timeparts(0)
                                Dim mm As String = timeparts(1)
                                Dim ss
                                If timeparts.Length = 3 Then
                                    ss = timeparts(2)
                                ElseIf timeparts.Length = 2 Then
                                    ss = "00"
                                End If
                                If hh.Length = 1 Then hh = hh.Insert(0, "0")
                                If mm.Length = 1 Then mm = mm.Insert(0, "0")
                                If ss.Length = 1 Then ss = ss.Insert(0, "0")
                                ' Worked case: "1:07:09 PM" pads to "01" and becomes "13", and
                                ' "12:30:00 AM" becomes "00".
                                If (fieldparts(2) = "PM" Or fieldparts(2) = "pm") And hh <> 12 Then
                                    hh += 12
                                ElseIf (fieldparts(2) = "AM" Or fieldparts(2) = "am") And hh = 12 Then
                                    hh = "00"
                                End If
                                Dim parseddate As Date = CDate(dd & "-" & M & "-" & Y & " " & hh & ":" & mm & ":" & ss)
                                Dim ds As String = dd & M & Y
                                Dim ff As String = (hh & mm & ss)
                                If ii = 0 Or ii = 2 Then
                                    ' Format 5 starts at h+1, giving six or seven value columns,
                                    ' so the row width matches the other formats.
                                    df.Add(ds & "," & ff & "," & rf(h + 1) & "," & rf(h + 2) & "," & rf(h + 3) & "," & rf(h + 4) & "," & rf(h + 5) & "," & rf(h + 6))
                                Else
                                    df.Add(ds & "," & ff & "," & rf(h + 1) & "," & rf(h + 2) & "," & rf(h + 3) & "," & rf(h + 4) & "," & rf(h + 5) & "," & rf(h + 6) & "," & rf(h + 7))
                                End If
                        End Select
                    Catch ex As Exception
                    End Try
                Next line
            End If
            ' df holds only the rows that parsed. When it is empty the data file is left unchanged
            ' and Timer5 is disabled instead.
            If df.Count > 0 Then
                Dim newestfirst As Boolean = False
                ' Each stored row is split back on commas, where field 0 is the date string and
                ' field 1 the time string.
                Dim firstrow As String() = df(0).Split(",")
                ' The first row is compared with the last. With exactly one row both are the
                ' same, so no reversal happens.
                Dim lastrow As String() = df(df.Count - 1).Split(",")
                Dim dt1 As String = firstrow(0) & firstrow(1)
                Dim dt2 As String = lastrow(0) & lastrow(1)
                ' The date and time fields of the first and last rows decide the order. An
                ' eight-digit date followed by a zero-padded six-digit time compares as text in
                ' clock order, so a greater first value means the list runs latest first and is
                ' reversed.
                If dt1 > dt2 Then newestfirst = True
                If newestfirst = True Then
                    df.Reverse()
                End If
                ' Rows are now oldest first, so removing from the front keeps the newest jk. With
                ' 500 rows and jk 300, rows 0 to 199 go. A jk of 0 removes every row, leaving only
                ' the settings line, and a negative jk makes RemoveRange throw before anything is
                ' written.
                If df.Count > jk Then df.RemoveRange(0, df.Count - jk)

                ' This writer creates or truncates J, which drops the old rows. It must be closed
                ' by End Using before AppendText opens the same file again.
                Using sw As New StreamWriter(J)
                    sw.WriteLine(settingslines(0))
                End Using

                ' Rows are appended one per line in df order, oldest first, after the settings
                ' line.
                Using lw As StreamWriter = File.AppendText(J)
                    For Each item As Object In df
                        lw.WriteLine(item)
                    Next item
                End Using
                ' Starts only after both writers are closed. If BackgroundWorker3 is still busy,
                ' RunWorkerAsync throws InvalidOperationException, and the outer Catch swallows it
                ' after the file has already been rewritten.
                BackgroundWorker3.RunWorkerAsync()
            Else
                ' Reached when no row parsed, for example with an unknown jj or a source in which
                ' every row failed.
                Timer5.Enabled = False
            End If
        Catch ex As Exception

        End Try
    End Function

End Class
