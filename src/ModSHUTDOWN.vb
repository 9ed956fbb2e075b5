Module ModSHUTDOWN
    ' shutdown.exe is named with its extension, so Linux's own shutdown is never run.
    Public Sub DoRebootForce()
        System.Diagnostics.Process.Start("shutdown.exe", "/r /f /t 0")
    End Sub

    Public Sub DoShutdownForce()
        System.Diagnostics.Process.Start("shutdown.exe", "/s /f /t 0")
    End Sub
End Module
