''' <summary>
''' Whether a feed node's title stays unchanged or shows unread news.
''' </summary>
Public Enum feedNodeTitleToBeUpdated
    Unchanged
    UnreadNews
    NoUnreadNews
End Enum
