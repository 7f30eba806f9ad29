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
