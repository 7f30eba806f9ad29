Public Class Form1
    ''' <summary>
    ''' Folder of options.ini and feeds.ini.
    ''' </summary>
    Public configPath As String = Application.StartupPath
End Class
