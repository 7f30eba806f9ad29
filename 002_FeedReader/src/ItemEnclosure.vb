''' <summary>
''' Holds one item enclosure as Read fills it. url and type are raw attribute text with no
''' validation and start empty. The length is parsed to Long and stays at FeedDefault.longVar until
''' a non-empty length attribute is found.
''' </summary>
Public Class ItemEnclosure
    Private _url As String = ""
    Private _lenght As Long = FeedDefault.longVar
    Private _type As String = ""

    Public Property url() As String
        Get
            Return Me._url
        End Get
        Set(ByVal value As String)
            Me._url = value
        End Set
    End Property

    Public Property lenght() As Long
        Get
            Return Me._lenght
        End Get
        Set(ByVal value As Long)
            Me._lenght = value
        End Set
    End Property

    Public Property type() As String
        Get
            Return Me._type
        End Get
        Set(ByVal value As String)
            Me._type = value
        End Set
    End Property
End Class
