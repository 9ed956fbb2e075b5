<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Tests of the program's work, through frmMain and FrmSetLauncherJob as the program joins them.
''' Forms need an X display with a window manager (openbox), so that frmMain is activated.
''' </summary>
Public Class JobTests
    Implements IDisposable

    ''' <summary>
    ''' The program's own settings and log files, which the tests share with frmMain through the
    ''' program folder.
    ''' </summary>
    Private ReadOnly sIni As String = Path.Combine(KSPMyAppDir(), "LAUNCHER.ini")
    Private ReadOnly sLog As String = Path.Combine(KSPMyAppDir(), "LAUNCHER.log")
    Private ReadOnly sTmp As String = Path.Combine(Path.GetTempPath(), "launcher-tests-" + Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts with no settings file (the
    ''' defaults) and an empty log.
    ''' </summary>
    Public Sub New()
        File.Delete(sIni)
        File.Delete(sLog)
        Directory.CreateDirectory(sTmp)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Copied to a list first because closing a form removes it from OpenForms. Closing frmMain
        ' runs its exit path before the next test starts.
        For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList()
            frm.Close()
        Next
        Directory.Delete(sTmp, True)
    End Sub

    ''' <summary>
    ''' Runs the message loop so that the forms' timers and events fire on this thread. With a
    ''' condition that is always False, it is a plain wait.
    ''' </summary>
    Private Function PumpUntil(ByVal cond As Func(Of Boolean), ByVal iMSec As Integer) As Boolean
        Dim sw As Stopwatch = Stopwatch.StartNew()
        Do
            Application.DoEvents()
            If cond() Then Return True
            Threading.Thread.Sleep(20)
        Loop While sw.ElapsedMilliseconds < iMSec
        Return False
    End Function

    Private Function OpenMain(ByVal ParamArray sSettings() As String) As frmMain
        ' With no lines, the file is left as it is, so a second OpenMain in one test reads what
        ' the first window saved.
        If sSettings.Length > 0 Then File.WriteAllLines(sIni, sSettings)
        Dim f As New frmMain()
        f.Show()
        ' Gives the startup code half a second to run before the caller inspects the window.
        PumpUntil(Function() False, 500)
        Return f
    End Function

    Private Function LogCount(ByVal sText As String) As Integer
        If Not File.Exists(sLog) Then Return 0
        ' Escape makes the brackets and slashes in job paths match literally.
        Return Text.RegularExpressions.Regex.Matches(File.ReadAllText(sLog), Text.RegularExpressions.Regex.Escape(sText)).Count
    End Function

    Private Function WriteScript(ByVal sName As String, ByVal sBody As String) As String
        Dim sPath As String = Path.Combine(sTmp, sName)
        File.WriteAllText(sPath, "#!/bin/sh" + vbLf + sBody + vbLf)
        Process.Start("chmod", "+x """ + sPath + """").WaitForExit()
        Return sPath
    End Function

    <Fact>
    Public Sub StartReadsSettingsLocksMinimizesAndRefusesASecondCopy()
        Dim f As frmMain = OpenMain("JOB2=/bin/true")
        Assert.EndsWith("Job Count:2", f.ListBox1.Items(0).ToString)
        Assert.Equal(1, LogCount("LAUNCHER Start."))
        Assert.False(f.pnlOPE.Enabled)
        Assert.False(f.btnSetting.Enabled)
        Assert.True(PumpUntil(Function() f.WindowState = FormWindowState.Minimized, 3000))

        ' Starts a second copy of the program in its own process. With this process already
        ' running the program, that copy must exit with code 0 within 20 seconds and log no second
        ' start.
        Dim p As Process = Process.Start(New ProcessStartInfo("mono", """" + Path.Combine(KSPMyAppDir(), "LAUNCHER.exe") + """") With {.UseShellExecute = False})
        Dim bEnded As Boolean = p.WaitForExit(20000)
        If Not bEnded Then p.Kill()
        Assert.True(bEnded)
        Assert.Equal(0, p.ExitCode)
        Assert.Equal(1, LogCount("LAUNCHER Start."))
    End Sub

    <Fact>
    Public Sub RoundsRestartExitedJobsAndRetryFailedOnesUnlessSetting()
        ' Uses a 2-second interval with one job that exits at once and one path that cannot start.
        ' The first job must be relaunched, and the second must be retried on each round.
        Dim f As frmMain = OpenMain("INTERVAL=2", "JOB1=/bin/true", "JOB3=/no/such/job")
        Assert.True(PumpUntil(Function() LogCount("LAUNCH[/bin/true]") >= 2 AndAlso LogCount("ERR:LAUNCH[/no/such/job]") >= 4, 15000))
        Assert.Contains(f.ListBox1.Items.Cast(Of String), Function(s) s.EndsWith("Do Launcher"))

        G_Setting = 1
        ' The first wait lets a round already under way finish before counting. No new round may
        ' then be logged during the next 3 seconds.
        PumpUntil(Function() False, 1500)
        Dim iRounds As Integer = LogCount("Do Launcher")
        PumpUntil(Function() False, 3000)
        G_Setting = 0
        Assert.Equal(iRounds, LogCount("Do Launcher"))
    End Sub

    <Fact>
    Public Sub SettingDialogStoresSlotsAndEmptiesOne()
        Dim f As frmMain = OpenMain("INTERVAL=9")
        f.chkPermitOpe.Checked = True
        Dim iSettingOpen As Integer = -1
        Dim sGrid As New List(Of String)
        ' btnSetting shows the dialog modally and blocks. This timer ticks once inside that modal
        ' loop to drive the dialog.
        Dim tmr As New Timer() With {.Interval = 300}
        AddHandler tmr.Tick,
            Sub()
                tmr.Stop()
                Dim dlg As FrmSetLauncherJob = Application.OpenForms.OfType(Of FrmSetLauncherJob).First()
                Try
                    iSettingOpen = G_Setting
                    ' Sets slot 2, sets and then empties slot 4, and gives slot 5 a path without a
                    ' title. The expected grid shows slot 5 left empty.
                    For Each slot As String() In {New String() {"02", "two", "/bin/true"}, New String() {"04", "four", "/bin/false"}, New String() {"04", "", ""}, New String() {"05", "", "/bin/true"}}
                        dlg.cmbNo.SelectedItem = slot(0)
                        dlg.txtTitle.Text = slot(1)
                        dlg.txtJob.Text = slot(2)
                        dlg.btnSET.PerformClick()
                    Next
                    For Each row As DataGridViewRow In dlg.DataGridView1.Rows
                        sGrid.Add(String.Join("|", row.Cells.Cast(Of DataGridViewCell).Select(Function(c) c.Value)))
                    Next
                Finally
                    ' Placed in Finally so that the modal dialog always closes and the click below
                    ' returns.
                    dlg.btnCancel.PerformClick()
                End Try
            End Sub
        tmr.Start()
        f.btnSetting.PerformClick()

        Assert.Equal(1, iSettingOpen)
        Assert.Equal(0, G_Setting)
        Assert.Equal({"01||", "02|two|/bin/true", "03||", "04||", "05||"}, sGrid)
        ' The count is 2 because slot 4 was emptied. The saved lines show that the dialog wrote
        ' the file even though it was left with Cancel.
        Assert.EndsWith("Job Count:2", f.ListBox1.Items(f.ListBox1.Items.Count - 1).ToString)
        Dim sLines As String() = File.ReadAllLines(sIni)
        Assert.Contains("JOB2=/bin/true", sLines)
        Assert.Contains("JOB4=", sLines)
        Assert.Contains("INTERVAL=9", sLines)
    End Sub

    <Fact>
    Public Sub DisplayOptionSwitchesWindowAndIsKept()
        Dim f As frmMain = OpenMain()
        ' With no settings file the full window is shown. The second window reads the option that
        ' was saved when the first window closed.
        Assert.True(f.chkDispOption.Checked)
        Dim iFull As Integer = f.Height
        f.chkDispOption.Checked = False
        Assert.True(f.Height < iFull)
        f.Close()

        f = OpenMain()
        Assert.False(f.chkDispOption.Checked)
        Assert.True(f.Height < iFull)
    End Sub

    <Fact>
    Public Sub IntervalIsSavedOnExitAndBadValuesBecome30()
        ' Each pair holds the typed text and the value expected after reopening: non-numbers and 0
        ' become 30.
        For Each pair As Object() In {New Object() {"7", 7}, New Object() {"abc", 30}, New Object() {"0", 30}}
            Dim f As frmMain = OpenMain()
            f.txtCheckJobInterval.Text = CStr(pair(0))
            f.Close()
            f = OpenMain()
            Assert.Equal(CInt(pair(1)), G_SystemIntervalSec)
            Assert.Equal(CStr(pair(1)), f.txtCheckJobInterval.Text)
            f.Close()
        Next
    End Sub

    <Fact>
    Public Sub OperationCheckLocksPanelAndSetting()
        Dim f As frmMain = OpenMain()
        f.chkPermitOpe.Checked = True
        Assert.True(f.pnlOPE.Enabled AndAlso f.btnSetting.Enabled)
        f.chkPermitOpe.Checked = False
        Assert.False(f.pnlOPE.Enabled OrElse f.btnSetting.Enabled)
    End Sub

    <Theory>
    <InlineData("btnCMDPrompt", "cmd ", True)>
    <InlineData("btnStartupPath", "shell:startup ", True)>
    <InlineData("btnTaskSched", "taskschd.msc ", True)>
    <InlineData("btnReboot", "shutdown.exe /r /f /t 0", False)>
    <InlineData("btnShutdown", "shutdown.exe /s /f /t 0", False)>
    Public Sub PanelButtonsReachTheirProgram(ByVal sButton As String, ByVal sExpected As String, ByVal bComesBack As Boolean)
        Dim sRecord As String = Path.Combine(sTmp, "record")
        For Each sName As String In {"cmd", "shell:startup", "taskschd.msc", "shutdown.exe"}
            ' Each stub appends its own name and its arguments to one shared file. With no
            ' arguments, the line is the name followed by a space.
            WriteScript(sName, "echo ""$(basename ""$0"") $*"" >> """ + sRecord + """")
        Next
        Dim sPath As String = Environment.GetEnvironmentVariable("PATH")
        Dim sComSpec As String = Environment.GetEnvironmentVariable("ComSpec")
        ' Puts the stubs first on the colon-separated PATH and points ComSpec at the cmd stub.
        ' Both settings are process-wide, which is why Finally restores them.
        Environment.SetEnvironmentVariable("PATH", sTmp + ":" + sPath)
        Environment.SetEnvironmentVariable("ComSpec", Path.Combine(sTmp, "cmd"))
        Try
            Dim f As frmMain = OpenMain()
            f.chkPermitOpe.Checked = True
            Dim btn As Button = CType(f.pnlOPE.Controls(sButton), Button)
            btn.PerformClick()
            ' Buttons whose program comes back are disabled right after the click and enabled
            ' again later. The reboot and shutdown buttons stay enabled.
            Assert.Equal(Not bComesBack, btn.Enabled)
            Assert.True(PumpUntil(Function() File.Exists(sRecord) AndAlso File.ReadAllText(sRecord) = sExpected + vbLf, 5000))
            Assert.True(PumpUntil(Function() btn.Enabled, 2500))
        Finally
            Environment.SetEnvironmentVariable("PATH", sPath)
            Environment.SetEnvironmentVariable("ComSpec", sComSpec)
        End Try
    End Sub

    <Fact>
    Public Sub ExitClosesWaitsKillsAndLogsEnd()
        ' The script ignores TERM and never ends, so closing must fall through to a kill.
        Dim sJob As String = WriteScript("stubborn", "trap '' TERM" + vbLf + "while :; do sleep 1; done")
        Dim f As frmMain = OpenMain("INTERVAL=2", "JOB1=" + sJob)
        Assert.True(PumpUntil(Function() G_pROC(1) IsNot Nothing, 5000))
        Dim p As Process = G_pROC(1)
        f.Close()
        ' HasExited being true just after Close shows that Close does not return until the job has
        ' ended. One close and one kill are logged, followed by the end line.
        Assert.True(p.HasExited)
        Assert.Equal(1, LogCount("CloseJOB[" + sJob + "]"))
        Assert.Equal(1, LogCount("KillJOB[" + sJob + "]"))
        Assert.EndsWith(" LAUNCHER End.", File.ReadAllLines(sLog).Last())
    End Sub

    <Fact>
    Public Sub ListMessagesAndErrorsAreLoggedWithTimeAndTheListEmpties()
        ' Lowered so that the list empties after a few error lines. It is restored in Finally
        ' because the field is global.
        G_MaxLine_Listbox = 3
        Try
            Dim f As frmMain = OpenMain("INTERVAL=2", "JOB1=/no/such/job")
            Assert.True(PumpUntil(Function() LogCount("ERR:LAUNCH[/no/such/job]") >= 4, 15000))
            Assert.DoesNotContain(f.ListBox1.Items.Cast(Of String), Function(s) s.EndsWith("Job Count:1"))
            ' The startup count line is gone from the list but still appears once in the log.
            Assert.Equal(1, LogCount("Job Count:1"))
            Assert.Matches("^\d{4}/\d\d/\d\d \d\d:\d\d:\d\d ERR:LAUNCH\[/no/such/job\]$", File.ReadAllLines(sLog).First(Function(s) s.Contains("ERR:")))
        Finally
            G_MaxLine_Listbox = 500
        End Try
    End Sub
End Class
