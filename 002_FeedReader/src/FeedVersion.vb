''' <summary>
''' Formats findFeedVersion reports; Empty means no rss, rdf:RDF or feed element exists.
''' </summary>
Public Enum FeedVersion
    NotSupported = 1
    Empty = 0
    RSS090 = 90
    RSS091 = 91
    RSS092 = 92
    RSS10 = 10
    RSS20 = 20
    ATOM03 = 103
    ATOM10 = 110
End Enum
