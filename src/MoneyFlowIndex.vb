''' <summary>
''' Computes a money flow index over a window of m bars from ichart's high, low, close and volume
''' lists, and stores it in the module-level MFI list, which create rebuilds on each call. A bar's
''' raw flow is its typical price (high+low+close)/3 times its volume. That flow counts as positive
''' when the typical price rose from the previous bar and negative otherwise, ties included.
''' Windowed sums of each side give the ratio behind each value, and the first m entries hold
''' 1.79E+308 padding.
''' </summary>
Module MoneyFlowIndex
    Private MFI As New ArrayList

    Public Function create(ByVal m As Integer)
        Try
            Dim typlist As New ArrayList
            Dim rawflows As New ArrayList
            Dim poslst As New ArrayList
            Dim neglst As New ArrayList
            Dim sumpos As New ArrayList
            Dim sumneg As New ArrayList
            Dim posl As Double = 0
            Dim negl As Double = 0
            Dim posm As Integer = 1
            Dim count As Integer = 0
            Dim countl As Integer = 0
            Dim countr As Integer = 0
            Dim x As Integer = 0
            MFI.Clear()


            While countl < ichart.countlist(0)
                Dim typ As Object
                Dim high = CDbl(ichart.highlst(countl))
                Dim low = CDbl(ichart.lowlst(countl))
                Dim close = CDbl(ichart.closelst(countl))
                typ = (high + low + close) / 3
                typlist.Add(typ)
                Dim e = typ * ichart.volume(countl)
                rawflows.Add(e)
                countl = countl + 1
            End While
            poslst.Add(0)
            neglst.Add(0)
            count = count + 1

            While count < ichart.countlist(0)
                If typlist(count) > typlist(count - 1) Then
                    poslst.Add(rawflows(count))
                    neglst.Add(0)
                Else
                    poslst.Add(0)
                    neglst.Add(rawflows(count))
                End If
                count = count + 1
            End While

            While x < m
                sumpos.Add(1.79E+308)
                sumneg.Add(1.79E+308)
                x = x + 1
            End While

            While x < ichart.countlist(0)

                ' posm starts at 1 and advances with x, so the window covers the m bars ending at
                ' x; with m = 14, x = 14 sums flows 1 through 14.
                For Each f In poslst.GetRange(posm, m)
                    posl = posl + f
                Next

                For Each g In neglst.GetRange(posm, m)
                    negl = negl + g
                Next

                sumpos.Add(posl)
                sumneg.Add(negl)
                posl = 0
                negl = 0
                posm += 1
                x += 1

            End While

            While countr < m
                MFI.Add(1.79E+308)
                countr = countr + 1
            End While
            While countr < ichart.countlist(0)
                Dim mf = sumpos(countr) / sumneg(countr)
                ' With positive flow 300 against negative flow 100, the ratio is 3 and the value
                ' is 100 - 100/4 = 75. Zero negative flow makes the ratio infinite and the value
                ' 100.
                Dim mfiValue = 100 - (100 / (1 + mf))
                MFI.Add(mfiValue)
                countr = countr + 1
            End While
        Catch ex As Exception

        End Try
    End Function

    Public Function mfidata(ByVal n As Integer)
        Try
            ' A zero-over-zero ratio gives NaN, which fails both comparisons, so it comes back as
            ' the sentinel, like the padding does.
            If MFI(n) > -200 And MFI(n) < 200 Then
                Return MFI(n)
            Else
                Return 1.79E+308
            End If

        Catch ex As Exception

        End Try

    End Function

    Public Function mfilists(ByVal n As Integer, ByVal m As Integer)
        Try
            Dim i As Integer = 0
            Dim newlist As New ArrayList

            While i < m

                If mfidata(n + i) < 1000 Then
                    newlist.Add(mfidata(n + i))
                Else
                    newlist.Add(0)
                End If

                i = i + 1
            End While

            Return newlist
        Catch ex As Exception

        End Try
    End Function

End Module
