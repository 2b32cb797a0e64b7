Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports Xunit

' Serves a copy of the built src/ with host/start on a free loopback port, so that the tracked data files stay as they are.
Public Class Site
    Implements IDisposable

    ''' <summary>
    ''' A GUID in "N" format makes a fresh temporary folder for each fixture; Records reads the data
    ''' files from this copy.
    ''' </summary>
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "solrirex-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly address As String
    Private ReadOnly server As Process

    Public Sub New()
        ' Goes four levels up from the test binary folder to reach the folder that holds both src
        ' and host.
        Dim root = Path.GetFullPath(Path.Combine(AppContext.BaseDirectory, "../../../.."))
        Dim source = Path.Combine(root, "src")
        For Each file In Directory.GetFiles(source, "*", SearchOption.AllDirectories)
            Dim relative = Path.GetRelativePath(source, file)
            ' Skips build intermediates under obj; the prefix check also skips any other top-level
            ' name starting with "obj".
            If relative.StartsWith("obj") Then Continue For
            Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(Folder, relative)))
            System.IO.File.Copy(file, Path.Combine(Folder, relative))
        Next
        ' Port 0 lets the system pick a free loopback port; the listener stops at once so the
        ' server can bind that port.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        address = "http://127.0.0.1:" & port
        ' The host/start script runs under bash and receives the copied folder and the port as its
        ' arguments.
        server = Process.Start("bash", {Path.Combine(root, "host/start"), Folder, port.ToString()})
        Using client = NewClient()
            ' Polls the home page up to 120 times, a second apart, for about two minutes;
            ' connection failures come out of Result as AggregateException and are swallowed so
            ' polling goes on.
            For attempt = 1 To 120
                Try
                    If client.GetAsync("/").Result.IsSuccessStatusCode Then Return
                Catch ex As AggregateException
                End Try
                Threading.Thread.Sleep(1000)
            Next
        End Using
        ' Reached only when no poll got a success status, so the fixture and every test using it
        ' fail.
        Throw New Exception("the site did not start")
    End Sub

    ' A browser of its own: its cookies hold one session.
    Public Function NewClient() As HttpClient
        ' The base address lets tests pass relative URLs; the three-minute timeout leaves room for
        ' slow first requests.
        Return New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer()}) With {.BaseAddress = New Uri(address), .Timeout = TimeSpan.FromMinutes(3)}
    End Function

    Public Shared Function GetPage(client As HttpClient, url As String) As String
        Dim response = client.GetAsync(url).Result
        ' Any non-success status fails the calling test with the URL and status in the message.
        Assert.True(response.IsSuccessStatusCode, url & " answered " & response.StatusCode)
        Return response.Content.ReadAsStringAsync().Result
    End Function

    ' GETs the form, POSTs its hidden fields and the given ones, and returns the page it leads to.
    Public Shared Function Submit(client As HttpClient, url As String, ParamArray fields As String()) As String
        Dim values As New Dictionary(Of String, String)
        ' Each hidden input's name and value are read by regex, assuming double-quoted attributes;
        ' values are HTML-decoded because the page renders them encoded.
        For Each input As Match In Regex.Matches(GetPage(client, url), "<input [^>]*type=""hidden""[^>]*>")
            values(Regex.Match(input.Value, "name=""([^""]*)""").Groups(1).Value) = WebUtility.HtmlDecode(Regex.Match(input.Value, "value=""([^""]*)""").Groups(1).Value)
        Next
        ' Fields come as alternating name and value pairs, and a given field overwrites a hidden
        ' one of the same name.
        For i = 0 To fields.Length - 1 Step 2
            values(fields(i)) = fields(i + 1)
        Next
        ' HttpClient follows redirects by default, so the returned text is the page the post leads
        ' to.
        Dim response = client.PostAsync(url, New FormUrlEncodedContent(values)).Result
        Assert.True(response.IsSuccessStatusCode, url & " answered " & response.StatusCode)
        Return response.Content.ReadAsStringAsync().Result
    End Function

    Public Shared Function Checkout(client As HttpClient) As String
        ' The same customer data is used for every checkout, with an ampersand in the address to
        ' test encoding.
        Return Submit(client, "/Home/checkoutinfo", "Fullname", "Ana Cruz", "Address", "Unit 2 & 3, 1 Mabini St", "Mobile", "09170000000", "email", "ana@example.com", "deliverydate", "2027-01-05", "deliverytime", "10:00")
    End Function

    Public Shared Function Book(client As HttpClient, guests As String, package As String) As String
        Return Submit(client, "/Home/cateringbooking", "fullname", "Lito Lim", "address", "9 Luna St", "mobile", "09180000000", "emailaddress", "lito@example.com", "eventdate", "2027-02-14", "time", "17:00", "numguest", guests, "package", package, "notes", "Wedding & reception")
    End Function

    Public Function Records(file As String, name As String) As List(Of XElement)
        ' The file is loaded fresh on each call, so results show the server's latest write; only
        ' direct children of the root with the given name are returned.
        Return XDocument.Load(Path.Combine(Folder, "database", file)).Root.Elements(name).ToList()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Kill(True) ends the whole process tree, including the server the script started, before
        ' the copied folder is deleted.
        server.Kill(True)
        server.WaitForExit()
        Directory.Delete(Folder, True)
    End Sub
End Class

''' <summary>
''' The definition ties the name "site" to one Site instance, created before the first test of the
''' collection and disposed after the last.
''' </summary>
<CollectionDefinition("site")>
Public Class SiteCollection
    Implements ICollectionFixture(Of Site)
End Class
