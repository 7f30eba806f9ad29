''' <summary>
''' Feed node of the tree. Beside what TreeviewItem holds, it keeps the feed's url and login; the
''' password is stored encrypted, as Crypt reads it.
''' </summary>
Public Class TreeviewFeed
    Inherits TreeviewItem
    Protected url As String
    Protected username As String
    Protected password As String

    Public Function GetUrl() As String
        Return url
    End Function

    Public Sub setUrl(ByVal address As String)
        url = address
    End Sub

    Public Function getUsername() As String
        Return username
    End Function

    Public Sub setUsername(ByVal name As String)
        username = name
    End Sub

    Public Function getPassword() As String
        Return password
    End Function

    Public Sub setPassword(ByVal encryptedPassword As String)
        password = encryptedPassword
    End Sub
End Class
