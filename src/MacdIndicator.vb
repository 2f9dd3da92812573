''' <summary>
''' Computes MACD as the 12-period minus the 26-period EMA from MovingAverage for every bar counted
''' by ichart, plus a 9-period signal line, and keeps both in module-level lists that create clears
''' and refills. create must run before macddata, signaldata, macdlists or signallists read those
''' lists. Each reader swallows exceptions and yields Nothing, and the list readers turn the
''' 1.79E+308 padding into 0.
''' </summary>
Module MacdIndicator
    Private macdlist As New ArrayList
    Private signal9 As New ArrayList


    Public Function create()

        Try
            macdlist.Clear()
            signal9.Clear()
            Dim i As Integer = 0
            Dim j As Integer = 0
            Dim macdsum As Double = 0
            While i < ichart.countlist(0)

                Dim a As Object = MovingAverage.GetEmaValue(12, i) - MovingAverage.GetEmaValue(26, i)

                macdlist.Add(a)
                i = i + 1
            End While
            Dim k = 0.2
            ' The seed is the plain average of the nine MACD values at indices 25 through 33. With
            ' fewer than 34 bars GetRange throws, so create returns Nothing and signal9 stays
            ' empty.
            For Each d In macdlist.GetRange(25, 9)
                macdsum += d
            Next
            Dim seedsignal = macdsum / 9

            While j < 33
                signal9.Add(1.79E+308)
                j += 1
            End While
            ' The seed sits at index 33, so smoothing starts at 34 and each signal index matches
            ' its MACD index.
            signal9.Insert(33, seedsignal)
            j = j + 1


            While j < ichart.countlist(0)
                Dim macdd As Object = macdlist(j)

                ' Each later signal weights the current MACD by 0.2 and the previous signal by
                ' 0.8, so index 34 blends MACD 34 with the seed.
                Dim sig As Object = (macdd * k) + (signal9(j - 1) * (1 - k))
                signal9.Add(sig)

                j = j + 1
            End While

            Return macdlist.Count

        Catch ex As Exception

        End Try
    End Function

    Public Function macddata(ByVal m As Integer)
        Try
            Return macdlist(m)

        Catch ex As Exception

        End Try
    End Function

    Public Function signaldata(ByVal m As Integer)
        Try
            Return signal9(m)

        Catch ex As Exception

        End Try
    End Function

    Public Function macdlists(ByVal n As Integer, ByVal m As Integer)
        Try
            Dim i As Integer = 0
            Dim newlist As New ArrayList

            While i < m

                ' Values of 1000 or more become 0, and signallists uses the same rule to map its
                ' 33 padded entries to 0.
                If macddata(n + i) < 1000 Then
                    newlist.Add(macddata(n + i))
                Else
                    newlist.Add(0)
                End If

                i = i + 1
            End While

            Return newlist
        Catch ex As Exception

        End Try
    End Function

    Public Function signallists(ByVal n As Integer, ByVal m As Integer)
        Try
            Dim i As Integer = 0
            Dim newlist As New ArrayList

            While i < m

                If signaldata(n + i) < 1000 Then
                    newlist.Add(signaldata(n + i))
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
