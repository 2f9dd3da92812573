''' <summary>
''' Fills a grid from semicolon-separated key and value fields read through ReadfromConfig when
''' licfile exists. It adds one row for the product with its expiry date, whole days left and run
''' and time figures, then one row per listed module with that module's own expiry but the product's
''' figures. Any exception ends loading silently and keeps the rows already added.
''' </summary>
Public Class Package
    Private Sub Package_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Dim showproduct, showallruns, showrealruns, showallowtime, showrealtime, showmodules As String
            Dim showauthored, showdaysrem As Integer
            Dim showmodexp
            ' Only the first three columns are resized, to 20%, 15% and 15% of the grid width.
            DataGridView1.Columns(0).Width = 0.2 * DataGridView1.Width
            DataGridView1.Columns(1).Width = 0.15 * DataGridView1.Width
            DataGridView1.Columns(2).Width = 0.15 * DataGridView1.Width
            If IO.File.Exists(licfile) Then
                Dim strmyreadfromconfig = ReadfromConfig()
                Dim intrecord As Integer = 0
                Dim configfields As String() = strmyreadfromconfig.Split(";")
                For Each key In configfields
                    ' Each recognised key takes the next field as its value, so
                    ' "product;X;allowruns;5" gives product X and 5 runs, and a repeated key keeps
                    ' its last value.
                    Select Case key
                        Case "product"
                            showproduct = configfields(intrecord + 1)
                        Case "allowruns"
                            showallruns = configfields(intrecord + 1)
                        Case "countruns"
                            showrealruns = configfields(intrecord + 1)
                        Case "allowtime"
                            showallowtime = configfields(intrecord + 1)
                        Case "counttime"
                            showrealtime = configfields(intrecord + 1)
                        Case "expirationUTC"
                            showauthored = configfields(intrecord + 1)
                        Case "lastUTC"
                            showdaysrem = configfields(intrecord + 1)
                        Case "modules"
                            showmodules = configfields(intrecord + 1)
                    End Select
                    intrecord += 1
                Next
                ' An unset field is Nothing, which VB compares equal to an empty string, so a
                ' missing key also shows Not limited.
                If showallruns = "" Then showallruns = "Not limited"
                If showallowtime = "" Then showallowtime = "Not limited"
                Dim cvtdate1 As DateTime = UnixTimestampToDateTime(showauthored)
                Dim showdate1 As String = cvtdate1.Day & " " & StrConv(MonthName(cvtdate1.Month, 1), VbStrConv.ProperCase) & " " & cvtdate1.Year
                Dim datediff As Double
                ' Whole days between lastUTC and expirationUTC, truncated toward zero: a gap of
                ' 129600 seconds shows 1, and -129600 shows -1.
                datediff = Math.Truncate((showauthored - showdaysrem) / 86400)
                DataGridView1.Rows.Add(New String() {showproduct, showdate1, datediff, showallruns, showrealruns, showallowtime, showrealtime})
                If showmodules.Length > 1 Then
                    For Each key In showmodules.Split(",")
                        ' An empty name ends the whole module loop, so any names after a doubled
                        ' comma are skipped.
                        If key = "" Then Exit For
                        Dim intatindex As Integer = 0
                        ' Searches every field for the module name and takes the field after its
                        ' last match as that module's expiry timestamp.
                        For Each key1 In configfields
                            If key1 = key Then
                                showmodexp = configfields(intatindex + 1)
                            End If
                            intatindex += 1
                        Next
                        Dim cvtdate As DateTime = UnixTimestampToDateTime(showmodexp)
                        Dim showdate As String = cvtdate.Day & " " & StrConv(MonthName(cvtdate.Month, 1), VbStrConv.ProperCase) & " " & cvtdate.Year
                        Dim datediff1 = Math.Truncate((showmodexp - showdaysrem) / 86400)
                        DataGridView1.Rows.Add(New String() {key, showdate, datediff1, showallruns, showrealruns, showallowtime, showrealtime})
                    Next
                End If
            End If
            DataGridView1.CurrentCell.Selected = False
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Adds the seconds to midnight of the Unix epoch; the result's Kind is Unspecified, so it
    ''' carries no UTC marking.
    ''' </summary>
    Private Function UnixTimestampToDateTime(ByVal _UnixTimeStamp As Long) As DateTime
        ' Unix timestamp is seconds past epoch
        Return New DateTime(1970, 1, 1, 0, 0, 0).AddSeconds(_UnixTimeStamp)
    End Function
End Class
