' Drives Form1 end to end against a local FeedServer. It writes options.ini and feeds.ini into a
' fresh temporary folder, and showing the form runs its Load handler, which fills the tree. It
' then selects tree nodes to start the feed reads. The first feed must list its item and send the
' product-name user agent. The second feed points at a path the server answers with 404, so the
' error must show in the status label while the item list stays empty and the form stays open.
Imports System.IO

' Mono's Windows Forms is not thread-safe: the tests that make forms run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class Form1Tests
    <Fact>
    Public Sub ListsFeedsAndReadsTheSelectedOne()
        Using server As New FeedServer, form As New Form1
            server.Bodies("/feed") = "<rss version=""2.0""><channel><title>News</title><link>http://example.com/</link>" &
                "<item><title>First</title><link>http://example.com/1</link><description>Body</description></item></channel></rss>"
            ' configPath has to be set before Show, because the Load handler reads feeds.ini from
            ' this folder.
            form.configPath = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
            File.WriteAllText(Path.Combine(form.configPath, "options.ini"), "[Connection]" & vbCrLf & "timeout=30000")
            File.WriteAllText(Path.Combine(form.configPath, "feeds.ini"), "[Feed1]" & vbCrLf & "title=News" & vbCrLf & "url=" & server.Url.Substring(7) & "feed" & vbCrLf &
                "[Feed2]" & vbCrLf & "title=Gone" & vbCrLf & "url=" & server.Url & "gone")
            form.Show()
            Dim tree As TreeView = form.Controls.OfType(Of TreeView).Single()
            Dim items As ListView = form.Controls.OfType(Of ListView).Single()
            Dim status As Label = form.Controls.OfType(Of Label).Single()

            Assert.Equal({"News", "Gone"}, tree.Nodes.Cast(Of TreeNode).Select(Function(node) node.Text))
            ' With the form shown, setting SelectedNode raises AfterSelect, so the item list is
            ' already filled when the next assertion runs.
            tree.SelectedNode = tree.Nodes(0)
            Assert.Equal("First", items.Items(0).SubItems(1).Text)
            Assert.StartsWith("RSSXpress/", server.LastUserAgent)

            tree.SelectedNode = tree.Nodes(1)
            Assert.Contains("404", status.Text)
            Assert.Equal(0, items.Items.Count)
            Assert.True(form.Visible)
        End Using
    End Sub
End Class
