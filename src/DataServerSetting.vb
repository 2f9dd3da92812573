' Points the program's requests for its market-data, news and licence hosts at the DataServer stand-in
' (stubs/DataServer) when settings.xml has <dataserver>http://127.0.0.1:PORT</dataserver>. Every request
' made through WebRequest.Create for those hosts (http and https) then goes to that address with the same
' path and query; without the element nothing changes.
Imports System.Net
Imports System.Xml

Public Module DataServerSetting
    Private ReadOnly hosts As String() = {"query1.finance.yahoo.com", "query2.finance.yahoo.com", "l1-query.finance.yahoo.com",
        "partner-query.finance.yahoo.com", "finance.yahoo.com", "ichart.finance.yahoo.com", "feeds.finance.yahoo.com", "www.vendor.example"}
    Private server As String = ""
    Private registered As Boolean = False

    Public Sub Apply()
        server = ""
        Try
            Dim doc As New XmlDocument
            doc.Load("settings.xml")
            Dim node As XmlNode = doc.SelectSingleNode("/settings/dataserver")
            If node IsNot Nothing Then server = node.InnerText.Trim.TrimEnd("/"c)
        Catch ex As Exception
        End Try
        If server = "" Or registered Then Return
        registered = True
        For Each host In hosts
            WebRequest.RegisterPrefix("http://" & host & "/", New Redirect)
            WebRequest.RegisterPrefix("https://" & host & "/", New Redirect)
        Next
    End Sub

    Private Class Redirect
        Implements IWebRequestCreate

        Public Function Create(uri As Uri) As WebRequest Implements IWebRequestCreate.Create
            If server = "" Then Return WebRequest.CreateDefault(uri)
            Return WebRequest.CreateDefault(New Uri(server & uri.PathAndQuery))
        End Function
    End Class
End Module
