''' <summary>
''' Abstract base for tree view entries that holds an id, a title, a refresh frequency and an
''' unread-item count behind get and set methods that don't validate. Refresh frequency starts at 0.
''' The other fields keep their Integer and String defaults until set.
''' </summary>
Public MustInherit Class TreeviewItem
    Protected id As Integer
    Protected title As String
    Protected refreshFrequency As Integer = 0
    Protected nbUnreadItems As Integer

    Public Function GetId() As Integer
        Return id
    End Function

    Public Sub setId(ByVal num As Integer)
        id = num
    End Sub

    Public Function GetTitle() As String
        Return title
    End Function

    Public Sub setTitle(ByVal nom As String)
        title = nom
    End Sub

    Public Function getRefreshFrequency() As Integer
        Return refreshFrequency
    End Function

    Public Sub SetRefreshFrequency(ByVal refreshFrequencyValue As Integer)
        refreshFrequency = refreshFrequencyValue
    End Sub

    Public Function GetNbUnreadItems() As Integer
        Return nbUnreadItems
    End Function

    Public Sub setNbUnreadItems(ByVal feedNbUnreadItems As Integer)
        nbUnreadItems = feedNbUnreadItems
    End Sub
End Class
