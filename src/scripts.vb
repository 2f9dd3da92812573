''' <summary>
''' Joins three embedded script resources, each in script tags, into one HTML string.
''' </summary>
Module scripts
    Public import As String = "<script>" + My.Resources.d3_v4_min + "</script>" + vbNewLine + "<script>" + My.Resources.techan_min + "</script>" + vbNewLine + "<script>" + My.Resources.jquery + "</script>"
End Module
