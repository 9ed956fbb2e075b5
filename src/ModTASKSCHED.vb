Module ModTASKSCHED
    Public Sub DoTaskSchedGUI()
        Dim p As System.Diagnostics.Process
        Dim sName As String = "taskschd.msc"
        ' The shell opens the snap-in through its .msc file association.
        p = System.Diagnostics.Process.Start(sName)
    End Sub
End Module
