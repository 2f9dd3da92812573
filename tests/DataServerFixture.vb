Imports System.Diagnostics
Imports System.Net
Imports System.Net.Sockets
Imports System.Xml

''' <summary>
''' Starts the DataServer stand-in (stubs/DataServer, found through dataserver.path beside the tests) on a free
''' loopback port, points the dataserver element of settings.xml in the working folder at it and calls
''' DataServerSetting.Apply. Dispose stops the server and puts settings.xml back as it was.
''' </summary>
Public Class DataServerFixture
    Implements IDisposable

    Public ReadOnly Address As String
    Public ReadOnly DataFolder As String
    Private ReadOnly server As Process
    Private ReadOnly oldSettings As String

    Public Sub New()
        Dim exe As String = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "dataserver.path")).Trim
        DataFolder = Path.Combine(Path.GetDirectoryName(exe), "data")
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Dim mono As Boolean = Type.GetType("Mono.Runtime") IsNot Nothing
        Dim info As New ProcessStartInfo(If(mono, "mono", exe), If(mono, """" & exe & """ ", "") & port) With {
            .UseShellExecute = False, .RedirectStandardOutput = True}
        server = Process.Start(info)
        ' The server prints one line once it listens.
        Dim ready = server.StandardOutput.ReadLineAsync()
        If Not ready.Wait(30000) OrElse ready.Result Is Nothing Then
            If Not server.HasExited Then server.Kill()
            Throw New InvalidOperationException("DataServer did not start: " & exe)
        End If
        Address = "http://127.0.0.1:" & port

        If File.Exists("settings.xml") Then oldSettings = File.ReadAllText("settings.xml")
        Dim doc As New XmlDocument
        doc.LoadXml(If(oldSettings, "<settings/>"))
        Dim node As XmlNode = doc.SelectSingleNode("/settings/dataserver")
        If node Is Nothing Then node = doc.DocumentElement.AppendChild(doc.CreateElement("dataserver"))
        node.InnerText = Address
        doc.Save("settings.xml")
        LorveRio.DataServerSetting.Apply()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If oldSettings Is Nothing Then File.Delete("settings.xml") Else File.WriteAllText("settings.xml", oldSettings)
        LorveRio.DataServerSetting.Apply()
        If Not server.HasExited Then server.Kill()
        server.WaitForExit(5000)
        server.Dispose()
    End Sub
End Class

<CollectionDefinition("DataServer")>
Public Class DataServerCollection
    Implements ICollectionFixture(Of DataServerFixture)
End Class
