' Serves test feeds on a free localhost port with HttpListener. The constructor gets a free port
' from a TcpListener bound to port 0, then starts the HttpListener on that port and queues the
' first asynchronous accept. Each Answer call queues the next accept before it handles its
' request, so requests keep being taken until Dispose closes the listener. Bodies and
' LastUserAgent are shared between the test thread and the listener callbacks.
Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

''' <summary>
''' Test helper: a feed server on localhost. Each path answers with its body (gzip-compressed when
''' the request asks for gzip), a path whose body is Nothing answers 204 and any other path 404.
''' </summary>
Public Class FeedServer
    Implements IDisposable

    Private listener As New HttpListener
    Public ReadOnly Url As String
    Public ReadOnly Bodies As New Dictionary(Of String, String)
    Public LastUserAgent As String

    Public Sub New()
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        ' Port 0 lets the system pick an unused port; the probe is stopped so that the
        ' HttpListener can bind the same port.
        Url = "http://localhost:" & CType(probe.LocalEndpoint, IPEndPoint).Port & "/"
        probe.Stop()
        listener.Prefixes.Add(Url)
        listener.Start()
        listener.BeginGetContext(AddressOf Answer, Nothing)
    End Sub

    Private Sub Answer(ByVal result As IAsyncResult)
        Dim context As HttpListenerContext
        ' Once Dispose has closed the listener, EndGetContext throws, and the callback then
        ' returns without queueing another accept.
        Try
            context = listener.EndGetContext(result)
        Catch ex As Exception
            Return
        End Try
        ' The next accept is queued before this request is handled, so requests from the
        ' two-thread test can be served at the same time.
        listener.BeginGetContext(AddressOf Answer, Nothing)
        LastUserAgent = context.Request.UserAgent
        Dim path As String = context.Request.Url.AbsolutePath
        Dim response As HttpListenerResponse = context.Response
        If Not Bodies.ContainsKey(path) Then
            response.StatusCode = 404
        ElseIf Bodies(path) Is Nothing Then
            response.StatusCode = 204
        Else
            Dim data() As Byte = Encoding.UTF8.GetBytes(Bodies(path))
            ' Prefixing "" turns a missing header (Nothing) into an empty string, so Contains can
            ' be called on it.
            If ("" & context.Request.Headers("Accept-Encoding")).Contains("gzip") Then
                Dim packed As New MemoryStream
                ' The GZipStream has to be closed before ToArray so that its final block and
                ' footer reach packed; ToArray still works on the closed MemoryStream.
                Using zip As New GZipStream(packed, CompressionMode.Compress)
                    zip.Write(data, 0, data.Length)
                End Using
                data = packed.ToArray()
                response.AddHeader("Content-Encoding", "gzip")
            End If
            response.OutputStream.Write(data, 0, data.Length)
        End If
        ' Closing the response sends it, including the 404 and 204 answers, which carry no body.
        response.Close()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        listener.Close()
    End Sub
End Class
