Public Enum FeedUpdateState
    Waiting
    InProgress
    Finished
End Enum

Enum ApplicationState
    Loading = 1
    Running
    Closing
End Enum

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents treeFeeds As System.Windows.Forms.TreeView
    Friend WithEvents listItems As System.Windows.Forms.ListView
    Friend WithEvents colDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents colTitle As System.Windows.Forms.ColumnHeader
    Friend WithEvents txtItem As System.Windows.Forms.TextBox
    Friend WithEvents lblStatus As System.Windows.Forms.Label

    Private Sub InitializeComponent()
        Me.treeFeeds = New System.Windows.Forms.TreeView
        Me.listItems = New System.Windows.Forms.ListView
        Me.colDate = New System.Windows.Forms.ColumnHeader
        Me.colTitle = New System.Windows.Forms.ColumnHeader
        Me.txtItem = New System.Windows.Forms.TextBox
        Me.lblStatus = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'treeFeeds
        '
        Me.treeFeeds.Dock = System.Windows.Forms.DockStyle.Left
        Me.treeFeeds.HideSelection = False
        Me.treeFeeds.Name = "treeFeeds"
        Me.treeFeeds.Width = 200
        '
        'listItems
        '
        Me.listItems.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colDate, Me.colTitle})
        Me.listItems.Dock = System.Windows.Forms.DockStyle.Fill
        Me.listItems.FullRowSelect = True
        Me.listItems.MultiSelect = False
        Me.listItems.Name = "listItems"
        Me.listItems.View = System.Windows.Forms.View.Details
        '
        'colDate
        '
        Me.colDate.Text = "Date"
        Me.colDate.Width = 130
        '
        'colTitle
        '
        Me.colTitle.Text = "Title"
        Me.colTitle.Width = 420
        '
        'txtItem
        '
        Me.txtItem.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.txtItem.Height = 150
        Me.txtItem.Multiline = True
        Me.txtItem.Name = "txtItem"
        Me.txtItem.ReadOnly = True
        Me.txtItem.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        '
        'lblStatus
        '
        Me.lblStatus.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblStatus.Height = 22
        Me.lblStatus.Name = "lblStatus"
        '
        'Form1
        '
        Me.ClientSize = New System.Drawing.Size(800, 500)
        Me.Controls.Add(Me.listItems)
        Me.Controls.Add(Me.txtItem)
        Me.Controls.Add(Me.treeFeeds)
        Me.Controls.Add(Me.lblStatus)
        Me.Name = "Form1"
        Me.Text = "RSSXpress"
        Me.ResumeLayout(False)
    End Sub
End Class
