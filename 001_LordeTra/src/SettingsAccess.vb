''' <summary>
''' Returns the application's default My.MySettings instance to code within this assembly.
''' </summary>
<System.Diagnostics.DebuggerNonUserCode()>
<Global.Microsoft.VisualBasic.HideModuleName()>
Friend Module SettingsAccess

    Friend Function GetSettings() As My.MySettings
        Return My.MySettings.Default
    End Function
End Module
