''' <summary>
''' Checks that the page from ChartPageBuilder.blankNews contains the d3 version 4 banner, then the
''' TechanJS banner, then the jQuery banner; a missing banner fails the ordering check.
''' </summary>
Public Class ResourceTests

    <Fact>
    Public Sub ChartPageBuilderPagesHoldD3ThenTechanThenJquery()
        Dim html As String = LorveRio.ChartPageBuilder.blankNews("800", "600")
        Dim d3 As Integer = html.IndexOf("https://d3js.org Version 4.")
        Dim techan As Integer = html.IndexOf("TechanJS v")
        Dim jquery As Integer = html.IndexOf("jQuery v")
        Assert.True(d3 >= 0 AndAlso d3 < techan AndAlso techan < jquery, "d3, techan and jquery in that order")
    End Sub

End Class
