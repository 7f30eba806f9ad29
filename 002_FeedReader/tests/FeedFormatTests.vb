' Gives FeedReader an in-memory XML document for each supported format and checks the detected
' version and the channel and first-item fields. The cases tell formats apart by root element,
' version attribute or namespace: RDF with the 0.9 or 1.0 namespace, rss with version 0.91 or
' 0.92, and Atom 0.3 or 1.0 by namespace. An RSS 0.92 item with no link is expected to take the
' channel link. An Atom entry with no rel is expected to take its link as alternate and to ignore
' a rel="self" link. Relative links become about:blank.
Imports System.IO
Imports System.Text

Public Class FeedFormatTests
    <Theory>
    <InlineData("<rdf:RDF xmlns:rdf=""http://www.w3.org/1999/02/22-rdf-syntax-ns#"" xmlns=""http://my.netscape.com/rdf/simple/0.9/""><channel><title>C</title><link>http://example.com/</link></channel>" &
        "<item><title>I</title><link>http://example.com/1</link></item></rdf:RDF>", FeedVersion.RSS090, "http://example.com/1")>
    <InlineData("<rss version=""0.91""><channel><title>C</title><link>http://example.com/</link><item><title>I</title><link>http://example.com/1</link></item></channel></rss>", FeedVersion.RSS091, "http://example.com/1")>
    <InlineData("<rss version=""0.92""><channel><title>C</title><link>http://example.com/</link><item><title>I</title></item></channel></rss>", FeedVersion.RSS092, "http://example.com/")>
    <InlineData("<rdf:RDF xmlns:rdf=""http://www.w3.org/1999/02/22-rdf-syntax-ns#"" xmlns=""http://purl.org/rss/1.0/""><channel><title>C</title><link>http://example.com/</link></channel>" &
        "<item><title>I</title><link>http://example.com/1</link></item></rdf:RDF>", FeedVersion.RSS10, "http://example.com/1")>
    <InlineData("<feed version=""0.3"" xmlns=""http://purl.org/atom/ns#""><title>C</title><link rel=""alternate"" href=""http://example.com/""/>" &
        "<entry><title>I</title><link rel=""alternate"" href=""http://example.com/1""/></entry></feed>", FeedVersion.ATOM03, "http://example.com/1")>
    <InlineData("<feed xmlns=""http://www.w3.org/2005/Atom""><title>C</title><link rel=""alternate"" href=""http://example.com/""/>" &
        "<entry><title>I</title><link rel=""self"" href=""http://example.com/self""/><link rel=""alternate"" href=""http://example.com/1""/></entry></feed>", FeedVersion.ATOM10, "http://example.com/1")>
    <InlineData("<feed xmlns=""http://www.w3.org/2005/Atom""><title>C</title><link href=""http://example.com/""/>" &
        "<entry><title>I</title><link href=""http://example.com/1""/></entry></feed>", FeedVersion.ATOM10, "http://example.com/1")>
    <InlineData("<feed xmlns=""http://www.w3.org/2005/Atom""><title>C</title><link rel=""alternate"" href=""http://example.com/""/>" &
        "<entry><title>I</title><link rel=""alternate"" href=""entries/1.html""/></entry></feed>", FeedVersion.ATOM10, "about:blank")>
    Public Sub ReadsEachFormatThroughItsTable(ByVal xml As String, ByVal version As FeedVersion, ByVal itemLink As String)
        ' Reading from a MemoryStream needs no web request, so these tests run without a
        ' FeedServer.
        Dim result As Feed = New FeedReader(New MemoryStream(Encoding.UTF8.GetBytes(xml))).Read("", "", False)

        Assert.Equal(version, result.versionFeed)
        Dim channel As FeedChannel = result.channels(0)
        Assert.Equal("C", channel.title)
        Assert.Equal("http://example.com/", channel.link.ToString())
        Assert.Equal("I", channel.items(0).title)
        ' Links come back as Uri objects, so the comparison goes through ToString; about:blank is
        ' what a link that cannot be taken as an absolute address turns into.
        Assert.Equal(itemLink, channel.items(0).link.ToString())
    End Sub

    <Fact>
    Public Sub ReadsRssItemsWithoutTitleOrWithLinksThatAreNotUris()
        Dim xml As String = "<rss version=""2.0""><channel><title>C</title><link>http://example.com/</link>" &
            "<item><description>Only a description</description><link/></item><item><title>Relative</title><link>posts/1.html</link></item></channel></rss>"

        ' Two items are expected. The first has only a description, so its title reads as "" and
        ' its empty link reads as about:blank. The second has a title, and its relative link also
        ' becomes about:blank instead of failing the read.
        Dim items As FeedItemCollection = New FeedReader(New MemoryStream(Encoding.UTF8.GetBytes(xml))).Read("", "", False).channels(0).items

        Assert.Equal(2, items.Count)
        Assert.Equal("", items(0).title)
        Assert.Equal("Only a description", items(0).description)
        Assert.Equal("about:blank", items(0).link.ToString())
        Assert.Equal("Relative", items(1).title)
        Assert.Equal("about:blank", items(1).link.ToString())
    End Sub
End Class
