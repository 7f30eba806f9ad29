''' <summary>
''' Outcome of an update check: server unavailable, none, or available.
''' </summary>
Enum UpdateCheckStatus
    ServerUnavailable
    NoUpdateAvailable
    UpdateAvailable
End Enum
