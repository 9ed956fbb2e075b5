''' <summary>
''' Opens the Windows Task Scheduler console through the shell and returns without waiting.
''' </summary>
Module ModTASKSCHED
    Public Sub DoTaskSchedGUI()
        Dim sName As String = "taskschd.msc"
        System.Diagnostics.Process.Start(sName)
    End Sub
End Module
