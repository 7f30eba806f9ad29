''' <summary>
''' Lists three feed frequency choices: all, only default, or all except never.
''' </summary>
Public Enum FeedFrequencyType
    All
    OnlyDefault
    AllExceptFrequencyNever
End Enum
