Public Class clsSettings

    Public Shared Sensitivity As Integer
    Public Shared Interval As Integer

    ''' <summary>
    ''' Restores the values saved for this user, or the defaults when nothing is saved.
    ''' </summary>
    Public Shared Sub Load()
        Sensitivity = GetSetting("MonoCheck", "Settings", "Sensitivity", 200)
        Interval = GetSetting("MonoCheck", "Settings", "Interval", 100)
    End Sub

    Public Shared Sub Save()
        SaveSetting("MonoCheck", "Settings", "Sensitivity", Sensitivity)
        SaveSetting("MonoCheck", "Settings", "Interval", Interval)
    End Sub

End Class
