''' <summary>
''' Computes simple moving averages over values from ichart.endlists and keeps them in shared
''' ArrayLists that later calls read by position. create fills one of three fixed-period lists, and
''' createall appends to smalist. The getters and list builders read those lists back, so a create
''' call must come first. Each list opens with m - 1 placeholder entries, which puts the first full
''' average at position m - 1.
''' </summary>
Module MovingAverage2
    Public Period5Averages As New ArrayList
    Public Period10Averages As New ArrayList
    Public Period25Averages As New ArrayList
    Public smalist As New ArrayList
    ''' <summary>
    ''' Acts only for m of 5, 10 or 25; any other m, or any exception, returns Nothing. For example,
    ''' countlist(0) = 7 and m = 5 give 4 placeholders plus averages for na = 0 to 2, so the
    ''' returned Count is 7.
    ''' </summary>
    Function create(m As Integer)
        Try
            Dim plus As Integer = 0

            Dim count As Integer = 0

            Dim na As Integer = 0

            If m = 5 Then
                Period5Averages.Clear()
                Do Until count >= (m - 1)
                    ' The placeholder is 500000 or more, and sma1lists and sma2lists turn it into
                    ' 0.
                    Period5Averages.Add(1.79e+308)
                    count += 1
                Loop
                Do Until na > (ichart.countlist(0) - m)

                    Dim total As Decimal = 0
                    For Each i In ichart.endlists(na, m)
                        total += i
                    Next
                    Dim result = total / m
                    Period5Averages.Add(result)
                    na += 1
                Loop
                Return Period5Averages.Count
            End If
            If m = 10 Then
                Period10Averages.Clear()
                Do Until count >= (m - 1)
                    Period10Averages.Add(1.79e+308)
                    count += 1
                Loop
                Do Until na > (ichart.countlist(0) - m)

                    Dim total As Decimal = 0
                    For Each i In ichart.endlists(na, m)
                        total += i
                    Next
                    Dim result = total / m
                    Period10Averages.Add(result)
                    na += 1
                Loop
                Return Period10Averages.Count
            End If
            If m = 25 Then
                Period25Averages.Clear()
                Do Until count >= (m - 1)
                    Period25Averages.Add(1.79e+308)
                    count += 1
                Loop
                Do Until na > (ichart.countlist(0) - m)

                    Dim total As Decimal = 0
                    For Each i In ichart.endlists(na, m)
                        total += i
                    Next
                    Dim result = total / m
                    Period25Averages.Add(result)
                    na += 1
                Loop
                Return Period25Averages.Count
            End If
        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' smalist is never cleared, so each call appends a block after the earlier ones and the
    ''' returned Count covers them all.
    ''' </summary>
    Function createall(m As Integer)
        Try
            Dim plus As Integer = 0

            Dim count As Integer = 0

            Dim na As Integer = 0


            Do Until count >= (m - 1)
                smalist.Add(1.79e+308)
                count += 1
            Loop
            Do Until na > (ichart.countlist(0) - m)

                Dim total As Decimal = 0
                For Each i In ichart.endlists(na, m)
                    total += i
                Next
                Dim result = total / m
                smalist.Add(result)
                na += 1
            Loop
            Return smalist.Count

        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' m is an offset into the appended blocks; an out-of-range position is caught and yields
    ''' Nothing.
    ''' </summary>
    Function GetAverage(m As Integer, n As Integer)
        Try
            Return smalist.Item(m + n)
        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Any m other than 5, 10 or 25 returns Nothing; there is no Try here, so an out-of-range n
    ''' throws to the caller.
    ''' </summary>
    Function GetAverageAt(m As Integer, n As Integer)
        If m = 5 Then
            GetAverageAt = Period5Averages.Item(n)
        End If
        If m = 10 Then
            Return Period10Averages.Item(n)
        End If
        If m = 25 Then
            Return Period25Averages.Item(n)
        End If
    End Function
    Function sma1lists(n As Integer, m As Integer)
        Try

            Dim count As Integer = 0
            Dim templist As New ArrayList
            Do Until count >= m
                ' Offset 0 reads the first createall block.
                If GetAverage(0, n + count) < 500000 Then
                    templist.Add(GetAverage(0, n + count))
                Else
                    templist.Add(0)
                End If
                count += 1
            Loop
            Return templist
        Catch ex As Exception

        End Try

    End Function
    Function sma2lists(n As Integer, m As Integer)
        Try

            Dim count As Integer = 0
            Dim templist As New ArrayList
            Do Until count >= m
                ' A second createall block starts at countlist(0) when each call adds countlist(0)
                ' entries, which holds whenever countlist(0) is at least m - 1.
                If GetAverage(ichart.countlist(0), n + count) < 500000 Then
                    templist.Add(GetAverage(ichart.countlist(0), n + count))
                Else
                    templist.Add(0)
                End If
                count += 1
            Loop
            Return templist
        Catch ex As Exception

        End Try

    End Function
End Module
