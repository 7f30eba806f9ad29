''' <summary>
''' Holds a category's name and domain for a feed. Both start empty, and each setter passes the
''' incoming text through FeedDefault.Check before storing it.
''' </summary>
Public Class FeedCategory
    Inherits FeedElement

    Private _name As String = ""
    Private _domain As String = ""

    Public Property name() As String
        Get
            Return Me._name
        End Get
        Set(ByVal value As String)
            Me._name = FeedDefault.Check(value)
        End Set
    End Property

    Public Property domain() As String
        Get
            Return Me._domain
        End Get
        Set(ByVal value As String)
            Me._domain = FeedDefault.Check(value)
        End Set
    End Property
End Class
