' Checks how RSSXpressWebRequest builds requests from a feed node and the form's options.ini. Each
' test gets a new Form1 whose configPath is a fresh temporary folder. That folder holds a
' [connection] section with a proxy at proxy.lan:3128, a proxy login, a 30000 ms timeout and one
' extra line chosen by the test. GetFeedWebRequest is expected to add a missing scheme, ask for
' gzip, decrypt both stored passwords, and honour the bypass list and auto-config.
' GetHttpWebRequest is expected to use the proxy whatever the bypass list says, and to keep its
' password as given.
Imports System.IO
Imports System.Net

Public Class RSSXpressWebRequestTests
    ' "secret" encrypted as the README's openssl command does it.
    Private Const EncryptedSecret As String = "sFUhcGCkGLROhjq2jhnOZj=="
    Private Shared ReadOnly ProxyUri As New Uri("http://proxy.lan:3128/")

    Private Shared Function FormWithOptions(ByVal connection As String) As Form1
        Dim form As New Form1
        form.configPath = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        ' The section and key names here differ in case from other option files, and they still
        ' match because INIReader compares names ignoring case.
        File.WriteAllText(Path.Combine(form.configPath, "options.ini"), "[connection]" & vbCrLf & "UseProxy=true" & vbCrLf & "proxyAddress=proxy.lan" & vbCrLf &
            "proxyPort=3128" & vbCrLf & "proxyUsername=me" & vbCrLf & "proxyPassword=" & EncryptedSecret & vbCrLf & "timeout=30000" & vbCrLf & connection)
        Return form
    End Function

    Private Shared Function Feed(ByVal url As String) As TreeviewFeed
        Dim node As New TreeviewFeed
        node.setUrl(url)
        node.setUsername("reader")
        node.setPassword(EncryptedSecret)
        Return node
    End Function

    <Fact>
    Public Sub FeedRequestTakesOptionsAndDecryptsPasswords()
        ' The bypass list ends in empty entries (";;"), which must not break the read; example.com
        ' is not under *.lan, so the proxy still applies.
        Dim request As HttpWebRequest = RSSXpressWebRequest.GetFeedWebRequest(Feed("example.com/feed"), FormWithOptions("noProxyFor=*.lan;;"))

        Assert.Equal("http://example.com/feed", request.RequestUri.ToString())
        Assert.Equal("gzip", request.Headers("Accept-Encoding"))
        Assert.Equal(ProxyUri, request.Proxy.GetProxy(request.RequestUri))
        Dim proxyLogin As NetworkCredential = request.Proxy.Credentials
        Assert.Equal("me", proxyLogin.UserName)
        Assert.Equal("secret", proxyLogin.Password)
        Assert.Equal(30000, request.Timeout)
        Dim feedLogin As NetworkCredential = request.Credentials
        Assert.Equal("reader", feedLogin.UserName)
        Assert.Equal("secret", feedLogin.Password)
    End Sub

    <Fact>
    Public Sub FeedRequestSkipsProxyForListedHostsAndUsesDefaultCredentialsWithAutoConfig()
        ' Bypass patterns are expected to match hosts ignoring case ("*.LAN" against news.lan),
        ' and entries may be separated by a comma followed by a space.
        Dim bypassed As HttpWebRequest = RSSXpressWebRequest.GetFeedWebRequest(Feed("http://news.lan/feed"), FormWithOptions("noProxyFor=*.LAN, localhost"))
        Assert.NotEqual(ProxyUri, bypassed.Proxy.GetProxy(bypassed.RequestUri))

        Dim auto As HttpWebRequest = RSSXpressWebRequest.GetFeedWebRequest(Feed("example.com"), FormWithOptions("proxyAutoConfig=1"))
        Assert.Equal(ProxyUri, auto.Proxy.GetProxy(auto.RequestUri))
        ' With proxyAutoConfig set, the proxy login is the process's default credentials, not
        ' proxyUsername and proxyPassword.
        Assert.Same(CredentialCache.DefaultCredentials, auto.Proxy.Credentials)
    End Sub

    <Fact>
    Public Sub HttpRequestAlwaysTakesProxyAndPasswordAsGiven()
        ' The password here is plain text rather than Base64, and news.lan matches "*.lan", yet
        ' the request must still go through the proxy.
        Dim request As HttpWebRequest = RSSXpressWebRequest.GetHttpWebRequest("http://news.lan/", "reader", "plain", FormWithOptions("noProxyFor=*.lan"))

        Assert.Equal(ProxyUri, request.Proxy.GetProxy(request.RequestUri))
        Assert.Equal("plain", CType(request.Credentials, NetworkCredential).Password)
        Assert.Equal(30000, request.Timeout)
    End Sub
End Class
