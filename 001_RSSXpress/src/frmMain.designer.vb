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

Partial Class Form1
    Inherits System.Windows.Forms.Form
End Class
