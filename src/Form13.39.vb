Partial Public Class Form13
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Empties the four panels of the multiple-charts view.
    ''' </summary>
    Public Function clearsplitchart()
        splitchart1.clearall()
        splitchart2.clearall()
        splitchart3.clearall()
        splitchart4.clearall()
        splitchart1.currentsymbol = ""
        splitchart2.currentsymbol = ""
        splitchart3.currentsymbol = ""
        splitchart4.currentsymbol = ""
        splitchart1.currentname = ""
        splitchart2.currentname = ""
        splitchart3.currentname = ""
        splitchart4.currentname = ""
    End Function

    ''' <summary>
    ''' How often find occurs in text; 0 when either is empty.
    ''' </summary>
    Public Function countString(ByVal text As String, ByVal find As String) As Integer
        If String.IsNullOrEmpty(text) OrElse String.IsNullOrEmpty(find) Then Return 0
        Return (text.Length - text.Replace(find, "").Length) \ find.Length
    End Function
End Class
