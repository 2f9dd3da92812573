' Builds a relative-strength style index from ichart closing values and serves it by position from
' the shared index list. create clears and refills that list, so create must run before rsidata or
' rsilists. Both modes split per-position moves into gain and loss series, smooth each with a
' weighted running average, and map the gain-to-loss ratio into 0 to 100. Mode 14 uses the change
' from the previous close, and mode 15 uses the distance of the close from a 14-value mean.
Imports System.Math
Module RsiCalculator
    Dim index As New ArrayList
    Function create(m As Integer)
        Try
            Dim plus As Integer = 0

            Dim minus As Integer = 0

            Dim count As Integer = 0

            Dim tempplus As New ArrayList

            Dim tempminus As New ArrayList

            Dim smaplus As New ArrayList

            Dim smaminus As New ArrayList

            Dim rs As New ArrayList
            index.Clear()
            If m = 14 Then
                ' Position 0 has no earlier close, and the zero keeps the moves aligned with the
                ' close positions.
                tempplus.Add(0)
                tempminus.Add(0)
                plus += 1
                Do Until plus >= ichart.countlist(0)


                    Dim x = (ichart.closelst(plus) - ichart.closelst(plus - 1))

                    If x > 0 Then
                        tempplus.Add(x)
                        tempminus.Add(0)
                    Else
                        ' A zero change lands here as a zero loss, and losses keep their negative
                        ' sign.
                        tempminus.Add(x)
                        tempplus.Add(0)
                    End If

                    plus += 1
                Loop

                ' With two zero seeds, smoothing starts at position 2 from a zero base, and
                ' positions 0 and 1 get an index of 0.
                Do Until minus >= 2
                    smaplus.Add(0)
                    smaminus.Add(0)
                    rs.Add(0)
                    minus += 1
                Loop

                Do Until minus >= ichart.countlist(0)

                    ' For example, with m = 14, a previous value of 1.0 and a gain of 2.0 give (13
                    ' + 2) / 14, about 1.07.
                    Dim p = (((smaplus(minus - 1) * (m - 1)) + tempplus(minus)) / m)
                    Dim m1 = (((smaminus(minus - 1) * (m - 1)) + tempminus(minus)) / m)

                    smaplus.Add(p)
                    smaminus.Add(m1)
                    ' Losses are stored as negatives, hence Abs. With no loss the ratio is set to
                    ' 1.79E+308, which makes the index 100.
                    If m1 <> 0 Then
                        Dim r = Abs(p / m1)
                        rs.Add(r)
                    Else
                        rs.Add(1.79E+308)
                    End If
                    minus += 1
                Loop
                Do Until count >= ichart.countlist(0)
                    ' For example, rs = 2 gives 100 - 100 / 3, about 66.7.
                    Dim x = 100 - (100 / (1 + rs.Item(count)))
                    index.Add(x)
                    count += 1
                Loop
            End If
            If m = 15 Then
                Dim windowstart As Integer = 0
                Dim closesum As Double = 0
                Do Until plus >= 13
                    tempplus.Add(0)
                    tempminus.Add(0)
                    plus += 1
                Loop
                Do Until plus >= ichart.countlist(0)
                    Dim x
                    For Each x In ichart.closelists(windowstart, 14)
                        closesum += x
                    Next
                    ' windowstart stays at plus - 13, so each position uses its own window.
                    Dim deviation = (ichart.closelst(plus) - (closesum / 14))
                    If deviation > 0 Then
                        tempplus.Add(deviation)
                        tempminus.Add(0)
                    Else
                        tempminus.Add(deviation)
                        tempplus.Add(0)
                    End If
                    ' The sum is reset here, or it would run on across windows.
                    closesum = 0
                    windowstart += 1
                    plus += 1
                Loop
                ' With fifteen zero seeds, smoothing begins at position 15, and positions 0 to 14
                ' get an index of 0.
                Do Until minus >= 15
                    smaplus.Add(0)
                    smaminus.Add(0)
                    rs.Add(0)
                    minus += 1
                Loop

                Do Until minus >= ichart.countlist(0)
                    Dim p = (((smaplus(minus - 1) * 13) + tempplus(minus)) / 14)
                    Dim m1 = (((smaminus(minus - 1) * 13) + tempminus(minus)) / 14)

                    smaplus.Add(p)
                    smaminus.Add(m1)
                    If m1 <> 0 Then
                        Dim r = Abs(p / m1)
                        rs.Add(r)
                    Else
                        rs.Add(1.79E+308)
                    End If
                    minus += 1
                Loop
                Do Until count >= ichart.countlist(0)
                    Dim x = 100 - (100 / (1 + rs.Item(count)))
                    index.Add(x)
                    count += 1
                Loop
            End If

        Catch ex As Exception

        End Try

    End Function
    Function rsidata(n As Integer)
        Try
            ' Values strictly between -2 and 200 pass through, and others become the placeholder;
            ' an out-of-range n yields Nothing.
            If index.Item(n) > -2 And index.Item(n) < 200 Then
                Return index.Item(n)
            Else
                Return 1.79e+308
            End If
        Catch ex As Exception

        End Try
    End Function
    Function rsilists(n As Integer, m As Integer)
        Try
            Dim count As Integer = 0
            Dim templist As New ArrayList
            Do Until count >= m
                ' Placeholders, which are 1000 or more, become 0.
                If rsidata(n + count) < 1000 Then
                    templist.Add(rsidata(n + count))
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
