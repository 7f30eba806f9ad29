' Downloads a feed over HTTP or HTTPS and turns it into an object model of channels, items,
' categories, images and sources. Feed.Read fetches the response, unwraps gzip when the server
' reports that content encoding, and hands the stream to FeedReader. It then copies the parsed
' channels, version and exceptions into a new Feed. The model classes pass values through
' FeedDefault.Check, so Nothing strings read as empty, Nothing URIs as about:blank and numbers
' below -1 as -1. FeedDate turns RSS and Atom date strings into UTC components and prints them as
' day/month/year text, while the typed collections wrap CollectionBase lists.
Imports System.Text
Imports System.ComponentModel
Imports System.IO
Imports System.Net
Imports System.IO.Compression

''' <summary>
''' Holds exceptions with a rule applied only in Add: no two exceptions added through Add share the
''' same message. It also remembers the last exception that Add accepted.
''' </summary>
Public Class ExceptionCollection
    Inherits System.Collections.CollectionBase

    ''' <summary>
    ''' Only Add changes this field. Insert, Remove and the indexer setter leave it alone, so after
    ''' Remove it can still return an exception that is no longer in the list.
    ''' </summary>
    Private lastException As Exception = Nothing

    Default Public Property items(ByVal index As Integer) As Exception
        Get
            Return CType(MyBase.List(index), Exception)
        End Get
        Set(ByVal Value As Exception)
            MyBase.List(index) = Value
        End Set
    End Property

    ''' <summary>
    ''' Compares Message text, not type or reference. A second exception whose message equals a
    ''' stored one returns -1 and stores nothing, even if its type differs. Otherwise the new
    ''' entry's list index is returned.
    ''' </summary>
    Public Function Add(ByVal exception As Exception) As Integer
        For Each e As Exception In MyBase.List
            If e.Message = exception.Message Then
                Return -1
            End If
        Next

        lastException = exception
        Return MyBase.List.Add(exception)
    End Function

    ''' <summary>
    ''' Unlike Add, this matches the exception object through the list's own equality, so a
    ''' different exception carrying the same message is not found.
    ''' </summary>
    Public Function Contains(ByVal exception As Exception) As Boolean
        Return MyBase.List.Contains(exception)
    End Function

    Public Function IndexOf(ByVal exception As Exception) As Integer
        Return MyBase.List.IndexOf(exception)
    End Function

    ''' <summary>
    ''' Bypasses the message check in Add and does not update lastException.
    ''' </summary>
    Public Sub Insert(ByVal index As Integer, ByVal exception As Exception)
        MyBase.List.Insert(index, exception)
    End Sub

    Public Sub Remove(ByVal exception As Exception)
        MyBase.List.Remove(exception)
    End Sub

    Public ReadOnly Property GetLastException As Exception
        Get
            Return lastException
        End Get
    End Property
End Class

''' <summary>
''' Typed list of FeedCategory that allows duplicates. Each member passes straight through to the
''' underlying CollectionBase list.
''' </summary>
Public Class FeedCategoryCollection
    Inherits System.Collections.CollectionBase
    Default Public Property items(ByVal index As Integer) As FeedCategory
        Get
            Return CType(MyBase.List(index), FeedCategory)
        End Get
        Set(ByVal Value As FeedCategory)
            MyBase.List(index) = Value
        End Set
    End Property

    Public Function Add(ByVal rssCategory As FeedCategory) As Integer
        Return MyBase.List.Add(rssCategory)
    End Function
    Public Function Contains(ByVal rssCategory As FeedCategory) As Boolean
        Return MyBase.List.Contains(rssCategory)
    End Function
    Public Sub CopyTo(ByVal array() As FeedCategory, ByVal index As Integer)
        MyBase.List.CopyTo(array, index)
    End Sub
    Public Function IndexOf(ByVal rssCategory As FeedCategory) As Integer
        Return MyBase.List.IndexOf(rssCategory)
    End Function
    Public Sub Insert(ByVal index As Integer, ByVal rssCategory As FeedCategory)
        MyBase.List.Insert(index, rssCategory)
    End Sub
    Public Sub Remove(ByVal rssCategory As FeedCategory)
        MyBase.List.Remove(rssCategory)
    End Sub
End Class


''' <summary>
''' Typed list of FeedItem in insertion order. Add returns the new index and duplicates are allowed.
''' </summary>
Public Class FeedItemCollection
    Inherits System.Collections.CollectionBase
    Default Public Property items(ByVal index As Integer) As FeedItem ' Need Default for collection
        Get
            Return CType(MyBase.List(index), FeedItem)
        End Get
        Set(ByVal Value As FeedItem)
            MyBase.List(index) = Value
        End Set
    End Property

    Public Function Add(ByVal rssItem As FeedItem) As Integer
        Return MyBase.List.Add(rssItem)
    End Function
    Public Function Contains(ByVal rssItem As FeedItem) As Boolean
        Return MyBase.List.Contains(rssItem)
    End Function
    Public Sub CopyTo(ByVal array() As FeedItem, ByVal index As Integer)
        MyBase.List.CopyTo(array, index)
    End Sub
    Public Function IndexOf(ByVal rssItem As FeedItem) As Integer
        Return MyBase.List.IndexOf(rssItem)
    End Function
    Public Sub Insert(ByVal index As Integer, ByVal rssItem As FeedItem)
        MyBase.List.Insert(index, rssItem)
    End Sub
    Public Sub Remove(ByVal rssItem As FeedItem)
        MyBase.List.Remove(rssItem)
    End Sub
End Class

''' <summary>
''' Result type of Read. It holds the channels copied from the parsed feed, the detected version and
''' the parser's exceptions. lastModified and statusCode come only from the HTTP response.
''' </summary>
Public Class Feed
    Private _channels As New FeedChannelCollection
    ''' <summary>
    ''' Stays Nothing unless Read obtains a Feed from FeedReader, so callers must check it before
    ''' use.
    ''' </summary>
    Private _exceptions As ExceptionCollection = Nothing
    ''' <summary>
    ''' Date.MinValue until a response supplies Last-Modified. It is set to Nothing, which is the
    ''' same MinValue, when reading that header throws.
    ''' </summary>
    Private lastModified As Date = FeedDefault.dateTimeVar
    ''' <summary>
    ''' Nothing gives the enum's zero value, which is not OK. A Feed whose response never set this
    ''' field therefore fails the status check in Read.
    ''' </summary>
    Private statusCode As HttpStatusCode = Nothing
    Private _versionFeed As FeedVersion = FeedVersion.Empty
    ''' <summary>
    ''' Shared, so each call to Read overwrites the single copy with its own request address.
    ''' </summary>
    Private Shared url As String = ""

    Public Property channels() As FeedChannelCollection
        Get
            Return _channels
        End Get
        Set(ByVal value As FeedChannelCollection)
            _channels = value
        End Set
    End Property

    Public Property versionFeed() As FeedVersion
        Get
            Return _versionFeed
        End Get
        Set(ByVal value As FeedVersion)
            _versionFeed = value
        End Set
    End Property

    Public Property exceptions() As ExceptionCollection
        Get
            Return _exceptions
        End Get
        Set(ByVal value As ExceptionCollection)
            _exceptions = value
        End Set
    End Property

    ''' <summary>
    ''' Fetches and parses one feed. Any scheme other than http or https leaves the stream empty and
    ''' ends in "Not a valid Url". Network errors are logged and rethrown. Parse errors are logged
    ''' and swallowed, then surface as "Incorrect feed format" because the version stays Empty.
    ''' lastBuildDate and the log settings are passed on to FeedReader.Read.
    ''' </summary>
    Public Shared Function Read(ByVal request As HttpWebRequest, ByVal lastBuildDate As String, ByVal logsPathString As String, ByVal activateLogs As Boolean, ByVal userAgent As String) As Feed
        Dim logger As New Logs(logsPathString, activateLogs)
        Dim result As New Feed
        Dim readerFeed As Feed = Nothing
        Dim feedStream As Stream = Nothing
        Dim encoding As String = ""
        url = request.RequestUri.ToString()

        Select Case request.RequestUri.Scheme
            Case "http", "https"
                Try
                    ' Must be set before GetResponse, which is the call that sends the request.
                    request.UserAgent = userAgent
                    ' GetResponse throws a WebException for error statuses such as 404 and for
                    ' connection failures. The Catch below logs and rethrows those.
                    Dim response As HttpWebResponse = CType(request.GetResponse(), HttpWebResponse)
                    Try
                        ' statusCode is assigned before LastModified is read, so it survives when
                        ' reading LastModified throws ProtocolViolationException.
                        result.statusCode = response.StatusCode
                        result.lastModified = response.LastModified
                    Catch ex As ProtocolViolationException
                        result.lastModified = Nothing
                    End Try

                    Try
                        ' Lower-cased so "GZIP" and "gzip" both select decompression below. A
                        ' failure here is only logged and leaves encoding empty, so the body is
                        ' then read without decompression.
                        encoding = response.ContentEncoding.ToLower
                    Catch ex As Exception
                        logger.WriteLogs("Error while getting feed encoding" + ControlChars.Cr + "Error type: " + ex.GetType().ToString() + ControlChars.Cr + "Error message: " + ex.Message + ControlChars.Cr + "StackTrace: " + ex.StackTrace)
                    End Try

                    feedStream = response.GetResponseStream()

                Catch e As System.Net.WebException
                    logger.WriteLogs("Error while getting feed stream (" + request.RequestUri.ToString() + ")" + ControlChars.Cr + "Error type: " + e.GetType().ToString() + ControlChars.Cr + "Error message: " + e.Message + ControlChars.Cr + "StackTrace: " + e.StackTrace)
                    If (feedStream IsNot Nothing) Then
                        feedStream.Close()
                        feedStream.Dispose()
                    End If
                    Throw e
                End Try

        End Select

        ' Runs for every scheme; for a non-http address it logs the zero status value.
        logger.WriteLogs("Feed http status code: " + result.statusCode.ToString())

        ' Both conditions matter. No stream means the scheme was not http or https. Any status
        ' other than 200, such as 203 or 206, is treated like a bad address.
        If feedStream IsNot Nothing AndAlso result.statusCode = HttpStatusCode.OK Then
            Dim feedReader_ As FeedReader = Nothing
            Try
                If encoding = "gzip" Then
                    ' Passing False for leaveOpen means disposing the GZipStream also closes
                    ' feedStream.
                    Dim gzStream As New GZipStream(feedStream, CompressionMode.Decompress, False)
                    feedReader_ = New FeedReader(gzStream)
                Else
                    feedReader_ = New FeedReader(feedStream)
                End If

                logger.WriteLogs("Start parsing feed")
                ' The Feed returned by FeedReader supplies the channels, version and exceptions
                ' copied below.
                readerFeed = feedReader_.Read(lastBuildDate, logsPathString, activateLogs)
                logger.WriteLogs("Feed parsed" + ControlChars.Cr + "Nb channel: " + readerFeed.channels.Count.ToString())
                ' Channels are added one by one to result's existing collection rather than
                ' replacing it, so result keeps its own FeedChannelCollection instance.
                For i As Integer = 0 To readerFeed.channels.Count - 1
                    result.channels.Add(readerFeed.channels(i))
                Next
                result.versionFeed = readerFeed.versionFeed
            Catch ex As Exception
                logger.WriteLogs("Error while parsing feed (" + request.RequestUri.ToString() + ")" + ControlChars.Cr + "Error type: " + ex.GetType().ToString() + ControlChars.Cr + "Error message: " + ex.Message + ControlChars.Cr + "StackTrace: " + ex.StackTrace)
            Finally
                ' Copied in Finally so the parser's exceptions are kept even when copying channels
                ' threw after Read returned.
                If (readerFeed IsNot Nothing) Then
                    result.exceptions = readerFeed.exceptions
                End If

                ' The reader is closed before the raw stream, and the raw stream is closed even
                ' when parsing threw.
                If feedReader_ IsNot Nothing Then feedReader_.Close()
                feedStream.Close()
                feedStream.Dispose()
            End Try
        Else
            ' Reached, for example, by an ftp address or by a 203 response.
            If feedStream IsNot Nothing Then feedStream.Close()
            Throw New ApplicationException("Not a valid Url")
        End If

        ' An Empty version means FeedReader did not identify the format or threw. The caller gets
        ' an exception instead of a Feed with no channels.
        If (result.versionFeed.Equals(FeedVersion.Empty)) Then
            Throw New ApplicationException("Incorrect feed format")
        End If

        Return result
    End Function
End Class

''' <summary>
''' One channel of a feed, with its metadata, categories, image and items. String and Uri setters go
''' through FeedDefault.Check, so assigning Nothing stores "" or about:blank. The image, categories
''' and items setters store the value as given, including Nothing.
''' </summary>
Public Class FeedChannel
    Inherits FeedElement

    Private _title As String = ""
    Private _link As System.Uri = FeedDefault.uriVar
    Private _description As String = ""
    Private _authorName As String = ""
    Private _authorEmail As String = ""
    Private _copyright As String = ""
    Private _pubDate As Date = FeedDefault.dateTimeVar
    ''' <summary>
    ''' Kept as raw text; this class never parses it into a date.
    ''' </summary>
    Private _lastBuildDate As String = ""
    Private _categories As New FeedCategoryCollection
    Private _image As FeedImage = Nothing
    Private _language As String = ""
    Private _items As New FeedItemCollection


    Public Property title() As String
        Get
            Return _title
        End Get
        Set(ByVal value As String)
            _title = FeedDefault.Check(value)
        End Set
    End Property

    Public Property link() As System.Uri
        Get
            Return _link
        End Get
        Set(ByVal value As System.Uri)
            _link = FeedDefault.Check(value)
        End Set
    End Property

    Public Property description() As String
        Get
            Return _description
        End Get
        Set(ByVal value As String)
            _description = FeedDefault.Check(value)
        End Set
    End Property

    Public Property authorName() As String
        Get
            Return _authorName
        End Get
        Set(ByVal value As String)
            _authorName = FeedDefault.Check(value)
        End Set
    End Property

    Public Property authorEmail() As String
        Get
            Return _authorEmail
        End Get
        Set(ByVal value As String)
            _authorEmail = FeedDefault.Check(value)
        End Set
    End Property

    Public Property copyright() As String
        Get
            Return _copyright
        End Get
        Set(ByVal value As String)
            _copyright = FeedDefault.Check(value)
        End Set
    End Property

    Public Property lastBuildDate() As String
        Get
            Return _lastBuildDate
        End Get
        Set(ByVal value As String)
            _lastBuildDate = FeedDefault.Check(value)
        End Set
    End Property

    Public Property image() As FeedImage
        Get
            Return _image
        End Get
        Set(ByVal value As FeedImage)
            _image = value
        End Set
    End Property

    Public Property categories() As FeedCategoryCollection
        Get
            Return _categories
        End Get
        Set(ByVal value As FeedCategoryCollection)
            _categories = value
        End Set
    End Property

    Public Property language() As String
        Get
            Return _language
        End Get
        Set(ByVal value As String)
            _language = FeedDefault.Check(value)
        End Set
    End Property

    Public Property items() As FeedItemCollection
        Get
            Return _items
        End Get
        Set(ByVal value As FeedItemCollection)
            _items = value
        End Set
    End Property

End Class

''' <summary>
''' The indexer is read-only, so a channel can only be replaced by Remove followed by Insert. Add
''' returns no index, unlike the other collections.
''' </summary>
Public Class FeedChannelCollection
    Inherits System.Collections.CollectionBase
    Default ReadOnly Property Items(ByVal Index As Integer) As FeedChannel ' Need Default for collection
        Get
            Return CType(MyBase.List(Index), FeedChannel)
        End Get
    End Property

    Public Sub Add(ByVal channel As FeedChannel)
        MyBase.List.Add(channel)
    End Sub
    Public Sub Insert(ByVal Index As Integer, ByVal channel As FeedChannel)
        MyBase.List.Insert(Index, channel)
    End Sub
    Public Sub Remove(ByVal channel As FeedChannel)
        MyBase.List.Remove(channel)
    End Sub
End Class

''' <summary>
''' Width and height start at -1. The setters keep 0 and any positive value, while anything below
''' -1, for example -7, becomes -1.
''' </summary>
Public Class FeedImage
    Inherits FeedElement

    Private _title As String = ""
    Private _description As String = ""
    Private _url As System.Uri = FeedDefault.uriVar
    Private _link As System.Uri = FeedDefault.uriVar
    Private _width As Integer = FeedDefault.intVar
    Private _height As Integer = FeedDefault.intVar

    Public Property url() As System.Uri
        Get
            Return _url
        End Get
        Set(ByVal value As System.Uri)
            _url = FeedDefault.Check(value)
        End Set
    End Property

    Public Property title() As String
        Get
            Return _title
        End Get
        Set(ByVal value As String)
            _title = FeedDefault.Check(value)
        End Set
    End Property

    Public Property link() As System.Uri
        Get
            Return _link
        End Get
        Set(ByVal value As System.Uri)
            _link = FeedDefault.Check(value)
        End Set
    End Property

    Public Property description() As String
        Get
            Return _description
        End Get
        Set(ByVal value As String)
            _description = FeedDefault.Check(value)
        End Set
    End Property

    Public Property width() As Integer
        Get
            Return _width
        End Get
        Set(ByVal value As Integer)
            _width = FeedDefault.Check(value)
        End Set
    End Property

    Public Property height() As Integer
        Get
            Return _height
        End Get
        Set(ByVal value As Integer)
            _height = FeedDefault.Check(value)
        End Set
    End Property
End Class

''' <summary>
''' Exposes its fields through Get/Set method pairs instead of properties. Each setter maps Nothing
''' to the defaults in FeedDefault.
''' </summary>
Public Class FeedTextInput
    Inherits FeedElement

    Private title As String = ""
    Private description As String = ""
    Private name As String = ""
    Private link As System.Uri = FeedDefault.uriVar

    Public Function GetTitle() As String
        Return title
    End Function
    Public Sub SetTitle(ByVal value As String)
        title = FeedDefault.Check(value)
    End Sub

    Public Function GetDescription() As String
        Return description
    End Function
    Public Sub SetDescription(ByVal value As String)
        description = FeedDefault.Check(value)
    End Sub

    Public Function GetName() As String
        Return name
    End Function
    Public Sub SetName(ByVal value As String)
        name = FeedDefault.Check(value)
    End Sub

    Public Function GetLink() As System.Uri
        Return link
    End Function
    Public Sub SetLink(ByVal value As System.Uri)
        link = FeedDefault.Check(value)
    End Sub
End Class

''' <summary>
''' Supplies the "no value" defaults shared by the model classes, plus the Check overloads that map
''' missing input onto them.
''' </summary>
Public Class FeedDefault

    Public Const stringVar As String = ""
    Public Const intVar As Integer = -1
    Public Const longVar As Long = -1

    Public Shared dateTimeVar As Date = Date.MinValue
    ''' <summary>
    ''' A single shared instance. Each element's initial link and each Check(Uri) call with Nothing
    ''' hand out this same Uri object.
    ''' </summary>
    Public Shared uriVar As System.Uri = New System.Uri("about:blank")

    ''' <summary>
    ''' Nothing becomes the empty string; any other string, including whitespace, is returned
    ''' unchanged.
    ''' </summary>
    Public Shared Function Check(ByVal input As String) As String
        If input Is Nothing Then
            Return stringVar
        Else
            Return input
        End If
    End Function

    ''' <summary>
    ''' Only values below -1 are clamped: Check(-5) gives -1, Check(-1) gives -1 and Check(0) gives
    ''' 0.
    ''' </summary>
    Public Shared Function Check(ByVal input As Integer) As Integer
        If input < -1 Then
            Return intVar
        Else
            Return input
        End If
    End Function

    Public Shared Function Check(ByVal input As Long) As Long
        If input < -1 Then
            Return longVar
        Else
            Return input
        End If
    End Function

    Public Shared Function Check(ByVal input As System.Uri) As System.Uri
        If input Is Nothing Then
            Return uriVar
        Else
            Return input
        End If
    End Function

End Class

''' <summary>
''' Parses a publication date into separate UTC components and formats them as "dd/MM/yyyy
''' HH:mm:ss". The string constructor tries the RSS layout, then the Atom layout. If both throw it
''' takes the current UTC time, so unreadable input still yields a date.
''' </summary>
Public Class FeedDate
    Inherits FeedElement

    Private GMTDelay As Integer = CType(Date.Now.Subtract(Date.UtcNow).TotalHours, Integer) 'Use System GMT as default

    ''' <summary>
    ''' These fields are -1 until a parse or SetNowDate fills them. After the parameterless
    ''' constructor, GetDate pads each -1 as if below 10 and prints "0-1/0-1/0-1 0-1:0-1:0-1".
    ''' </summary>
    Private jour As Integer = -1
    Private mois As Integer = -1
    Private annee As Integer = -1
    Private heures As Integer = -1
    Private minutes As Integer = -1
    Private secondes As Integer = -1
    Private GMT As Double = -1

    ''' <summary>
    ''' Array.IndexOf matches these case-sensitively, so "jun" or "June" gives month 0. DateTime
    ''' rejects month 0, which sends the constructor on to the Atom attempt.
    ''' </summary>
    Private months() As String = {"Jan", "Feb", "Mar", "Apr", "May", "Jun", "Jul", "Aug", "Sep", "Oct", "Nov", "Dec"}

    Public Sub New()
    End Sub

    Public Sub New(ByVal dateString As String, ByVal isATOM As Boolean)
        Try
            ' An Atom string has no spaces, so the RSS split yields one part and dateTable(3)
            ' throws. That exception is what routes it to CheckDateATOM.
            CheckDateRSS(dateString)
        Catch e As Exception
            Try
                CheckDateATOM(dateString)
            Catch ex As Exception
                SetNowDate()
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Worked example: "Tue, 10 Jun 2003 04:00:00 +0200" splits into 10, Jun, 2003, 04:00:00 and
    ''' +0200. That gives month 6 and an offset of 2, and the stored result is 02:00:00 on 10 June
    ''' 2003.
    ''' </summary>
    Private Sub CheckDateRSS(ByVal dateString As String)

        Dim date_ As String
        Dim dateTable() As String
        Dim heureTable() As String

        ' Drops the optional weekday prefix such as "Tue, ". The rest must be "day month year
        ' hh:mm:ss zone" separated by single spaces, or an index below throws.
        date_ = dateString.Substring(dateString.IndexOf(",") + 1).TrimStart()
        dateTable = date_.Split(" "c)
        heureTable = dateTable(3).Split(":"c)

        jour = Integer.Parse(dateTable(0))
        mois = Array.IndexOf(months, dateTable(1)) + 1
        ' Two-digit years are placed in the 2000s: "03" becomes 2003 and "99" becomes 2099.
        If dateTable(2).Length = 2 Then
            annee = Integer.Parse("20" & dateTable(2))
        Else
            annee = Integer.Parse(dateTable(2))
        End If
        heures = Integer.Parse(heureTable(0))
        minutes = Integer.Parse(heureTable(1))
        secondes = Integer.Parse(heureTable(2))
        GMT = CheckGMT(dateTable(4))

        Dim pubDate As DateTime = New DateTime(annee, mois, jour, heures, minutes, secondes)
        ' Subtracting the offset converts the feed's local time to UTC. An offset of 5.5 moves the
        ' time back 5 hours 30 minutes.
        pubDate = pubDate.AddHours(-GMT)
        SetDate(pubDate)
    End Sub

    ''' <summary>
    ''' Reads fixed positions of "yyyy-MM-ddTHH:mm:ss" without checking the separators.
    ''' "2003-12-13T18:30:02Z" gives 13/12/2003 18:30:02 with offset 0. A string exactly 19
    ''' characters long leaves an empty zone, which makes CheckGMT throw, and the constructor then
    ''' falls back to now.
    ''' </summary>
    Private Sub CheckDateATOM(ByVal dateString As String)
        jour = Integer.Parse(dateString.Substring(8, 2))
        mois = Integer.Parse(dateString.Substring(5, 2))
        annee = Integer.Parse(dateString.Substring(0, 4))
        heures = Integer.Parse(dateString.Substring(11, 2))
        minutes = Integer.Parse(dateString.Substring(14, 2))
        secondes = Integer.Parse(dateString.Substring(17, 2))
        ' Everything after the seconds and their fraction counts as the zone. "Z" and ".25Z" give 0,
        ' and "+01:00" gives 1.
        GMT = CheckGMT(dateString.Substring(19).TrimStart(".0123456789".ToCharArray()))

        Dim pubDate As DateTime = New DateTime(annee, mois, jour, heures, minutes, secondes)
        pubDate = pubDate.AddHours(-GMT)
        SetDate(pubDate)
    End Sub

    ''' <summary>
    ''' Stores the components after the offset shift, so the date can roll over. For example, 00:30
    ''' at +02:00 becomes 22:30 on the previous day.
    ''' </summary>
    Private Sub SetDate(ByVal pubDate As DateTime)
        jour = pubDate.Day
        mois = pubDate.Month
        annee = pubDate.Year
        heures = pubDate.Hour
        minutes = pubDate.Minute
        secondes = pubDate.Second
    End Sub

    ''' <summary>
    ''' Builds the table afresh on each call. A letter not listed, such as "J", makes the Hashtable
    ''' return Nothing, which CInt turns into 0, so the time is read as UTC.
    ''' </summary>
    Private Function GMTFormatMilitaire(ByVal GMTtime As String) As Integer
        'Military time zone letters
        Dim military As New Hashtable(25)
        military.Add("A", -1)
        military.Add("B", -2)
        military.Add("C", -3)
        military.Add("D", -4)
        military.Add("E", -5)
        military.Add("F", -6)
        military.Add("G", -7)
        military.Add("H", -8)
        military.Add("I", -9)
        military.Add("K", -10)
        military.Add("L", -11)
        military.Add("M", -12)
        military.Add("N", 1)
        military.Add("O", 2)
        military.Add("P", 3)
        military.Add("Q", 4)
        military.Add("R", 5)
        military.Add("S", 6)
        military.Add("T", 7)
        military.Add("U", 8)
        military.Add("V", 9)
        military.Add("W", 10)
        military.Add("X", 11)
        military.Add("Y", 12)
        military.Add("Z", 0)
        Return CInt(military(GMTtime.ToUpper()))
    End Function

    ''' <summary>
    ''' Example "+05:30": the first three characters "+05" give 5 and the remaining "30" gives 0.5,
    ''' for 5.5. "-0330" gives -3 - 0.5 = -3.5. "-0030" still gives -0.5, because the sign test does
    ''' not rely on the parsed hours.
    ''' </summary>
    Private Function GMTFormatChiffres(ByVal GMTtime As String) As Double
        'Non Military: hours, then the minutes of "+0530" or "+05:30" with the same sign
        Return Integer.Parse(GMTtime.Substring(0, 3)) + If(GMTtime.StartsWith("-"), -1, 1) * Val(GMTtime.Substring(3).Replace(":", "")) / 60
    End Function

    ''' <summary>
    ''' Only these eight zones are known. Any other text, "GMT" and "UTC" included, is not found,
    ''' and CInt of Nothing yields an offset of 0.
    ''' </summary>
    Private Function GMTFormat3Lettres(ByVal GMTtime As String) As Integer
        Dim letters As New Hashtable(25)
        letters.Add("EST", -5)
        letters.Add("EDT", -4)
        letters.Add("CST", -6)
        letters.Add("CDT", -5)
        letters.Add("MST", -7)
        letters.Add("MDT", -6)
        letters.Add("PST", -8)
        letters.Add("PDT", -7)
        Return CInt(letters(GMTtime.ToUpper()))
    End Function

    ''' <summary>
    ''' Dispatches by shape: one character is a military letter, a leading + or - means digits, and
    ''' anything else goes to the name table. An empty or all-space string makes Substring throw,
    ''' and the constructor's Catch turns that into its next fallback.
    ''' </summary>
    Private Function CheckGMT(ByVal GMTtime As String) As Double
        While GMTtime.Substring(0, 1) = " "
            GMTtime = GMTtime.Substring(1)
        End While

        If GMTtime.Length = 1 Then
            Return GMTFormatMilitaire(GMTtime)
        ElseIf ((GMTtime.Substring(0, 1) = "+") OrElse (GMTtime.Substring(0, 1) = "-")) Then
            Return GMTFormatChiffres(GMTtime)
        Else
            Return GMTFormat3Lettres(GMTtime)
        End If
    End Function

    ''' <summary>
    ''' Gives the current UTC time in the same text form as GetDate, without needing an instance.
    ''' </summary>
    Public Shared Function GetNowDate() As String
        Dim current As Date = Date.UtcNow
        Return getDateStringFR(current.Day, current.Month, current.Year, current.Hour, current.Minute, current.Second)
    End Function

    Private Sub SetNowDate()
        Dim current As Date = Date.UtcNow
        jour = current.Day
        mois = current.Month
        annee = current.Year
        heures = current.Hour
        minutes = current.Minute
        secondes = current.Second
    End Sub

    ''' <summary>
    ''' Reads back the layout written by getDateStringFR using fixed positions. "13/12/2003
    ''' 18:30:02" gives 13 December 2003 at 18:30:02. A year shorter than four digits shifts every
    ''' later position and makes the parse throw.
    ''' </summary>
    Public Shared Function StringToDateFR(ByVal DateString As String) As Date
        Return New Date(Integer.Parse(DateString.Substring(6, 4)), Integer.Parse(DateString.Substring(3, 2)), Integer.Parse(DateString.Substring(0, 2)), Integer.Parse(DateString.Substring(11, 2)), Integer.Parse(DateString.Substring(14, 2)), Integer.Parse(DateString.Substring(17, 2)))
    End Function

    ''' <summary>
    ''' Adds one leading zero only to values below 10. Day 5 becomes "05" while year 2003 stays
    ''' "2003", so year 5 would print as "05" and break StringToDateFR.
    ''' </summary>
    Public Shared Function getDateStringFR(ByVal jour As Integer, ByVal mois As Integer, ByVal annee As Integer, ByVal heures As Integer, ByVal minutes As Integer, ByVal secondes As Integer) As String
        Dim dateString As String

        If jour < 10 Then
            dateString = "0" + jour.ToString()
        Else
            dateString = jour.ToString()
        End If

        If mois < 10 Then
            dateString += "/0" + mois.ToString()
        Else
            dateString += "/" + mois.ToString()
        End If

        If annee < 10 Then
            dateString += "/0" + annee.ToString()
        Else
            dateString += "/" + annee.ToString()
        End If

        If heures < 10 Then
            dateString += " 0" + heures.ToString()
        Else
            dateString += " " + heures.ToString()
        End If

        If minutes < 10 Then
            dateString += ":0" + minutes.ToString()
        Else
            dateString += ":" + minutes.ToString()
        End If

        If secondes < 10 Then
            dateString += ":0" + secondes.ToString()
        Else
            dateString += ":" + secondes.ToString()
        End If

        Return dateString
    End Function

    ''' <summary>
    ''' Formats the stored UTC components, not local time.
    ''' </summary>
    Public Function GetDate() As String
        Return getDateStringFR(jour, mois, annee, heures, minutes, secondes)
    End Function


End Class

''' <summary>
''' One entry of a channel. Text and Uri setters go through Check, except pubDate and guid, which
''' store the value as given and so can hold Nothing. The categories, source and enclosure setters
''' also store their value unchanged.
''' </summary>
Public Class FeedItem
    Inherits FeedElement

    Private _title As String = ""
    Private _link As System.Uri = FeedDefault.uriVar
    Private _description As String = ""
    Private _author As String = ""
    Private _categories As FeedCategoryCollection = New FeedCategoryCollection
    Private _comments As String = ""
    ''' <summary>
    ''' Held as text; FeedItem never parses it.
    ''' </summary>
    Private _pubDate As String = ""
    Private _source As FeedSource = Nothing
    Private _guid As String = ""
    Private _enclosure As ItemEnclosure


    ''' <summary>
    ''' VB string comparison treats Nothing as equal to "", so both an empty and a Nothing title
    ''' fall through to description. An item with neither one prints "FeedItem".
    ''' </summary>
    Public Overrides Function ToString() As String
        If _title <> Nothing Then
            Return _title
        End If
        If _description <> Nothing Then
            Return _description
        End If
        Return "FeedItem"
    End Function

    Public Property title() As String
        Get
            Return _title
        End Get
        Set(ByVal value As String)
            _title = FeedDefault.Check(value)
        End Set
    End Property

    Public Property link() As System.Uri
        Get
            Return _link
        End Get
        Set(ByVal value As System.Uri)
            _link = FeedDefault.Check(value)
        End Set
    End Property

    Public Property description() As String
        Get
            Return _description
        End Get
        Set(ByVal value As String)
            _description = FeedDefault.Check(value)
        End Set
    End Property

    Public Property author() As String
        Get
            Return _author
        End Get
        Set(ByVal value As String)
            _author = FeedDefault.Check(value)
        End Set
    End Property

    Public Property categories() As FeedCategoryCollection
        Get
            Return _categories
        End Get
        Set(ByVal value As FeedCategoryCollection)
            _categories = value
        End Set
    End Property

    Public Property comments() As String
        Get
            Return _comments
        End Get
        Set(ByVal value As String)
            _comments = FeedDefault.Check(value)
        End Set
    End Property

    Public Property source() As FeedSource
        Get
            Return _source
        End Get
        Set(ByVal value As FeedSource)
            _source = value
        End Set
    End Property

    Public Property pubDate() As String
        Get
            Return _pubDate
        End Get
        Set(ByVal value As String)
            _pubDate = value
        End Set
    End Property

    Public Property guid() As String
        Get
            Return _guid
        End Get
        Set(ByVal value As String)
            _guid = value
        End Set
    End Property

    Public Property enclosure() As ItemEnclosure
        Get
            Return _enclosure
        End Get
        Set(ByVal value As ItemEnclosure)
            _enclosure = value
        End Set
    End Property

End Class

''' <summary>
''' Exposes name and URL through Get/Set methods. Because SetUrl goes through Check, GetUrl returns
''' about:blank rather than Nothing when no URL was given.
''' </summary>
Public Class FeedSource
    Inherits FeedElement

    Private name As String = ""
    Private url As System.Uri = FeedDefault.uriVar

    Public Function GetName() As String
        Return name
    End Function

    Public Sub SetName(ByVal value As String)
        name = FeedDefault.Check(value)
    End Sub

    Public Function GetUrl() As System.Uri
        Return url
    End Function

    Public Sub SetUrl(ByVal value As System.Uri)
        url = FeedDefault.Check(value)
    End Sub

End Class
