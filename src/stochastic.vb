' Builds two series per bar from the closing data in ichart. The fast value places each close
' within the low-high range of an m-value window, scaled to 0-100, and the slow value averages n
' consecutive fast values. create fills module-level lists, with a separate pair kept for m = 14,
' and it must run before any getter. Positions without enough history hold 1.79E+308, which the
' getters pass through and the list builders turn into 0.
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.Win32
Imports System.Data.OleDb
Imports System.Math
Module stochastic
    ''' <summary>
    ''' Fast and slow series from the latest create call with m other than 14, indexed like
    ''' ichart.closelst.
    ''' </summary>
    Private fasto As New ArrayList
    Private slosto As New ArrayList
    ''' <summary>
    ''' The same pair of series for m = 14. create clears all four lists on every call, so a call
    ''' with one m empties the other pair too.
    ''' </summary>
    Private fasto143 As New ArrayList
    Private slosto143 As New ArrayList
    ''' <summary>
    ''' The function's effect is refilling the lists, not returning a value. Any exception ends the
    ''' build silently, and the lists then hold only what was added before it.
    ''' </summary>
    Function create(ByVal m As Integer, ByVal n As Integer)
        Dim x As Integer = 0
        Dim y As Integer = 0
        Dim k As Integer = 0
        Dim select1 As Integer = 0
        Dim select2 As Double = 0
        Dim fastk1 As New ArrayList
        Dim fastk2 As New ArrayList
        ' Seeds for each window's running minimum and maximum, which are restored after every
        ' window.
        Dim total As Double = 100000000
        Dim maximum As Double = 0
        Try
            fasto.Clear()
            slosto.Clear()
            fasto143.Clear()
            slosto143.Clear()
            ' First index that has a fast value, m - 1, which is also where the first n-value
            ' average starts.
            Dim add = m - 1
            If m = 14 Then

                While x < 13
                    fastk1.Add(1.79E+308)
                    fastk2.Add(1.79E+308)
                    x = x + 1
                End While
                ' Window y goes to index y + 13, so the first window lines up with the first
                ' unpadded position.
                While x < ichart.countlist(0)
                    For Each num As Object In ichart.closelists(y, 14)
                        total = Math.Min(total, CDbl(num))
                        maximum = Math.Max(maximum, CDbl(num))
                    Next
                    fastk1.Add(total)
                    fastk2.Add(maximum)
                    total = 100000000
                    maximum = 0
                    y = y + 1
                    x = x + 1
                End While
                While k < 13

                    fasto143.Add(1.79E+308)
                    k = k + 1
                End While
                While k < ichart.countlist(0)
                    ' Example: with a window low of 10, a high of 20 and a close of 15, the result
                    ' is 100 * (15 - 10) / (20 - 10) = 50.
                    Dim result = 100 * (ichart.closelst(k) - fastk1(k)) / (fastk2.Item(k) - fastk1.Item(k))
                    fasto143.Add(result)
                    k = k + 1
                End While
                ' As below, the first slow value sits at index m + n - 2.
                While select1 < m + n - 2
                    slosto143.Add(1.79E+308)
                    select1 = select1 + 1
                End While
                While select1 < ichart.countlist(0)

                    ' Example with n = 3: the first slow value, at index 15, averages fast indices
                    ' 13 to 15. Each later pass shifts the range by one, and the last range ends
                    ' exactly at the final bar.
                    For Each numb As Object In fasto143.GetRange(add, n)

                        select2 = select2 + numb
                    Next
                    slosto143.Add(select2 / n)
                    select2 = 0
                    add = add + 1
                    select1 = select1 + 1
                End While
            Else
                ' For other window lengths the code adds m - 1 padding entries, then stores window
                ' y from ichart.closelists(y, m) at index y + m - 1.
                While x < m - 1
                    fastk1.Add(1.79E+308)
                    fastk2.Add(1.79E+308)
                    x = x + 1
                End While
                While x < ichart.countlist(0)
                    For Each num As Object In ichart.closelists(y, m)
                        total = Math.Min(total, CDbl(num))
                        maximum = Math.Max(maximum, CDbl(num))
                    Next
                    fastk1.Add(total)
                    fastk2.Add(maximum)
                    total = 100000000
                    maximum = 0
                    y = y + 1
                    x = x + 1
                End While
                While k < m - 1

                    fasto.Add(1.79E+308)
                    k = k + 1
                End While
                While k < ichart.countlist(0)
                    Dim result = 100 * (ichart.closelst(k) - fastk1(k)) / (fastk2.Item(k) - fastk1.Item(k))
                    fasto.Add(result)
                    k = k + 1
                End While
                While select1 < m + n - 2
                    slosto.Add(1.79E+308)
                    select1 = select1 + 1
                End While
                While select1 < ichart.countlist(0)

                    ' Example with m = 5 and n = 3: fast values start at index 4, and the first
                    ' slow value sits at index 6 and averages fast indices 4 to 6.
                    For Each numb As Object In fasto.GetRange(add, n)

                        select2 = select2 + numb
                    Next
                    slosto.Add(select2 / n)
                    select2 = 0
                    add = add + 1
                    select1 = select1 + 1
                End While
            End If

        Catch ex As Exception


        End Try
    End Function
    ''' <summary>
    ''' Returns the value at m when it lies strictly between -2 and 200, and otherwise returns the
    ''' 1.79E+308 marker, so padding and out-of-range results look alike. An index past the end
    ''' lands in the Catch, and the function returns Nothing.
    ''' </summary>
    Function fastdata143(ByVal m As Integer)
        Try
            If (fasto143(m) > -2 And fasto143(m) < 200) Then
                Return fasto143(m)
            Else
                Return 1.79E+308
            End If
        Catch ex As Exception

        End Try
    End Function
    Function slowdata143(ByVal m As Integer)
        Try
            If (slosto143(m) > -2 And slosto143(m) < 200) Then
                Return slosto143(m)
            Else
                Return 1.79E+308
            End If
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Applies the same filter to the general series; this and slowdata feed fastlists and
    ''' slowlists.
    ''' </summary>
    Function fastdata(ByVal m As Integer)
        Try
            If (fasto(m) > -2 And fasto(m) < 200) Then
                Return fasto(m)
            Else
                Return 1.79E+308
            End If
        Catch ex As Exception

        End Try
    End Function
    Function slowdata(ByVal m As Integer)
        Try
            If (slosto(m) > -2 And slosto(m) < 200) Then
                Return slosto(m)
            Else
                Return 1.79E+308
            End If
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Collects m consecutive fast values starting at index n. Any value not below 1000, which
    ''' includes the marker, is replaced by 0.
    ''' </summary>
    Function fastlists(ByVal n As Integer, ByVal m As Integer)
        Try
            Dim addd As Integer = 0
            Dim fastc As New ArrayList
            While addd < m
                If fastdata(n + addd) < 1000 Then
                    fastc.Add(fastdata(n + addd))
                Else
                    fastc.Add(0)
                End If
                addd = addd + 1
            End While
            Return fastc

        Catch ex As Exception


        End Try
    End Function
    ''' <summary>
    ''' Works like fastlists, but over the slow series.
    ''' </summary>
    Function slowlists(ByVal n As Integer, ByVal m As Integer)
        Try
            Dim addd As Integer = 0
            Dim slowc As New ArrayList
            While addd < m
                If slowdata(n + addd) < 1000 Then
                    slowc.Add(slowdata(n + addd))
                Else
                    slowc.Add(0)
                End If
                addd = addd + 1
            End While
            Return slowc

        Catch ex As Exception
        End Try
    End Function
End Module
