Public Class Form1
    ''' <summary>
    ''' Folder of options.ini and feeds.ini.
    ''' </summary>
    Public configPath As String = Application.StartupPath

    ''' <summary>
    ''' Lists the feeds of feeds.ini: sections [Feed1], [Feed2], ... up to the first with no url.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim feeds As New INIReader(configPath & "\feeds.ini")
        Dim number As Integer = 1
        While Not feeds.ReadString("Feed" & number, "url") = ""
            Dim feed As New TreeviewFeed
            feed.setId(number)
            feed.setTitle(feeds.ReadString("Feed" & number, "title"))
            feed.setUrl(feeds.ReadString("Feed" & number, "url"))
            feed.setUsername(feeds.ReadString("Feed" & number, "username"))
            feed.setPassword(feeds.ReadString("Feed" & number, "password"))
            treeFeeds.Nodes.Add(New TreeNode(feed.GetTitle()) With {.Tag = feed})
            number += 1
        End While
    End Sub

    ''' <summary>
    ''' Reads the selected feed and lists its items. An error shows in the status label and leaves
    ''' the list empty.
    ''' </summary>
    Private Sub treeFeeds_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles treeFeeds.AfterSelect
        Dim options As New INIReader(configPath & "\options.ini")
        listItems.Items.Clear()
        txtItem.Text = ""
        lblStatus.Text = ""
        Try
            Dim result As FeedReader.Feed = FeedReader.Feed.Read(RSSXpressWebRequest.GetFeedWebRequest(e.Node.Tag, Me), "", configPath & "\", options.ReadBoolean("Logs", "activateLogs"), My.Application.Info.ProductName & "/" & My.Application.Info.Version.ToString())
            For Each item As FeedReader.FeedItem In result.channels(0).items
                listItems.Items.Add(New ListViewItem(New String() {item.pubDate, item.title}) With {.Tag = item})
            Next
        Catch ex As Exception
            lblStatus.Text = ex.Message
        End Try
    End Sub

    Private Sub listItems_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles listItems.SelectedIndexChanged
        If listItems.SelectedItems.Count > 0 Then
            Dim item As FeedReader.FeedItem = listItems.SelectedItems(0).Tag
            txtItem.Text = item.description & vbCrLf & vbCrLf & item.link.ToString()
        End If
    End Sub
End Class
