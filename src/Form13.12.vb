' Converts strings from the chart page into shared form state: trend line endpoints, support and
' resistance levels, and the brushed low/high range. highlow stores the brush range, and
' srdragenter and supres use it to seed suplevel, reslevel and newsupstance the first time a level
' is needed. srdragenter records in srtype which line a drag began on, and supres then writes the
' dropped value into that level and pushes both levels to the visible browser chart. Every method
' swallows exceptions, so bad input can leave state unchanged or only partly updated.
Imports Newtonsoft
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Security.Cryptography
Imports System.Text.Encoding
Imports System.Globalization
Imports MetaLib

Partial Public Class Form13
    Inherits System.Windows.Forms.Form


    Public Function GetTrendLineData(ByVal str As String)
        Try
            If str = "" Then Exit Function
            Dim point() As String
            point = str.Split(",")
            Dim startdate As Date
            Dim enddate As Date
            ' Input is "start,startValue,end,endValue", and both dates must match this pattern
            ' exactly, with invariant English month abbreviations.
            startdate = DateTime.ParseExact(point(0), "dd-MMM-yyyy HH:mm.ss", DateTimeFormatInfo.InvariantInfo)
            enddate = DateTime.ParseExact(point(2), "dd-MMM-yyyy HH:mm.ss", DateTimeFormatInfo.InvariantInfo)
            ' Month is reduced by one because JavaScript Date months are zero-based, so month 3
            ' becomes 2; both values are embedded as quoted strings.
            dragtrendlinedata = "[{ start: { date: new Date(" & startdate.Year & "," & startdate.Month - 1 & "," & startdate.Day & "," & startdate.Hour & "," & startdate.Minute & "," & startdate.Second & "), value: '" & point(1) & "' }, end: { date: new Date(" & enddate.Year & "," & enddate.Month - 1 & "," & enddate.Day & "," & enddate.Hour & "," & enddate.Minute & "," & enddate.Second & "), value: '" & point(3) & "' }}];"
        Catch ex As Exception
        End Try
    End Function

    Public Function SetDragTrendLineData(ByVal str As String)
        Try
            If str = "" Then Exit Function
            dragtrendlinedata = System.Convert.ToString(str)
        Catch ex As Exception
        End Try
    End Function

    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        Try
            ' Turning the mode on clears percent mode and starts the background worker;
            ' chartrefresh is set only when a trend line already has data.
            If stplossline = 0 Then
                stplossline = 1
                percentline = 0

                If trendline = 1 And dragtrendlinedata <> "" Then
                    chartrefresh = True
                End If
                Button6.Image = My.Resources.percent
                Button9.Image = My.Resources.suspstance_outline
                BackgroundWorker9.RunWorkerAsync()

            ElseIf stplossline = 1 Then
                ' Turning the mode off redraws through showchart(0).
                stplossline = 0
                Button9.Image = My.Resources.suspstance
                showchart(0)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Function supres(ByVal str As Double)
        Try
            If IsNumeric(str) = True Then
                ' A suplevel of zero means the levels are unset, so they are seeded from the
                ' brushed range, and any stored trend line is dropped.
                If suplevel = 0 Then
                    suplevel = brushlow
                    reslevel = brushhigh
                    newsupstance.Clear()
                    newsupstance.Add(suplevel)
                    newsupstance.Add(reslevel)
                    If trendline = 1 Then
                        chartrefresh = False
                        dragtrendlinedata = ""
                    End If
                Else
                    ' When srtype is empty, neither level changes, but both are still sent to the
                    ' chart.
                    If srtype = "sup" Then
                        suplevel = str
                    ElseIf srtype = "res" Then
                        reslevel = str
                    End If
                End If
                ' Only one browser is updated, and WebBrowser2 wins if both are visible.
                If WebBrowser2.Visible = True Then
                    WebBrowser2.Document.InvokeScript("getsuplevel", New Object() {suplevel})
                    WebBrowser2.Document.InvokeScript("getreslevel", New Object() {reslevel})
                ElseIf WebBrowser4.Visible = True Then
                    WebBrowser4.Document.InvokeScript("getsuplevel", New Object() {suplevel})
                    WebBrowser4.Document.InvokeScript("getreslevel", New Object() {reslevel})
                End If

            End If
        Catch ex As Exception
        End Try
    End Function

    Public Function srdragenter(ByVal str As String)
        Try
            Dim sup, res
            If suplevel = 0 Then
                suplevel = brushlow
                reslevel = brushhigh
                newsupstance.Clear()
                newsupstance.Add(suplevel)
                newsupstance.Add(reslevel)
                sup = suplevel
                res = reslevel
            Else
                ' After seeding, the drag is matched against the original seeded values in
                ' newsupstance, not against the current levels.
                sup = newsupstance(0).ToString()
                res = newsupstance(1).ToString()
            End If

            srtype = ""
            ' Only an exact match sets srtype, so supres ignores a drop on anything else.
            If str = sup Then
                srtype = "sup"
            ElseIf str = res Then
                srtype = "res"
            End If

        Catch ex As Exception
        End Try
    End Function


    Public Function highlow(ByVal str As String)
        Try
            Dim low, high
            If str = "" Then Exit Function
            Dim discpoint() As String
            ' Expects "low,high"; missing parts throw and are swallowed.
            discpoint = str.Split(",")
            low = discpoint(0)
            high = discpoint(1)
            brushlow = System.Convert.ToDouble(low)
            brushhigh = System.Convert.ToDouble(high)
        Catch ex As Exception
        End Try


    End Function

End Class
