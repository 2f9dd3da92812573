''' <summary>
''' Computes Aroon up and down series over a window of m bars from the highs and lows that ichart
''' supplies, and keeps them in two module-level lists. It then serves single values from them, the
''' up-minus-down oscillator, and runs of that oscillator. create must run before the other
''' functions, since they only read what it builds, and each call clears and rebuilds both lists.
''' Slots before the first full window hold a very large sentinel value. Every function swallows its
''' exceptions, so a failure returns Nothing.
''' </summary>
Module aroon
    Dim aroonup As New ArrayList
    Dim aroondown As New ArrayList
    Function create(ByVal m As Integer)
        Try
            Dim n As Integer = 0
            Dim k As Integer = 0
            Dim i As Integer = 0
            Dim p As Integer = 0
            Dim q As Integer = 0
            Dim highpos
            Dim lowpos
            Dim low As Double = 100000000
            Dim high As Double = 0
            Dim h As New ArrayList
            Dim l As New ArrayList
            Dim highs As New ArrayList
            Dim lows As New ArrayList

            aroonup.Clear()
            aroondown.Clear()

            ' Pads the first m-1 slots with the sentinel, so h and l line up index for index with
            ' the bars and n starts at the first full window.
            While n < m - 1
                h.Add(1.79 * (10 ^ 308))
                l.Add(1.79 * (10 ^ 308))
                n += 1
            End While

            While n < ichart.countlist(0)

                ' Keeps only the numeric entries of the k-th window of m highs and tracks their
                ' maximum; k advances together with n.
                For Each s In ichart.highlists(k, m)
                    If IsNumeric(s) Then
                        highs.Add(s)
                        high = Math.Max(high, s)
                    End If

                Next
                For Each s In ichart.lowlists(k, m)
                    If IsNumeric(s) Then
                        lows.Add(s)
                        low = Math.Min(low, s)
                    End If

                Next

                ' Takes the first position that matches the extreme, so on ties the earliest one
                ' wins and gives the larger bar count. If nothing matches, highpos keeps its
                ' previous value.
                For Each s In highs
                    If high = s Then
                        highpos = p
                        Exit For
                    End If
                    p += 1
                Next
                For Each s In lows
                    If low = s Then
                        lowpos = q
                        Exit For
                    End If
                    q += 1
                Next
                p = 0
                q = 0
                ' This simplifies to m-1-highpos, the bars since the highest high. With m=14, a high
                ' at position 13 gives 0 and one at position 0 gives 13.
                Dim highday = n + 1 - (highpos + (n - m + 2))
                Dim lowday = n + 1 - (lowpos + (n - m + 2))
                h.Add(highday)
                l.Add(lowday)
                highs.Clear()
                lows.Clear()
                low = 100000000
                high = 0
                n += 1
                k += 1
            End While

            While i < m - 1
                aroonup.Add(1.79 * (10 ^ 308))
                aroondown.Add(1.79 * (10 ^ 308))
                i += 1
            End While

            While i < ichart.countlist(0)
                ' With m=14, h=0 gives 100 and h=13 gives about 7.1. Since i starts at m-1, the
                ' padded sentinel slots of h and l are never used here.
                Dim u = (m - h(i)) / m * 100
                Dim d = (m - l(i)) / m * 100
                aroonup.Add(u)
                aroondown.Add(d)
                i += 1
            End While
        Catch ex As Exception

        End Try
    End Function
    Function aroonupdata(ByVal m As Integer)
        Try
            Return aroonup(m)
        Catch ex As Exception

        End Try
    End Function
    Function aroondowndata(ByVal n As Integer)
        Try
            Return aroondown(n)
        Catch ex As Exception

        End Try
    End Function
    Function oscillator(ByVal n As Integer)
        Try
            Dim ans = aroonup(n) - aroondown(n)
            ' Any difference outside -200 to 200 is replaced by the sentinel.
            If ans > -200 And ans < 200 Then
                Return ans
            Else
                Return 1.79 * (10 ^ 308)
            End If
        Catch ex As Exception

        End Try
    End Function
    Function aroonlists(ByVal n As Integer, ByVal m As Integer)
        Try
            Dim k As Integer = 0
            Dim t As New ArrayList
            While k < m
                ' A sentinel oscillator value becomes 0, so the returned list holds only plain
                ' numbers. oscillator runs twice for each kept slot.
                If oscillator(n + k) < 1000 Then
                    t.Add(oscillator(n + k))
                Else
                    t.Add(0)
                End If
                k += 1
            End While
            Return t
        Catch ex As Exception

        End Try
    End Function
End Module
