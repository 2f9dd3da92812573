''' <summary>
''' Computes momentum and percentage rate of change over ichart's closes into two parallel per-bar
''' lists. create must run first; rocdata, momentumdata and roclists only index what it stored, with
''' rocdata passing values within ±200 and roclists turning the placeholder into 0.
''' </summary>
Module RocCalculator
    Public RocValues As New ArrayList
    Dim momentum As New ArrayList
    Public Function create(ByVal m As Integer)
        Try
            Dim ndex As Integer = 0
            RocValues.Clear()
            momentum.Clear()
            ' The first m bars have no base close, so they hold the 1.79E+308 placeholder.
            While ndex < m
                RocValues.Add(1.79E+308)
                momentum.Add(1.79E+308)
                ndex += 1
            End While
            ' Stops at ichart.countlist(0), so both lists end with one entry per bar, aligned by
            ' index with the closes.
            While ndex < ichart.countlist(0)
                Dim d As Double = ichart.closelst(ndex)
                ' The base is m bars back: with m=10, closes 100 then 110 give momentum 10 and
                ' ROC 10.
                Dim b As Double = ichart.closelst(ndex - m)
                ' A zero base close yields infinity or NaN rather than an exception, and rocdata
                ' then returns the placeholder for it.
                Dim r As Double = ((d - b) / b) * 100
                momentum.Add(d - b)
                RocValues.Add(r)
                ndex += 1
            End While
        Catch ex As Exception
        End Try
    End Function
    Public Function rocdata(ByVal m As Integer)
        Try
            ' The bounds are exclusive, so exactly 200 or -200 also comes back as the placeholder.
            If RocValues(m) > -200 And RocValues(m) < 200 Then
                Return RocValues(m)
            Else
                Return 1.79E+308
            End If
        Catch ex As Exception
        End Try
    End Function
    Public Function momentumdata(ByVal n As Integer)
        Try
            Return momentum(n)
        Catch ex As Exception
        End Try
    End Function
    Public Function roclists(ByVal n As Integer, ByVal m As Integer)
        Try
            Dim c As Integer = 0
            Dim oc As New ArrayList
            While c < m
                ' Only the placeholder reaches 1000 here, so roclists(8, 3) after create(10) gives
                ' 0, 0 and then bar 10's ROC.
                If rocdata(n + c) < 1000 Then
                    oc.Add(rocdata(n + c))
                Else
                    oc.Add(0)
                End If
                c += 1
            End While
            Return oc
        Catch ex As Exception
        End Try
    End Function
End Module
