' Reads feeds over HTTP from a FeedServer through Feed.Read. It covers a full RSS 2.0 item with a
' category and an enclosure, gzip answers, two threads reading at once into one logs folder, and
' the errors raised for missing, empty and non-feed answers. NewFolder gives each test its own
' temporary folder ending in a separator, because the log file path is built by appending a file
' name to it. Logging is on in the first two tests and off in the last one, where the folder must
' stay empty.
Imports System.IO
Imports System.Net

Public Class FeedReadTests
    Private Const Rss20 As String = "<?xml version=""1.0""?><rss version=""2.0""><channel><title>News</title><link>http://example.com/</link>" &
        "<item><title>First</title><link>http://example.com/1</link><description>Body</description><pubDate>Tue, 10 Jun 2003 04:00:00 +0200</pubDate>" &
        "<category>Tech</category><enclosure url=""http://example.com/a.mp3"" length=""1234"" type=""audio/mpeg""/></item></channel></rss>"

    Private Shared Function NewFolder() As String
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName & Path.DirectorySeparatorChar
    End Function

    <Fact>
    Public Sub ReadsGzipFeedOverHttpAndLogs()
        Using server As New FeedServer
            server.Bodies("/feed") = Rss20
            Dim logsFolder As String = NewFolder()
            Dim request As HttpWebRequest = WebRequest.Create(server.Url & "feed")
            request.Headers.Add("Accept-Encoding", "gzip")

            Dim result As Feed = Feed.Read(request, "", logsFolder, True, "Tester/1.0")

            Assert.Equal(FeedVersion.RSS20, result.versionFeed)
            Assert.Equal(1, result.channels.Count)
            Dim channel As FeedChannel = result.channels(0)
            Assert.Equal("News", channel.title)
            Assert.Equal("http://example.com/", channel.link.ToString())
            Dim item As FeedItem = channel.items(0)
            Assert.Equal("First", item.title)
            Assert.Equal("http://example.com/1", item.link.ToString())
            Assert.Equal("Body", item.description)
            ' pubDate is stored as UTC text: 04:00 at +0200 on 10 June becomes "10/06/2003
            ' 02:00:00".
            Assert.Equal("10/06/2003 02:00:00", item.pubDate)
            Assert.Equal("Tech", item.categories(0).name)
            Assert.Equal("http://example.com/a.mp3", item.enclosure.url)
            ' The member name lenght is used as it stands; the enclosure's length attribute is
            ' read as a Long.
            Assert.Equal(1234L, item.enclosure.lenght)
            Assert.Equal("audio/mpeg", item.enclosure.type)
            Assert.Equal("Tester/1.0", server.LastUserAgent)
            Dim today As Date = Date.Now
            ' The log name joins year, month and day without zero padding, for example
            ' 2003_6_10_parser.txt for 10 June 2003, so the expected name is built the same way
            ' from the local date.
            Assert.True(File.Exists(logsFolder & today.Year & "_" & today.Month & "_" & today.Day & "_parser.txt"))
        End Using
    End Sub

    <Fact>
    Public Sub ReadsGzipAndPlainFeedsOnTwoThreadsAtOnce()
        Using server As New FeedServer
            server.Bodies("/feed") = Rss20
            Dim logsFolder As String = NewFolder()
            ' Each call makes 50 reads into the same logs folder, with or without gzip, so
            ' decompression and log writing run on both threads at once.
            Dim readMany = Sub(gzip As Boolean)
                               For i As Integer = 1 To 50
                                   Dim request As HttpWebRequest = WebRequest.Create(server.Url & "feed")
                                   If gzip Then request.Headers.Add("Accept-Encoding", "gzip")
                                   Assert.Equal("News", Feed.Read(request, "", logsFolder, True, "Tester/1.0").channels(0).title)
                               Next
                           End Sub
            ' The gzip loop runs on a pool thread while the plain loop runs on this one; Wait then
            ' rethrows any assertion failure from the pool thread, wrapped in an
            ' AggregateException.
            Dim gzipped As Task = Task.Run(Sub() readMany(True))
            readMany(False)
            gzipped.Wait()
        End Using
    End Sub

    <Fact>
    Public Sub ReadReportsHttpAndFormatErrors()
        Using server As New FeedServer
            ' A body of Nothing makes the server answer 204 with no content.
            server.Bodies("/empty") = Nothing
            server.Bodies("/note") = "<?xml version=""1.0""?><note><title>Not a feed</title></note>"
            server.Bodies("/html") = "<html><body>"
            Dim logsFolder As String = NewFolder()
            Dim read = Function(path As String) Feed.Read(WebRequest.Create(server.Url & path), "", logsFolder, False, "Tester/1.0")

            ' An unknown path gets 404, which surfaces as a WebException rather than as an
            ' ApplicationException.
            Assert.Throws(Of WebException)(Function() read("missing"))
            Assert.Equal("Not a valid Url", Assert.Throws(Of ApplicationException)(Function() read("empty")).Message)
            Assert.Equal("Incorrect feed format", Assert.Throws(Of ApplicationException)(Function() read("note")).Message)
            ' HTML that is not even well-formed XML must give the same message as well-formed XML
            ' of the wrong kind.
            Assert.Equal("Incorrect feed format", Assert.Throws(Of ApplicationException)(Function() read("html")).Message)
            Assert.Empty(Directory.GetFiles(logsFolder))
        End Using
    End Sub
End Class
