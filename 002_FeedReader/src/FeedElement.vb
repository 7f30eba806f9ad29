''' <summary>
''' Abstract base for feed parts; its protected constructor lets only subclasses create instances.
''' </summary>
Public MustInherit Class FeedElement
    Protected Sub New()
    End Sub
End Class
