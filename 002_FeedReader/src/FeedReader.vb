' Parses an RSS 0.90–2.0 or Atom 0.3/1.0 document into a Feed with one channel and its items. The
' constructor loads the whole stream into an XmlDocument. Read then calls findFeedVersion, which
' picks the root node and stores the format on the feed, and chooses the matching pair of mapping
' tables. Read pulls each field through searchNode using the tables' paths, with getItemsNodes
' collecting the item elements. Tables are read by position, so every table of one kind must keep
' the same slot order. Item date parse failures are collected rather than thrown, and Close drops
' the document and feed afterwards.
Imports System.Xml
Imports System.IO
Public Class FeedReader

    Private xmlDocument As XmlDocument
    Private rootXmlNode As XmlNode
    Private feed As Feed
    Private exceptions As ExceptionCollection

    ''' <summary>
    ''' Marks a slot with no path for a format. It is stored as the string "#" in the tables below,
    ''' and most lookups in Read skip a slot equal to it.
    ''' </summary>
    Private Shared empty As Char = "#"c

    Private Shared channelRSS090_10() As String = {"channel", "title", "link", "description", empty, empty, empty, "dc:date", empty, "image/title", "image/url", "image/link", "dc:language", empty}

    Private Shared channelRSS091_092() As String = {"channel", "title", "link", "description", empty, "webMaster", "copyright", "lastBuildDate;dc:date", empty, "image/title", "image/url", "image/link", "language;dc:language", empty}

    Private Shared channelRSS20() As String = {"channel", "title", "link", "description", empty, "webMaster", "copyright", "lastBuildDate;dc:date", "category", "image/title", "image/url", "image/link", "language;dc:language", empty}

    Private Shared channelAtom03() As String = {empty, "title", "link", empty, "author/name", empty, "copyright", "modified", empty, empty, empty, empty, "dc:language", empty}

    Private Shared channelAtom10() As String = {empty, "title", "link[@rel='alternate']", "subtitle", "author/name", "author/email", "rights", "updated", "category", empty, "logo", empty, "dc:language", "icon"}

    ''' <summary>
    ''' Item tables, by slot: 0 item element name, 1 title, 2 link, 3 description, 4 author, 5
    ''' category, 6 comments, 7 date, 8 source, 9 guid, 10 enclosure element, and 11–13 the names of
    ''' the enclosure's url, length and type attributes.
    ''' </summary>
    Private Shared itemsRSS090() As String = {"item", "title", "link", empty, "dc:creator", "dc:subject", empty, "dc:date", empty, empty, empty, empty, empty, empty}

    Private Shared itemsRSS091_092() As String = {"item", "title", "link", "description", "dc:creator", "dc:subject", empty, "pubDate;dc:date", empty, empty, empty, empty, empty, empty}

    Private Shared itemsRSS10() As String = {"item", "title", "link", "description", "dc:creator", "dc:subject", empty, "dc:date", empty, empty, empty, empty, empty, empty}

    Private Shared itemsRSS20() As String = {"item", "title", "link", "description", "author;dc:creator", "category;dc:subject", "comments", "pubDate;dc:date", "source", "guid", "enclosure", "url", "length", "type"}

    Private Shared itemsAtom03() As String = {"entry", "title", "link[@rel='alternate']", "summary", empty, "dc:subject", empty, "modified", empty, "id", "enclosure", "url", "length", "type"}

    Private Shared itemsAtom10() As String = {"entry", "title", "link[@rel='alternate']", "summary", "author/name", "category;dc:subject", empty, "updated", empty, "id", "enclosure", "url", "length", "type"}

    Public Sub New(ByVal stream As IO.Stream)
        Me.exceptions = New ExceptionCollection
        xmlDocument = New XmlDocument
        Dim xmlReader As XmlTextReader = New XmlTextReader(stream)
        ' Whitespace-only text is dropped, so the ChildNodes scans in getItemsNodes and searchNode
        ' see no formatting nodes between elements.
        xmlReader.WhitespaceHandling = WhitespaceHandling.None
        ' With no resolver, external DTDs and entities named by the document are not fetched while
        ' loading.
        xmlReader.XmlResolver = Nothing
        ' Loading happens here, so malformed XML throws from the constructor, before Read can be
        ' called.
        xmlDocument.Load(xmlReader)
        feed = New Feed()
    End Sub

    ''' <summary>
    ''' Detects the format by looking for rss, then rdf:RDF, then feed anywhere in the document, and
    ''' the first one found decides. As side effects it sets rootXmlNode, which Read depends on, and
    ''' feed.versionFeed. It returns Empty, leaving rootXmlNode unset, when none of the three
    ''' exists.
    ''' </summary>
    Private Function findFeedVersion() As FeedVersion
        Dim xmlNode As XmlNode
        Dim xmlNodeList As XmlNodeList = xmlDocument.GetElementsByTagName("rss")
        ' Indexing an empty XmlNodeList gives Nothing, which the following check relies on to move
        ' to the next format.
        xmlNode = xmlNodeList(0)
        If Not xmlNode Is Nothing Then
            rootXmlNode = xmlNode
            Dim temp As String = ""
            ' Commas become dots, so a version written "2,0" matches "2.0". A missing attribute
            ' leaves "" and ends in NotSupported.
            If xmlNode.Attributes.GetNamedItem("version") IsNot Nothing Then temp = xmlNode.Attributes.GetNamedItem("version").InnerText.Replace(",", ".")
            Select Case temp
                Case "0.91"
                    feed.versionFeed = FeedVersion.RSS091
                    Return FeedVersion.RSS091
                Case "0.92"
                    feed.versionFeed = FeedVersion.RSS092
                    Return FeedVersion.RSS092
                Case "2.0"
                    feed.versionFeed = FeedVersion.RSS20
                    Return FeedVersion.RSS20
                Case Else
                    feed.versionFeed = FeedVersion.NotSupported
                    Return FeedVersion.NotSupported
            End Select
        End If
        xmlNodeList = xmlDocument.GetElementsByTagName("rdf:RDF")
        xmlNode = xmlNodeList(0)
        If Not xmlNode Is Nothing Then
            Dim temp As String = xmlNode.Attributes.GetNamedItem("xmlns").InnerText
            rootXmlNode = xmlNode
            ' RDF versions are told apart only by the default namespace URI: one URI gives RSS
            ' 0.90 and the other gives RSS 1.0. Any other namespace is NotSupported.
            Select Case temp
                Case "http://my.netscape.com/rdf/simple/0.9/"
                    feed.versionFeed = FeedVersion.RSS090
                    Return FeedVersion.RSS090
                Case "http://purl.org/rss/1.0/"
                    feed.versionFeed = FeedVersion.RSS10
                    Return FeedVersion.RSS10
                Case Else
                    feed.versionFeed = FeedVersion.NotSupported
                    Return FeedVersion.NotSupported
            End Select
        End If
        xmlNodeList = xmlDocument.GetElementsByTagName("feed")
        xmlNode = xmlNodeList(0)
        If Not xmlNode Is Nothing Then
            Dim temp As String = ""
            If xmlNode.Attributes.GetNamedItem("version") IsNot Nothing Then
                temp = xmlNode.Attributes.GetNamedItem("version").InnerText
            End If
            ' The Atom 2005 namespace means 1.0 even when a version attribute says otherwise.
            ' Without that namespace, version "0.3" gives Atom 0.3.
            If (xmlNode.Attributes.GetNamedItem("xmlns") IsNot Nothing AndAlso xmlNode.Attributes.GetNamedItem("xmlns").InnerText = "http://www.w3.org/2005/Atom") Then
                temp = "1.0"
            End If
            rootXmlNode = xmlNode
            Select Case temp
                Case "0.3"
                    feed.versionFeed = FeedVersion.ATOM03
                    Return FeedVersion.ATOM03
                Case "1.0"
                    feed.versionFeed = FeedVersion.ATOM10
                    Return FeedVersion.ATOM10
                Case Else
                    feed.versionFeed = FeedVersion.NotSupported
                    Return FeedVersion.NotSupported
            End Select
        End If
        Return FeedVersion.Empty
    End Function

    Private Function searchNode(ByVal xmlNode As XmlNode, ByVal path As String) As XmlNode
        Dim results As XmlNode = Nothing
        Dim paths() As String = path.Split("/"c)
        Dim attribute As String = ""
        Dim value As String = ""
        Dim alternateName As String = ""
        If paths(0).IndexOf("@") >= 0 Then
            Dim index = paths(0).IndexOf("=")
            Dim indexOpen = paths(0).IndexOf("[")
            Dim indexClose = paths(0).IndexOf("]")
            Dim indexAT = paths(0).IndexOf("@")
            ' For "link[@rel='alternate']", indexOpen is 4, indexAT 5, index 9 and indexClose 21.
            ' So the name is "link", the attribute is the 3 characters from 6 ("rel"), and the
            ' value is 21-9-3 = 9 characters from 11 ("alternate"), with both quotes dropped.
            alternateName = paths(0).Substring(0, indexOpen)
            attribute = paths(0).Substring((indexAT + 1), (index - indexAT - 1))
            value = paths(0).Substring((index + 2), (indexClose - index - 3))
        End If
        If (attribute = "") Then
            ' Item by name returns the first child element with that name, or Nothing.
            results = xmlNode.Item(paths(0))
        Else
            Dim xmlNodeList As XmlNodeList = xmlNode.ChildNodes
            Dim xmlNodeTemp As XmlNode
            For Each xmlNodeTemp In xmlNodeList
                ' An element without the attribute matches 'alternate', as Atom 1.0 reads a link without rel.
                If (xmlNodeTemp.Name = alternateName) AndAlso If(xmlNodeTemp.Attributes(attribute) Is Nothing, value = "alternate", xmlNodeTemp.Attributes(attribute).InnerText = value) Then
                    results = xmlNodeTemp
                    Exit For
                End If
            Next
        End If
        If results Is Nothing Then
            Return Nothing
        Else
            If paths.Length > 1 Then
                ' For "author/name", this looks up name inside the author element found in this
                ' call.
                Return searchNode(results, path.Substring(path.IndexOf("/") + 1))
            Else
                Return results
            End If
        End If
    End Function


    ''' <summary>
    ''' Collects the direct children of xmlNode whose name equals path, in document order, growing
    ''' the array by one per match. It returns Nothing, not an empty array, when no child matches,
    ''' so callers must test for Nothing.
    ''' </summary>
    Private Function getItemsNodes(ByVal xmlNode As XmlNode, ByVal path As String) As XmlNode()
        Dim xmlNodeTemp As XmlNode
        Dim itemsXmlNode() As XmlNode = Nothing
        Dim counter As Integer = 0
        Dim xmlNodeList As XmlNodeList
        xmlNodeList = xmlNode.ChildNodes
        For Each xmlNodeTemp In xmlNodeList
            If xmlNodeTemp.Name = path Then
                ReDim Preserve itemsXmlNode(counter)
                itemsXmlNode(counter) = xmlNodeTemp
                counter += 1
            End If
        Next
        Return itemsXmlNode
    End Function

    ''' <summary>
    ''' Builds the Feed from the loaded document, so it must run before Close. logsPathString and
    ''' activateLogs go to a Logs object for one line naming the detected version. Each optional
    ''' field is read only when its slot holds a path and the node exists; otherwise the target
    ''' object's default stays.
    ''' </summary>
    Public Function Read(ByVal lastBuildDate As String, ByVal logsPathString As String, ByVal activateLogs As Boolean) As Feed
        Dim logs As Logs = New Logs(logsPathString, activateLogs)
        Dim fv As FeedVersion = findFeedVersion()
        logs.WriteLogs("Feed version found: " & fv.ToString())
        Dim channel As FeedChannel
        Dim channelsMapping() As String
        Dim itemsMapping() As String
        Dim context As XmlNode = Nothing
        Dim image As FeedImage
        Dim items As FeedItemCollection
        Dim itemsXmlNode() As XmlNode
        Select Case fv
            Case FeedVersion.RSS090
                channelsMapping = channelRSS090_10
                itemsMapping = itemsRSS090
            Case FeedVersion.RSS091
                channelsMapping = channelRSS091_092
                itemsMapping = itemsRSS091_092
            Case FeedVersion.RSS092
                channelsMapping = channelRSS091_092
                itemsMapping = itemsRSS091_092
            Case FeedVersion.RSS10
                channelsMapping = channelRSS090_10
                itemsMapping = itemsRSS10
            Case FeedVersion.RSS20
                channelsMapping = channelRSS20
                itemsMapping = itemsRSS20
            Case FeedVersion.ATOM03
                channelsMapping = channelAtom03
                itemsMapping = itemsAtom03
            Case FeedVersion.ATOM10
                channelsMapping = channelAtom10
                itemsMapping = itemsAtom10
            ' NotSupported and Empty fall back to the RSS 2.0 tables.
            Case Else
                channelsMapping = channelRSS20
                itemsMapping = itemsRSS20
        End Select

        channel = New FeedChannel()
        ' Atom tables leave slot 0 empty because the feed element itself holds the channel fields.
        ' RSS tables name the channel child of the root.
        If channelsMapping(0) = empty Then
            context = rootXmlNode
        Else
            context = searchNode(rootXmlNode, channelsMapping(0))
        End If
        channel.title = searchNode(context, channelsMapping(1)).InnerText
        Dim link As XmlNode = searchNode(context, channelsMapping(2))
        If link IsNot Nothing Then
            ' Text that is a well-formed absolute URI wins. Otherwise the href attribute is used,
            ' as for an Atom link whose address is not in its text.
            If link.InnerText <> "" And System.Uri.IsWellFormedUriString(link.InnerText, UriKind.Absolute) Then
                channel.link = New Uri(link.InnerText)
            Else
                If link.Attributes.GetNamedItem("href") IsNot Nothing Then
                    channel.link = New Uri(link.Attributes.GetNamedItem("href").InnerText)
                End If
            End If
        End If
        If channelsMapping(3) <> empty Then
            Dim description As XmlNode = searchNode(context, channelsMapping(3))
            If Not description Is Nothing Then
                channel.description = description.InnerText
            End If
        End If
        If channelsMapping(4) <> empty Then
            ' Each alternative found overwrites the previous one, so the last path present in the
            ' list wins.
            Dim authorPaths() As String = channelsMapping(4).Split(";"c)
            For Each authorPath In authorPaths
                Dim node As XmlNode = searchNode(context, authorPath)
                If (node IsNot Nothing) Then
                    channel.authorName = node.InnerText
                End If
            Next
        End If
        If channelsMapping(5) <> empty Then
            Dim authorEmail As XmlNode = searchNode(context, channelsMapping(5))
            If authorEmail IsNot Nothing Then
                channel.authorEmail = authorEmail.InnerText
            End If
        End If
        If channelsMapping(6) <> empty Then
            Dim copyright As XmlNode = searchNode(context, channelsMapping(6))
            If copyright IsNot Nothing Then
                channel.copyright = copyright.InnerText
            End If
        End If
        If channelsMapping(7) <> empty Then
            ' Both alternatives are tried and each one found overwrites the previous. So dc:date
            ' wins over lastBuildDate when a channel has both, and the text is stored without
            ' parsing.
            Dim datePaths() As String = channelsMapping(7).Split(";"c)
            For Each datePath In datePaths
                Dim lastBuildNode As XmlNode = searchNode(context, datePath)
                If lastBuildNode IsNot Nothing Then
                    channel.lastBuildDate = lastBuildNode.InnerText
                End If
            Next
        End If
        If channelsMapping(8) <> empty Then
            ' Only the first matching category element is read, and the channel gets a one-element
            ' collection.
            Dim categoryNode As XmlNode = searchNode(context, channelsMapping(8))
            If (categoryNode IsNot Nothing) Then
                Dim categoryCollection As FeedCategoryCollection = New FeedCategoryCollection
                Dim category As FeedCategory = New FeedCategory
                category.name = categoryNode.InnerText
                ' Atom categories carry their name in the term attribute rather than as text.
                If (category.name = "" AndAlso Not (categoryNode.Attributes.GetNamedItem("term") Is Nothing)) Then
                    category.name = categoryNode.Attributes.GetNamedItem("term").InnerText
                End If
                categoryCollection.Add(category)
                channel.categories = categoryCollection
            End If
        End If
        image = New FeedImage()
        If channelsMapping(9) <> empty Then
            Dim imageTitleNode As XmlNode = searchNode(context, channelsMapping(9))
            If Not (imageTitleNode Is Nothing) Then
                image.title = imageTitleNode.InnerText
            End If
        End If
        If channelsMapping(10) <> empty Then
            Dim imageUrlNode As XmlNode = searchNode(context, channelsMapping(10))
            If Not (imageUrlNode Is Nothing) Then
                Try
                    ' A URL that is not a valid URI is skipped, leaving the image's url as it was.
                    image.url = New Uri(imageUrlNode.InnerText)
                Catch ex As UriFormatException
                End Try
            End If
        End If
        If channelsMapping(11) <> empty Then
            Dim imageLinkNode As XmlNode = searchNode(context, channelsMapping(11))
            If Not imageLinkNode Is Nothing Then
                Try
                    image.link = New Uri(imageLinkNode.InnerText)
                Catch ex As UriFormatException
                End Try
            End If
        End If

        ' The image is attached only when its url text is not about:blank. Finding a title or link
        ' does not change that test.
        If Not image Is Nothing And Not image.url.ToString = "about:blank" Then
            channel.image = image
        End If

        If channelsMapping(12) <> empty Then
            ' As with author and date, the last language path found wins.
            Dim languagePaths() As String = channelsMapping(12).Split(";"c)
            For Each languagePath In languagePaths
                Dim languageNode As XmlNode = searchNode(context, languagePath)
                If (languageNode IsNot Nothing) Then
                    channel.language = languageNode.InnerText
                End If
            Next
        End If
        ' RSS 0.90 and 1.0 place items beside channel under the root, while RSS 0.91–2.0 nest them
        ' inside channel. So the root is searched first and context second; for Atom both are the
        ' feed element.
        itemsXmlNode = getItemsNodes(rootXmlNode, itemsMapping(0))
        If itemsXmlNode Is Nothing OrElse itemsXmlNode.Length = 0 Then
            itemsXmlNode = getItemsNodes(context, itemsMapping(0))
        End If
        items = New FeedItemCollection()
        If Not itemsXmlNode Is Nothing Then
            For Each itemXmlNode In itemsXmlNode
                Dim item As New FeedItem
                Dim titleNode As XmlNode = searchNode(itemXmlNode, itemsMapping(1))
                If titleNode IsNot Nothing Then
                    item.title = titleNode.InnerText
                End If
                Dim XmlNodeLink As XmlNode = searchNode(itemXmlNode, itemsMapping(2))
                If XmlNodeLink Is Nothing Then
                    ' An item with no link node inherits the channel link.
                    item.link = channel.link
                Else
                    If XmlNodeLink.InnerText <> "" Then
                        ' A link that is not a valid absolute URI is skipped, as the image URL is.
                        Try
                            item.link = New Uri(XmlNodeLink.InnerText)
                        Catch ex As UriFormatException
                        End Try
                    Else
                        ' An Atom link with empty text takes its href when rel is alternate or missing.
                        If ((XmlNodeLink.Attributes.GetNamedItem("rel") Is Nothing OrElse XmlNodeLink.Attributes.GetNamedItem("rel").InnerText = "alternate") AndAlso XmlNodeLink.Attributes.GetNamedItem("href") IsNot Nothing) Then
                            Try
                                item.link = New Uri(XmlNodeLink.Attributes.GetNamedItem("href").InnerText)
                            Catch ex As UriFormatException
                            End Try
                        End If
                    End If
                End If
                If itemsMapping(3) <> empty Then
                    Dim description As XmlNode = searchNode(itemXmlNode, itemsMapping(3))
                    If description IsNot Nothing Then
                        item.description = description.InnerText
                    End If
                End If
                If itemsMapping(4) <> empty Then
                    Dim authorPaths() As String = itemsMapping(4).Split(";"c)
                    For Each authorPath In authorPaths
                        Dim author As XmlNode = searchNode(itemXmlNode, authorPath)
                        If author IsNot Nothing Then
                            item.author = author.InnerText
                        End If
                    Next
                End If
                If itemsMapping(5) <> empty Then
                    ' Each category alternative found replaces item.categories with a new
                    ' one-element collection, so the last one present wins. Atom names come from
                    ' term, as for the channel.
                    Dim categoryPaths() As String = itemsMapping(5).Split(";"c)
                    For Each categoryPath In categoryPaths
                        Dim categoryNode As XmlNode = searchNode(itemXmlNode, categoryPath)
                        If (categoryNode Is Nothing) Then
                            Continue For
                        End If
                        Dim categoryCollection As FeedCategoryCollection = New FeedCategoryCollection
                        Dim category As FeedCategory = New FeedCategory
                        category.name = categoryNode.InnerText
                        If category.name = "" AndAlso Not categoryNode.Attributes.GetNamedItem("term") Is Nothing Then
                            category.name = categoryNode.Attributes.GetNamedItem("term").InnerText
                        End If

                        categoryCollection.Add(category)
                        item.categories = categoryCollection
                    Next
                End If
                If (itemsMapping(6) <> empty) Then
                    Dim comments As XmlNode = searchNode(itemXmlNode, itemsMapping(6))
                    If comments IsNot Nothing Then
                        item.comments = comments.InnerText
                    End If
                End If
                ' Unlike the channel date, alternatives are tried in order and the first that
                ' FeedDate parses wins: Exit For stops after a success, while a failure is
                ' recorded in exceptions and the next path is tried. Example: with
                ' "pubDate;dc:date", an unparsable pubDate and a good dc:date give the dc:date
                ' value plus one recorded exception.
                If (itemsMapping(7) <> empty) Then
                    Dim datePaths() As String = itemsMapping(7).Split(";"c)
                    For Each datePath In datePaths
                        Dim xmlDate As XmlNode = searchNode(itemXmlNode, datePath)
                        If xmlDate IsNot Nothing Then
                            Try
                                Dim d As New FeedDate(xmlDate.InnerText, True)
                                item.pubDate = d.GetDate()
                            Catch ex As Exception
                                exceptions.Add(ex)
                                Continue For
                            End Try
                            Exit For
                        End If
                    Next
                End If
                ' An item with no stored date gets one from FeedDate.GetNowDate().
                If (item.pubDate = "") Then
                    item.pubDate = FeedDate.GetNowDate()
                End If
                If (itemsMapping(8) <> empty) Then
                    Dim xmlNodeSource As XmlNode = searchNode(itemXmlNode, itemsMapping(8))
                    If xmlNodeSource IsNot Nothing Then
                        Dim source As FeedSource = New FeedSource()
                        ' The source name is the element text; its url comes from the url
                        ' attribute when present.
                        source.SetName(xmlNodeSource.InnerText)

                        If Not xmlNodeSource.Attributes.GetNamedItem("url") Is Nothing Then
                            source.SetUrl(New Uri(xmlNodeSource.Attributes.GetNamedItem("url").InnerText))
                        End If

                        item.source = source
                    End If
                End If
                If (itemsMapping(9) <> empty) Then
                    Dim guidXML As XmlNode = searchNode(itemXmlNode, itemsMapping(9))
                    If Not guidXML Is Nothing Then
                        item.guid = guidXML.InnerText
                    End If
                End If
                If (itemsMapping(10) <> empty) Then
                    Dim enclosureXML As XmlNode = searchNode(itemXmlNode, itemsMapping(10))
                    If enclosureXML IsNot Nothing Then
                        Dim enclosure As New ItemEnclosure
                        ' Attribute names come from slots 11–13, so the same code reads url,
                        ' length and type for the RSS and Atom tables. An empty length attribute
                        ' is skipped, keeping the default FeedDefault.longVar.
                        If (Not enclosureXML.Attributes.GetNamedItem(itemsMapping(11)) Is Nothing) Then enclosure.url = enclosureXML.Attributes.GetNamedItem(itemsMapping(11)).InnerText
                        If (Not enclosureXML.Attributes.GetNamedItem(itemsMapping(12)) Is Nothing AndAlso Not enclosureXML.Attributes.GetNamedItem(itemsMapping(12)).InnerText = "") Then enclosure.lenght = Long.Parse(enclosureXML.Attributes.GetNamedItem(itemsMapping(12)).InnerText)
                        If (Not enclosureXML.Attributes.GetNamedItem(itemsMapping(13)) Is Nothing) Then enclosure.type = enclosureXML.Attributes.GetNamedItem(itemsMapping(13)).InnerText
                        item.enclosure = enclosure
                    End If
                End If
                items.Add(item)
            Next
        End If
        ' The feed gets the collected exceptions and a collection holding this single channel. The
        ' object returned is the one created in the constructor.
        channel.items = items
        feed.exceptions = exceptions
        Dim channels As FeedChannelCollection = New FeedChannelCollection
        channels.Add(channel)
        feed.channels = channels
        Return feed
    End Function

    ''' <summary>
    ''' Drops the references to the document, root, feed and exception list. Read needs the
    ''' document, so it must be called before this.
    ''' </summary>
    Public Sub Close()
        feed = Nothing
        xmlDocument = Nothing
        rootXmlNode = Nothing
        exceptions = Nothing
    End Sub
End Class
