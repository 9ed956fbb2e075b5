''' <summary>
''' Keeps a set of configured programs running: on a one-second timer it counts up to
''' G_SystemIntervalSec, then writes a marker into txtEventSystem, and the TextChanged handler
''' starts every job whose slot has no live process. The jobs are held in the shared 1-based arrays
''' G_LaunchJob (command per slot) and G_pROC (process per slot), which all launch and shutdown
''' routines read and clear. G_Setting stops launching while the settings dialog is open, and
''' G_LaunchDisp picks between the full and compact window with its message list. On close, jobs are
''' asked to close, waited for and then killed, in that order.
''' </summary>
Public Class frmMain

    '//////////////////////////////////////////////////////////////////////////////////////////////////////////////////
    '
    '   共通
    '
    '//////////////////////////////////////////////////////////////////////////////////////////////////////////////////

    Dim Loc_FirstTime As Long
    ''' <summary>
    ''' Passed to Init during Load.
    ''' </summary>
    Const C_Me As String = "LAUNCHER"
    ''' <summary>
    ''' Marker text written into txtEventSystem by the timer; the TextChanged handler launches jobs
    ''' only when the text equals this value exactly.
    ''' </summary>
    Const C_EVENT As String = "##EVENT##"

    ''' <summary>
    ''' Clears the message list and status text and syncs the display checkbox from G_LaunchDisp. It
    ''' always starts with operations locked, then applies panel state, interval text and window
    ''' size.
    ''' </summary>
    Private Sub DoInitScreen()
        ListBox1.Items.Clear()
        txtDISP.Text = ""

        If G_LaunchDisp <> 0 Then
            chkDispOption.Checked = True
        Else
            chkDispOption.Checked = False
        End If

        chkPermitOpe.Checked = False

        ' Called directly because CheckedChanged fires only when the value changes; if the box was
        ' already unchecked, the panel state would otherwise never be applied.
        DoSwitchPermitOPE()
        DoDispScreen()
        DoResizeForm()

    End Sub

    Private Sub DoDispScreen()
        txtCheckJobInterval.Text = G_SystemIntervalSec.ToString

        DoDisp1("Job Count:" + G_LaunchJobCnt.ToString)
    End Sub

    Private Sub frmMain_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.Shift = True AndAlso e.Control = True Then
            If e.KeyCode = Keys.A Then

            End If
            If e.KeyCode = Keys.B Then

            End If
            If e.KeyCode = Keys.C Then

            End If
            If e.KeyCode = Keys.D Then

            End If
            If e.KeyCode = Keys.X Then

            End If
        End If
    End Sub


    Private Sub chkPermitOpe_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkPermitOpe.CheckedChanged
        DoSwitchPermitOPE()
    End Sub

    Private Sub DoSwitchPermitOPE()

        If chkPermitOpe.Checked = True Then
            DoEnableDisablePANELope(True)
        Else
            DoEnableDisablePANELope(False)
        End If

    End Sub

    Private Sub chkDispOption_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkDispOption.CheckedChanged
        DoSwitchDisp()
    End Sub


    ''' <summary>
    ''' Stores the checkbox in G_LaunchDisp, which DoResizeForm and the launch handler read, and
    ''' which is saved on close.
    ''' </summary>
    Private Sub DoSwitchDisp()
        If chkDispOption.Checked = True Then
            G_LaunchDisp = 1
        Else
            G_LaunchDisp = 0
        End If

        DoResizeForm()

    End Sub

    Private Sub frmMain_FormClosed(sender As System.Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' The timer is stopped first so that no launch cycle can start while jobs are being shut
        ' down.
        tmrSystem.Enabled = False

        txtCheckJobInterval.Text = txtCheckJobInterval.Text.Trim
        ' Val reads the leading number, so "12abc" gives 12 and "abc" gives 0. Convert.ToInt32
        ' then rounds halves to even, so "2.5" gives 2.
        G_SystemIntervalSec = Convert.ToInt32(Val(txtCheckJobInterval.Text))
        G_SystemIntervalSec = DoNormalizeJobHealthCheckInterval(G_SystemIntervalSec)

        DoSaveLaunchDispOption()

        ' Each job first gets a close request, then up to 5 s to exit, and only then a kill; each
        ' step skips slots the step before cleared. An exception here is logged, but the end
        ' message is still written after it.
        Try
            DoCloseAll()
            DoWaitUntilEndAll()
            DoKillAll()
        Catch ex As Exception
            KSPWrite_Logging(G_MyLOGLevelNow, 1, "ERR:LAUNCHER End.")
        End Try

        KSPWrite_Logging(G_MyLOGLevelNow, 1, "LAUNCHER End.")

    End Sub


    ''' <summary>
    ''' Activated fires each time the form gains focus; Loc_FirstTime, set to 1 in Load, lets this
    ''' body run only on the first activation.
    ''' </summary>
    Private Sub frmMain_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated

        If Loc_FirstTime = 0 Then Exit Sub
        Loc_FirstTime = 0

        If G_LaunchJobCnt > 0 Then
            Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        End If

        ' A 1000 ms interval makes Loc_SystemCnt in the tick handler count seconds.
        tmrSystem.Interval = 1000
        tmrSystem.Enabled = True

    End Sub

    Private Sub frmMain_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

        Me.Top = 0
        Me.Left = 0

        Loc_FirstTime = 1
        Loc_SystemCnt = 0

        Dim iRc As Integer
        ' A negative result ends the whole process at once, before any settings or jobs are
        ' loaded.
        iRc = KSPCheckDuplicateRun()
        If iRc < 0 Then
            End
        End If

        ' Set before Init so that any relative paths used afterwards resolve against the
        ' application folder.
        KSPSetCurrentDirToMyAppDir()

        ' Zero lets the timer trigger launches; the tick handler skips while it is nonzero.
        G_Setting = 0

        Init(C_Me)

        InitLaunch()
        InitLaunchJob()

        ' Runs after the Init calls because it reads G_LaunchDisp, G_SystemIntervalSec and
        ' G_LaunchJobCnt.
        DoInitScreen()

        KSPWrite_Logging(G_MyLOGLevelNow, 1, "LAUNCHER Start.")

    End Sub

    Private Sub frmMain_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize

    End Sub

    '//
    '
    '//////////////////////////////////////////////////////////////////////////////////////////////////////////////////




    '//////////////////////////////////////////////////////////////////////////////////////////////////////////////////
    '
    '   ボタン処理
    '
    '//////////////////////////////////////////////////////////////////////////////////////////////////////////////////

    Private Sub btnSetting_Click(sender As System.Object, e As System.EventArgs) Handles btnSetting.Click

        ' Set before the modal dialog opens; the timer keeps ticking during ShowDialog, and this
        ' flag makes it skip launching.
        G_Setting = 1
        subLauncherJobSet()
        DoDispScreen()

    End Sub

    Private Sub btnExplorer_Click(sender As System.Object, e As System.EventArgs) Handles btnExplorer.Click
        Dim sPath As String

        sPath = "C:\"

        ' The six operation buttons are disabled and re-enabled 2 s later by tmrWait2Enable, so a
        ' second click within that time is not possible.
        DoEnableDisableOpe(False)
        DoExplorer(sPath)
        DoWait2EnableOpe()

    End Sub

    Private Sub btnCMDPrompt_Click(sender As System.Object, e As System.EventArgs) Handles btnCMDPrompt.Click

        DoEnableDisableOpe(False)

        '//CMD prompt
        DoCMDPrompt()

        DoWait2EnableOpe()

    End Sub

    Private Sub btnStartupPath_Click(sender As System.Object, e As System.EventArgs) Handles btnStartupPath.Click

        DoEnableDisableOpe(False)

        DoExec("shell:startup")

        DoWait2EnableOpe()

    End Sub

    Private Sub btnTaskSched_Click(sender As System.Object, e As System.EventArgs) Handles btnTaskSched.Click

        DoEnableDisableOpe(False)

        DoTaskSchedGUI()

        DoWait2EnableOpe()

    End Sub

    Private Sub btnReboot_Click(sender As System.Object, e As System.EventArgs) Handles btnReboot.Click

        ' Runs at once on click, with no confirmation.
        DoRebootForce()

    End Sub

    Private Sub btnShutdown_Click(sender As System.Object, e As System.EventArgs) Handles btnShutdown.Click

        DoShutdownForce()

    End Sub

    '//
    '
    '//////////////////////////////////////////////////////////////////////////////////////////////////////////////////



    '//////////////////////////////////////////////////////////////////////////////////////////////////////////////////
    '
    '   ｼｽﾃﾑ処理
    '
    '//////////////////////////////////////////////////////////////////////////////////////////////////////////////////
    Dim Loc_SystemCnt As Integer = 0

    ''' <summary>
    ''' With G_SystemIntervalSec = 60, ticks 1 to 59 exit early and the 60th resets the counter and
    ''' goes on, so a check happens every 60 s; a value of 1 or less checks on every tick. The
    ''' counter is reset even when the later checks skip, so the next try waits a full interval.
    ''' </summary>
    Private Sub tmrSystem_Tick(sender As System.Object, e As System.EventArgs) Handles tmrSystem.Tick
        '■/////////////////////////////////////
        Loc_SystemCnt = Loc_SystemCnt + 1
        If Loc_SystemCnt < G_SystemIntervalSec Then Exit Sub
        Loc_SystemCnt = 0
        '■/////////////////////////////////////

        If G_LaunchJobCnt < 1 Then Exit Sub

        If G_Setting <> 0 Then Exit Sub

        ' The marker is written only when the box is empty, so a cycle still in progress is not
        ' triggered twice; setting Text raises TextChanged at once on this thread.
        If txtEventSystem.Text = "" Then
            txtEventSystem.Text = C_EVENT
        End If

    End Sub


    ''' <summary>
    ''' This handler also runs when it clears the box itself. Any text other than the marker is
    ''' wiped, and setting an already empty box does not raise the event again.
    ''' </summary>
    Private Sub txtEventSystem_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtEventSystem.TextChanged
        If txtEventSystem.Text <> C_EVENT Then
            txtEventSystem.Text = ""
            Exit Sub
        End If

        If G_LaunchJobCnt > 0 Then
            Dim sMsg As String
            Dim dtNow As System.DateTime
            dtNow = System.DateTime.Now
            sMsg = dtNow.ToString("yyyy/MM/dd HH:mm:ss") + " " + "Do Launcher"

            txtDISP.Text = sMsg

            If G_LaunchDisp <> 0 Then
                DoDisp1(sMsg)
            End If


            ' KSPSleep after the launches holds this handler, and so the UI thread, for about one
            ' second.
            DoLauncherAll()

            KSPSleep(1000)

        End If

        ' Clearing the box re-enters this handler with an empty text, which ends at once, and
        ' leaves the box ready for the next tick.
        txtEventSystem.Text = ""

    End Sub

    Private Sub tmrWait2Enable_Tick(sender As System.Object, e As System.EventArgs) Handles tmrWait2Enable.Tick
        tmrWait2Enable.Enabled = False
        DoEnableDisableOpe(True)
    End Sub
    ''' <summary>
    ''' A one-shot timer: the tick handler turns itself off before re-enabling the buttons.
    ''' </summary>
    Private Sub DoWait2EnableOpe()
        tmrWait2Enable.Interval = 2000
        tmrWait2Enable.Enabled = True
    End Sub

    '//
    '
    '//////////////////////////////////////////////////////////////////////////////////////////////////////////////////


    Private Sub subLauncherJobSet()
        Dim frm As New FrmSetLauncherJob()
        frm.ShowDialog()
        frm.Dispose()
    End Sub

    '//////////////////////////////////////////////////////////////////////////////////////////////////////////////////
    '
    '   LAUNCHER処理
    '
    '//////////////////////////////////////////////////////////////////////////////////////////////////////////////////

    Private Sub DoCloseAll()
        Dim iCnt As Integer

        For iCnt = 1 To G_LaunchJobCnt
            If G_LaunchJob(iCnt) = "" Then Continue For

            If G_pROC(iCnt) Is Nothing Then Continue For
            If G_pROC(iCnt).HasExited = True Then
                G_pROC(iCnt) = Nothing
                Continue For
            End If

            Try
                G_pROC(iCnt).CloseMainWindow()
                DoDisp1("CloseJOB[" + G_LaunchJob(iCnt) + "]")
            Catch ex As Exception
                DoDisp1("ERR:CloseJOB[" + G_LaunchJob(iCnt) + "]")
                KSPWrite_Logging(G_MyLOGLevelNow, 2, "ERR:CloseJOB[" + G_LaunchJob(iCnt) + "]")
                ' Clearing the handle makes DoWaitUntilEndAll and DoKillAll skip this slot.
                G_pROC(iCnt) = Nothing
            End Try

        Next

    End Sub

    ''' <summary>
    ''' Last step of shutdown: force-ends any slot whose process is still running after the close
    ''' request and the wait.
    ''' </summary>
    Private Sub DoKillAll()
        Dim iCnt As Integer

        For iCnt = 1 To G_LaunchJobCnt
            If G_LaunchJob(iCnt) = "" Then Continue For

            If G_pROC(iCnt) Is Nothing Then Continue For
            If G_pROC(iCnt).HasExited = True Then
                G_pROC(iCnt) = Nothing
                Continue For
            End If

            Try
                G_pROC(iCnt).Kill()
                DoDisp1("KillJOB[" + G_LaunchJob(iCnt) + "]")
            Catch ex As Exception
                DoDisp1("ERR:KillJOB[" + G_LaunchJob(iCnt) + "]")
                KSPWrite_Logging(G_MyLOGLevelNow, 2, "ERR:KillJOB[" + G_LaunchJob(iCnt) + "]")
                G_pROC(iCnt) = Nothing
            End Try

        Next

    End Sub


    ''' <summary>
    ''' Waits at most 5 s per running job, one after another, so three jobs that ignore the close
    ''' request hold shutdown for about 15 s.
    ''' </summary>
    Private Sub DoWaitUntilEndAll()
        Dim iCnt As Integer

        For iCnt = 1 To G_LaunchJobCnt
            If G_LaunchJob(iCnt) = "" Then Continue For

            If G_pROC(iCnt) Is Nothing Then Continue For
            If G_pROC(iCnt).HasExited = True Then
                G_pROC(iCnt) = Nothing
                Continue For
            End If

            Try
                G_pROC(iCnt).WaitForExit(5 * 1000)
                DoDisp1("WaitEndJOB[" + G_LaunchJob(iCnt) + "]")
            Catch ex As Exception
                DoDisp1("ERR:WaitEndJOB[" + G_LaunchJob(iCnt) + "]")
                KSPWrite_Logging(G_MyLOGLevelNow, 2, "ERR:WaitEndJOB[" + G_LaunchJob(iCnt) + "]")
                G_pROC(iCnt) = Nothing
            End Try

        Next

    End Sub

    ''' <summary>
    ''' Goes over all C_JOBMAX slots. A process that has exited is disposed and its slot cleared; a
    ''' running one is left alone. Only empty slots are started, so each cycle restarts jobs that
    ''' have ended.
    ''' </summary>
    Private Sub DoLauncherAll()
        Dim iCnt As Integer

        For iCnt = 1 To C_JOBMAX
            If G_LaunchJob(iCnt) = "" Then Continue For


            If G_pROC(iCnt) IsNot Nothing Then
                If G_pROC(iCnt).HasExited = True Then
                    G_pROC(iCnt).Dispose()
                    G_pROC(iCnt) = Nothing
                End If
            End If

            If G_pROC(iCnt) IsNot Nothing Then Continue For

            Try
                ' Process.Start can return Nothing when no new process is created; the slot then
                ' stays empty and is started again on the next cycle.
                G_pROC(iCnt) = System.Diagnostics.Process.Start(G_LaunchJob(iCnt))
                DoDisp1("LAUNCH[" + G_LaunchJob(iCnt) + "]")
            Catch ex As Exception

                DoDisp1("ERR:LAUNCH[" + G_LaunchJob(iCnt) + "]")
                KSPWrite_Logging(G_MyLOGLevelNow, 2, "ERR:LAUNCH[" + G_LaunchJob(iCnt) + "]")
                G_pROC(iCnt) = Nothing

            End Try


        Next
    End Sub


    '//
    '
    '//////////////////////////////////////////////////////////////////////////////////////////////////////////////////



    '//////////////////////////////////////////////////////////////////////////////////////////////////////////////////
    '
    '   ?
    '
    '//////////////////////////////////////////////////////////////////////////////////////////////////////////////////

    Private Sub DoDisp1(ByVal sMsg As String)
        ' Once the count passes G_MaxLine_Listbox the whole list is cleared, not trimmed: with a
        ' limit of 100, the call that finds 101 items clears them and leaves just the new line.
        ' Every message is also written to the log.
        If ListBox1.Items.Count > G_MaxLine_Listbox Then
            ListBox1.Items.Clear()
        End If

        Dim sTime As String
        Dim dtNow As System.DateTime
        dtNow = System.DateTime.Now
        sTime = dtNow.ToString("yyyy/MM/dd HH:mm:ss")

        KSPWrite_Logging(G_MyLOGLevelNow, 1, sMsg)

        ListBox1.Items.Add(sTime + " " + sMsg)
        ' Selecting the newest item scrolls the list so the latest message stays in view.
        ListBox1.SetSelected(ListBox1.Items.Count - 1, True) 'Item Select
    End Sub

    '//
    '
    '//////////////////////////////////////////////////////////////////////////////////////////////////////////////////



    '//////////////////////////////////////////////////////////////////////////////////////////////////////////////////
    '
    '   画面制御?
    '
    '//////////////////////////////////////////////////////////////////////////////////////////////////////////////////
    Private Sub DoResizeForm()

        ' Width stays 400; the height is 335 with the message list shown and 67 in the compact
        ' view.
        If G_LaunchDisp <> 0 Then
            Me.Width = 400
            Me.Height = 335
        Else
            Me.Width = 400
            Me.Height = 67
        End If

    End Sub

    '//
    '
    '   画面制御?
    '
    Private Sub DoEnableDisablePANELope(ByVal bOnOff As Boolean)

        ' Governed by chkPermitOpe; the settings button is locked together with the operation
        ' panel.
        pnlOPE.Enabled = bOnOff

        btnSetting.Enabled = bOnOff

    End Sub
    ''' <summary>
    ''' Used only by the operation buttons' click handlers and their 2 s re-enable timer, separate
    ''' from the chkPermitOpe panel lock.
    ''' </summary>
    Private Sub DoEnableDisableOpe(ByVal bOnOff As Boolean)

        btnExplorer.Enabled = bOnOff

        btnCMDPrompt.Enabled = bOnOff

        btnStartupPath.Enabled = bOnOff

        btnTaskSched.Enabled = bOnOff

        btnReboot.Enabled = bOnOff

        btnShutdown.Enabled = bOnOff

    End Sub


    '//
    '
    '//////////////////////////////////////////////////////////////////////////////////////////////////////////////////

End Class
