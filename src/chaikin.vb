''' <summary>
''' Builds a per-bar list, CMF, from the price and volume lists exposed by ichart. create must run
''' first: for each bar it scales volume by where the close sits within the high-low range, then
''' sums that over m bars and divides by the matching volume sum. It pads the first m-1 slots with a
''' placeholder. GetMoneyFlowValue and cmflists read CMF afterward.
''' </summary>
Module chaikin
    Dim CMF As New ArrayList
    Function create(m As Integer)
        Try
            Dim high As Double
            Dim low As Double
            Dim closeValue As Double
            Dim volumeValue As Double
            Dim moneyFlowVolume As Double
            Dim e As Integer = 0
            Dim j As Integer = 0
            Dim k As Integer = 0
            Dim n As Integer = 0
            Dim fsum As Double = 0
            Dim vsum As Double = 0
            Dim vd As ArrayList = New ArrayList
            Dim vol As Object

            ' Clearing makes every call rebuild CMF from scratch rather than append to the
            ' previous run.
            CMF.Clear()

            'Compute N period Volume Price
            While e < ichart.countlist(0)
                high = ichart.highlst(e)
                low = ichart.lowlst(e)
                closeValue = ichart.closelst(e)
                volumeValue = ichart.volume(e)
                ' A bar with equal high and low contributes 0 instead of dividing by zero; e.g.
                ' high 10, low 6, close 9, volume 200 gives ((3-1)/4)*200 = 100.
                If high - low <> 0 Then
                    moneyFlowVolume = ((((closeValue - low) - (high - closeValue)) / (high - low)) * volumeValue)
                Else
                    moneyFlowVolume = 0
                End If
                vd.Add(moneyFlowVolume)
                e += 1
            End While

            'Compute for Normalize Volume
            While j < (m - 1)
                CMF.Add(1.79E+308)
                j += 1
            End While
            While j < ichart.countlist(0)
                ' k and n advance together, so the money-flow window and the volume window from
                ' ichart.vollists start at the same bar.
                For Each vol In vd.GetRange(k, m)
                    fsum += vol
                Next
                For Each vol In ichart.vollists(n, m)
                    If IsNumeric(vol) = True Then
                        vsum += vol
                    End If
                Next
                CMF.Add((fsum / vsum))
                fsum = 0
                vsum = 0
                k += 1
                n += 1
                j += 1
            End While

        Catch ex As Exception
            Throw
        End Try
    End Function

    Function GetMoneyFlowValue(n As Integer)
        Try
            ' Only values strictly between -2 and 2 pass through, so the placeholders come back as
            ' 1.79E+308.
            If CMF(n) > -2 And CMF(n) < 2 Then
                Return CMF(n)
            Else
                Return 1.79E+308
            End If
        Catch ex As Exception

        End Try
    End Function

    Function cmflists(n As Integer, m As Integer)
        Try
            Dim i As Integer = 0
            Dim cmfs As New ArrayList
            While i < m
                ' Values of 1000 or more, which in practice are the placeholders, become 0, so the
                ' result always holds m numbers starting at index n.
                If GetMoneyFlowValue(n + i) < 1000 Then
                    cmfs.Add(GetMoneyFlowValue(n + i))
                Else
                    cmfs.Add(0)
                End If
                i += 1
            End While
            Return cmfs
        Catch ex As Exception
        End Try
    End Function

End Module
