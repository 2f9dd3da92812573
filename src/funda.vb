Imports System.Net
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Newtonsoft.Json

''' <summary>
''' Fundamentals of one stock for Form13, from the quote summary service. Each call keeps its
''' section as an HTML table (empty when there is no data) and returns the HTTP status.
''' </summary>
Module funda
    ''' <summary>
    ''' The income statements; Form13 counts a load with fewer than 50 characters here as no data.
    ''' </summary>
    Public incomestatement As String = ""
    Dim summary As String = ""
    Dim reports As String = ""

    Public Function statementSummary(ByVal stock As String)
        Return section(stock, "incomeStatementHistory", incomestatement)
    End Function

    Public Function quoteSummary(ByVal stock As String)
        Return section(stock, "summaryDetail,price", summary)
    End Function

    Public Function stockReports(ByVal stock As String)
        Return section(stock, "financialData,defaultKeyStatistics", reports)
    End Function

    ''' <summary>
    ''' The page shown in Form13's WebBrowser3 for the sections loaded last.
    ''' </summary>
    Public Function whitePage(ByVal stock As String) As String
        Return "<html><head><title>" & WebUtility.HtmlEncode(stock) & "</title><style>body{font-family:Arial;font-size:12px} td{padding:2px 12px}</style></head><body><h3>" & WebUtility.HtmlEncode(stock) & "</h3>" &
            summary & "<h4>Income statement</h4>" & incomestatement & "<h4>Financial data</h4>" & reports & "</body></html>"
    End Function

    ''' <summary>
    ''' One row per value that the reply gives formatted (its "fmt"), in reply order, so each year
    ''' of a statement starts at its endDate row.
    ''' </summary>
    Private Function section(ByVal stock As String, ByVal modules As String, ByRef html As String)
        Dim status As Integer = 0
        html = ""
        Try
            Dim json As String = ichart.webget("https://query1.finance.yahoo.com/v10/finance/quoteSummary/" & stock & "?formatted=true&lang=en-US&region=US&modules=" & modules & "&corsDomain=finance.yahoo.com", "https://finance.yahoo.com/quote/" & stock & "/financials?p=" & stock, status)
            Dim doc As XmlDocument = JsonConvert.DeserializeXmlNode(json, "result")
            For Each node As XmlNode In doc.SelectNodes("//*[fmt]")
                html &= "<tr><td>" & Regex.Replace(node.Name, "([A-Z])", " $1") & "</td><td>" & WebUtility.HtmlEncode(node("fmt").InnerText) & "</td></tr>"
            Next
            If html <> "" Then html = "<table>" & html & "</table>"
        Catch ex As Exception
        End Try
        Return status
    End Function
End Module
