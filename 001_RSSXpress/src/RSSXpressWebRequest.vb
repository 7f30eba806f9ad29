' Builds HttpWebRequest objects configured from the Connection section of options.ini in the
' caller form's configPath, which is re-read on every call. GetFeedWebRequest completes the feed
' URL with FormatURL, asks for gzip and uses the proxy only when UseProxy finds the host outside
' the noProxyFor list. GetHttpWebRequest takes its URL and credentials as given and uses the proxy
' whenever useProxy is set.
Imports System.Net
Imports System.Web
Imports System.IO

Public Class RSSXpressWebRequest
    Private Shared Function UseProxy(ByVal hwebrequest As HttpWebRequest, ByVal noProxyFor As String) As Boolean
        Dim noProxyHosts() As String
        Dim result As Boolean
        Dim noProxyHost As String
        Dim separators() As Char = {","c, ";"c, " "c}

        ' Wildcards are dropped and each piece is a case-insensitive substring test, so "*.local;
        ' intranet" yields ".local", "" and "intranet"; host "srv.local" contains ".local" and
        ' gets False, while the empty piece is skipped.
        noProxyFor = noProxyFor.Replace("*", "")
        noProxyHosts = noProxyFor.Split(separators)
        result = True
        For Each noProxyHost In noProxyHosts
            If Not noProxyHost = "" Then
                If hwebrequest.Address.Host.ToLower.Contains(noProxyHost.ToLower) Then
                    result = False
                    Exit For
                End If
            End If
        Next
        Return result
    End Function

    Private Shared Function FormatURL(ByVal url As String) As String
        'Check if the string is a complete URL. Otherwise, add http://
        If url.StartsWith("http") Then
            Return url
        Else
            Return "http://" & url
        End If
    End Function

    Public Shared Function GetFeedWebRequest(ByVal feedTag As TreeviewFeed, ByVal callerform As Form1) As HttpWebRequest
        Dim hwebrequest As HttpWebRequest
        Dim applicationoptions As INIReader

        applicationoptions = New INIReader(callerform.configPath & "\options.ini")
        ' WebRequest.Create returns a WebRequest, and the implicit cast to HttpWebRequest fails at
        ' run time for schemes other than http and https.
        hwebrequest = WebRequest.Create(FormatURL(feedTag.GetUrl))
        hwebrequest.Method = "GET"
        ' AutomaticDecompression is not set, so a gzip response body arrives still compressed.
        hwebrequest.Headers.Add("Accept-Encoding", "gzip")
        If applicationoptions.ReadBoolean("Connection", "useProxy") AndAlso UseProxy(hwebrequest, applicationoptions.ReadString("Connection", "noProxyFor")) Then
            Dim myWebProxy As WebProxy
            ' Integer.Parse throws if proxyPort is empty or not numeric.
            myWebProxy = New WebProxy(applicationoptions.ReadString("Connection", "proxyAddress"), Integer.Parse(applicationoptions.ReadString("Connection", "proxyPort")))
            ' With proxyAutoConfig the proxy gets the current user's default credentials;
            ' otherwise it gets the stored username and decrypted password.
            If applicationoptions.ReadBoolean("Connection", "proxyAutoConfig") Then
                myWebProxy.Credentials = CredentialCache.DefaultCredentials
            Else
                myWebProxy.Credentials = New NetworkCredential(applicationoptions.ReadString("Connection", "proxyUsername"), Crypt.DecryptString(applicationoptions.ReadString("Connection", "proxyPassword")))
            End If
            hwebrequest.Proxy = myWebProxy
        End If
        ' HttpWebRequest.Timeout is in milliseconds.
        hwebrequest.Timeout = applicationoptions.ReadInteger("Connection", "timeout")
        ' Feed credentials are set only for a non-empty username, with the stored password
        ' decrypted first.
        If Not feedTag.getUsername = "" Then
            hwebrequest.Credentials = New NetworkCredential(feedTag.getUsername, Crypt.DecryptString(feedTag.getPassword))
        End If
        Return hwebrequest
    End Function

    ' This function was created to avoid duplication of code. It initializes the web request based on the url and login and password specified.
    Public Shared Function GetHttpWebRequest(ByVal url As String, ByVal username As String, ByVal password As String, ByVal callerform As Form1) As HttpWebRequest
        Dim hwebrequest As HttpWebRequest
        Dim applicationoptions As INIReader

        applicationoptions = New INIReader(callerform.configPath & "\options.ini")
        hwebrequest = WebRequest.Create(url)
        hwebrequest.Method = "GET"
        ' The noProxyFor list is not consulted here, and no gzip header is sent.
        If applicationoptions.ReadBoolean("Connection", "useProxy") Then
            Dim myWebProxy As WebProxy
            myWebProxy = New WebProxy(applicationoptions.ReadString("Connection", "proxyAddress"), Integer.Parse(applicationoptions.ReadString("Connection", "proxyPort")))
            If applicationoptions.ReadBoolean("Connection", "proxyAutoConfig") Then
                myWebProxy.Credentials = CredentialCache.DefaultCredentials
            Else
                myWebProxy.Credentials = New NetworkCredential(applicationoptions.ReadString("Connection", "proxyUsername"), Crypt.DecryptString(applicationoptions.ReadString("Connection", "proxyPassword")))
            End If
            hwebrequest.Proxy = myWebProxy
        End If
        hwebrequest.Timeout = applicationoptions.ReadInteger("Connection", "timeout")
        If Not username = "" Then
            ' The password is used exactly as passed, with no decryption.
            hwebrequest.Credentials = New NetworkCredential(username, password)
        End If
        Return hwebrequest
    End Function
End Class
