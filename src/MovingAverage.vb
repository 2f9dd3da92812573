''' <summary>
''' Computes exponential moving averages of ichart's closing prices and keeps them in module-level
''' ArrayLists for later lookup. create fills one fixed list for a period of 5, 12, 26, 50 or 100,
''' while createall writes a series of any period into the shared emalist starting at offset n, so
''' that series can sit end to end. Each series holds period-1 placeholders near Double.MaxValue,
''' then a simple-average seed at index period-1, then the recursive EMA for each later close.
''' GetEmaValue and GetEmaListValue read entries back, and ema1lists and ema2lists copy windows out
''' of the first and second emalist series.
''' </summary>
Module MovingAverage
    Dim ema5 As New ArrayList
    Dim ema26 As New ArrayList
    Dim ema50 As New ArrayList
    Dim ema100 As New ArrayList
    Public Ema12Values As New ArrayList
    Public emalist As New ArrayList
    Function create(ByVal m As Integer)
        Try
            Dim i As Double = 0
            Dim j As Integer = 0
            ' The smoothing factor is 2/(m+1). For m=5 it is 1/3, so each new close counts for a
            ' third and the previous EMA for two thirds.
            Dim n As Object = 2 / (m + 1)
            If m = 5 Then
                ema5.Clear()
                For Each l As Object In ichart.endlists(0, 5)
                    i += l
                Next
                Dim avg As Object = i / 5
                While j < 4
                    ' Indexes 0 to 3 have no EMA yet. ema1lists and ema2lists treat values of
                    ' 500000 or more as missing and output 0 for them.
                    ema5.Add(1.79 * (10 ^ 308))
                    j += 1
                End While
                ' The list holds four entries here, so inserting at 4 appends the seed at index
                ' m-1. The seed is the mean of the values from ichart.endlists(0, 5).
                ema5.Insert(4, avg)
                j += 1
                While j < ichart.countlist(0)
                    Dim closeprice As Object = ichart.closelst(j)

                    ' ema[j] = close[j]*n + ema[j-1]*(1-n). For example, a seed of 10 and a close
                    ' of 13 give 13/3 + 20/3 = 11.
                    Dim ema As Object = (closeprice * n) + (ema5(j - 1) * (1 - n))
                    ema5.Add(ema)
                    j += 1
                End While
                ' The count matches ichart.countlist(0) once that is at least the period. Any
                ' other m, or an exception, makes the function return Nothing.
                Return ema5.Count
            ElseIf m = 12 Then
                For Each l As Object In ichart.endlists(0, 12)
                    i += l
                Next
                Dim avg As Object = i / 12
                While j < 11
                    Ema12Values.Add(1.79 * (10 ^ 308))
                    j += 1
                End While
                Ema12Values.Insert(11, avg)
                j += 1
                While j < ichart.countlist(0)
                    Dim closeprice As Object = ichart.closelst(j)
                    Dim ema As Object = (closeprice * n) + (Ema12Values(j - 1) * (1 - n))
                    Ema12Values.Add(ema)
                    j += 1
                End While
                Return Ema12Values.Count
            ElseIf m = 26 Then
                ema26.Clear()
                For Each l As Object In ichart.endlists(0, 26)
                    i += l
                Next
                Dim avg As Object = i / 26
                While j < 25
                    ema26.Add(1.79 * (10 ^ 308))
                    j += 1
                End While
                ema26.Insert(25, avg)
                j += 1
                While j < ichart.countlist(0)
                    Dim closeprice As Object = ichart.closelst(j)
                    Dim ema As Object = (closeprice * n) + (ema26(j - 1) * (1 - n))
                    ema26.Add(ema)
                    j += 1
                End While
                Return ema26.Count
            ElseIf m = 50 Then
                ema50.Clear()
                For Each l As Object In ichart.endlists(0, 50)
                    i += l
                Next
                Dim avg As Object = i / 50
                While j < 49
                    ema50.Add(1.79 * (10 ^ 308))
                    j += 1
                End While
                ema50.Insert(49, avg)
                j += 1
                While j < ichart.countlist(0)
                    Dim closeprice As Object = ichart.closelst(j)
                    Dim ema As Object = (closeprice * n) + (ema50(j - 1) * (1 - n))
                    ema50.Add(ema)
                    j += 1
                End While
                Return ema50.Count
            ElseIf m = 100 Then
                ema100.Clear()
                For Each l As Object In ichart.endlists(0, 100)
                    i += l
                Next
                Dim avg As Object = i / 100
                While j < 99
                    ema100.Add(1.79 * (10 ^ 308))
                    j += 1
                End While
                ema100.Insert(99, avg)
                j += 1
                While j < ichart.countlist(0)
                    Dim closeprice As Object = ichart.closelst(j)
                    Dim ema As Object = (closeprice * n) + (ema100(j - 1) * (1 - n))
                    ema100.Add(ema)
                    j += 1
                End While
                Return ema100.Count
            End If
        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' n is the emalist index where this series starts. The second series is expected at n =
    ''' ichart.countlist(0), which is where ema2lists reads it.
    ''' </summary>
    Function createall(ByVal m As Integer, ByVal n As Integer)
        Try
            Dim id As Integer = 0
            Dim x As Integer = 0
            Dim i = n + id
            Dim avg
            Dim y As Double = 0
            Dim k As Object = 2 / (m + 1)
            For Each l As Object In ichart.endlists(0, m)
                y += l
            Next
            avg = y / m
            While x < m - 1
                emalist.Insert(i, 1.79 * (10 ^ 308))
                x += 1
                i += 1
            End While
            ' At this point m-1+n equals i, so the seed follows the placeholders directly.
            emalist.Insert(m - 1 + n, avg)
            x += 1
            i += 1
            While x < ichart.countlist(0)
                Dim closeprice As Object = ichart.closelst(x)
                ' emalist(n+x-1) is the previous entry of this same series, offset by the series
                ' start n.
                Dim ema As Object = (closeprice * k) + (emalist(n + x - 1) * (1 - k))
                emalist.Insert(i, ema)
                x += 1
                i += 1
            End While
            Return emalist.Count

        Catch ex As Exception

        End Try

    End Function
    Function GetEmaListValue(ByVal m As Integer, ByVal n As Integer)
        Try
            ' An out-of-range index is swallowed by the Catch, and the function then returns
            ' Nothing.
            Return emalist(m + n)
        Catch ex As Exception

        End Try


    End Function
    ''' <summary>
    ''' Returns Nothing for a period outside the five supported ones, or when n is out of range.
    ''' </summary>
    Function GetEmaValue(ByVal m As Integer, ByVal n As Integer)
        Try
            If m = 5 Then
                Return ema5(n)
            ElseIf m = 12 Then
                Return Ema12Values(n)
            ElseIf m = 26 Then
                Return ema26(n)
            ElseIf m = 50 Then
                Return ema50(n)
            ElseIf m = 100 Then
                Return ema100(n)
            End If

        Catch ex As Exception

        End Try


    End Function
    ''' <summary>
    ''' Copies m values of the series at offset 0, starting at index n. Placeholders, and any real
    ''' value of 500000 or more, become 0.
    ''' </summary>
    Function ema1lists(ByVal n As Integer, ByVal m As Integer)
        Try
            Dim v As Integer = 0
            Dim r As New ArrayList
            While v < m
                If GetEmaListValue(0, n + v) < 500000 Then
                    r.Add(GetEmaListValue(0, n + v))
                Else
                    r.Add(0)
                End If
                v += 1
            End While
            Return r
        Catch ex As Exception

        End Try

    End Function
    Function ema2lists(ByVal n As Integer, ByVal m As Integer)
        Try
            Dim v As Integer = 0

            Dim r As New ArrayList
            While v < m
                ' This reads the series starting at offset ichart.countlist(0), which is the one
                ' createall wrote at that n.
                If GetEmaListValue(ichart.countlist(0), n + v) < 500000 Then
                    r.Add(GetEmaListValue(ichart.countlist(0), n + v))
                Else
                    r.Add(0)
                End If
                v += 1
            End While
            Return r
        Catch ex As Exception

        End Try

    End Function
End Module
