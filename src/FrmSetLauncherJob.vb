''' <summary>
''' Lets the user edit one launcher job slot at a time, giving it a title and an executable path,
''' and stores both into the shared arrays G_LaunchJobMemo and G_LaunchJob at that slot number. Load
''' selects slot 1 and fills the combo box, the two text boxes and a grid listing every slot. The
''' path can be typed, dropped onto the text box or picked in an open dialog. The Set button copies
''' the screen into the Loc_ fields, checks them, then writes the arrays, saves and rereads them
''' through ModLaunch, and redraws. Closing the form resets ModLaunch.G_Setting to 0.
''' </summary>
Public Class FrmSetLauncherJob
    ''' <summary>
    ''' Set to 1 on Load and cleared by the first CausesValidationChanged, so that handler centers
    ''' the form only once.
    ''' </summary>
    Private Loc_FirstTime As Integer
    Private Loc_No As Integer
    Private Loc_Memo As String
    Private Loc_LauncherJob As String
    Private Const C_FILEEXT As String = ".EXE"
    Private Const C_FILTER As String = "全て|*.*|EXEファイル(*.EXE)|*.EXE"


    Private Sub DoSetScreen()
        Call DoDispScreen()
    End Sub
    Private Sub DoDispScreen()
        Dim intIdx As Integer
        cmbNo.Items.Clear()
        For intIdx = 1 To C_JOBMAX
            cmbNo.Items.Add(intIdx.ToString("00"))
        Next
        cmbNo.SelectedIndex = Loc_No - 1
        ' Cleared so that a slot number DoDispJob rejects shows empty boxes, not the previous
        ' slot.
        txtTitle.Text = ""
        txtJob.Text = ""

        Call DoDispJob(Loc_No)
        Call DoDispDataGridView()
    End Sub
    Private Sub DoGetScreen()
        Loc_No = cmbNo.SelectedIndex + 1
        Loc_Memo = txtTitle.Text.Trim()
        Loc_LauncherJob = txtJob.Text.Trim()
    End Sub
    Private Sub DoDispJob(intJobNo As Integer)
        ' The range check uses the argument but the lookup uses Loc_No; every caller here passes
        ' Loc_No, so both agree.
        If intJobNo < 1 Or intJobNo > 10 Then
            Exit Sub
        End If
        txtTitle.Text = G_LaunchJobMemo(Loc_No)
        txtJob.Text = G_LaunchJob(Loc_No)
    End Sub
    Private Sub DoDispDataGridView()
        Dim intRowIndex As Integer
        Dim intColIndex As Integer
        Dim intIndex As Integer
        DataGridView1.Rows.Clear()
        ' One row per slot: column 0 holds the two-digit slot number (slot 3 shows "03"), column 1
        ' the title, column 2 the path.
        For intIndex = 1 To C_JOBMAX
            DataGridView1.Rows.Add()
            intRowIndex = DataGridView1.Rows.Count - 1
            intColIndex = 0
            DataGridView1.Rows(intRowIndex).Cells(intColIndex).Value = intIndex.ToString("00")

            intColIndex += 1
            DataGridView1.Rows(intRowIndex).Cells(intColIndex).Value = G_LaunchJobMemo(intIndex)

            intColIndex += 1
            DataGridView1.Rows(intRowIndex).Cells(intColIndex).Value = G_LaunchJob(intIndex)

        Next

    End Sub

    Private Sub txtJob_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles txtJob.DragDrop
        Dim fullName As String()

        'ドロップしたすべてのファイル名を取得する
        fullName = CType(e.Data.GetData(DataFormats.FileDrop, False), String())
        ' Only the first dropped item is used, and a folder fails File.Exists, so it leaves the
        ' text unchanged.
        If IO.File.Exists(fullName(0)) Then
            txtJob.Text = KSPBAS1.KSPMakeFullpath_ForCheckInput(fullName(0))
        End If

    End Sub

    Private Sub txtJob_DragEnter(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles txtJob.DragEnter
        ' Only a file list gets the Copy effect, so other dragged data cannot be dropped.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            '有効なデータであればキャンセルしない
            'ドラッグされたデータ形式を調べ、ファイルのときはコピー
            e.Effect = DragDropEffects.Copy

        Else
            '有効なデータでない場合はキャンセル
            e.Effect = DragDropEffects.None

        End If
    End Sub

    Private Sub cmbNo_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbNo.SelectedIndexChanged
        ' Loads the chosen slot's stored title and path, replacing any unsaved edits in the boxes.
        Loc_No = cmbNo.SelectedIndex + 1
        Call DoDispJob(Loc_No)
    End Sub

    Private Sub btnSET_Click(sender As System.Object, e As System.EventArgs) Handles btnSET.Click
        Call DoGetScreen()
        If Loc_Memo.Length < 1 Then
            txtTitle.Focus()
            ' A job needs a title; an empty job path empties the slot whatever the title.
            If Loc_LauncherJob.Length > 0 Then Exit Sub
        End If
        ' Only moves focus and the save still runs, so title "Backup" with a blank path is stored
        ' as that title and an empty job.
        If Loc_LauncherJob.Length < 1 Then
            txtJob.Focus()
        End If
        ' Slots above 10 are refused here even if the combo box lists them.
        If Loc_No < 1 Or Loc_No > 10 Then
            cmbNo.Focus()
            Exit Sub
        End If
        btnSET.Enabled = False
        G_LaunchJobMemo(Loc_No) = Loc_Memo
        G_LaunchJob(Loc_No) = Loc_LauncherJob
        ' Reading back right after saving means the redraw shows the arrays as ModLaunch reloads
        ' them.
        ModLaunch.DoSaveLaunchJobInf()
        ModLaunch.DoReadLaunchJobInf()
        ' Loc_No is kept, so the rebuilt combo box reselects the same slot.
        Call DoDispScreen()
        btnSET.Enabled = True
    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
    Private Sub btnRef_Click(sender As System.Object, e As System.EventArgs) Handles btnRef.Click
        Dim sRtnFullPath As String

        sRtnFullPath = DoOpenDialogFile()
        ' An empty string means the dialog was cancelled or the file was missing, so the path is
        ' left unchanged.
        If sRtnFullPath <> "" Then
            txtJob.Text = KSPBAS1.KSPMakeFullpath_ForCheckInput(sRtnFullPath)
        End If
    End Sub

    Private Sub FrmSetLauncherJob_CausesValidationChanged(sender As System.Object, e As System.EventArgs) Handles Me.CausesValidationChanged
        If Loc_FirstTime = 0 Then
            Exit Sub
        End If
        Loc_FirstTime = 0
        Call KSPBAS1.KSPCenterForm(Me)
    End Sub

    Private Sub FrmSetLauncherJob_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Runs however the form was closed, including the Cancel button.
        ModLaunch.G_Setting = 0
    End Sub

    Private Sub FrmSetLauncherJob_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Loc_FirstTime = 1
        Call KSPBAS1.KSPCenterForm(Me)
        ' Set after centering and before DoSetScreen, which selects the combo box entry Loc_No -
        ' 1.
        Loc_No = 1
        Call DoSetScreen()
    End Sub

    Private Sub txtJob_MouseEnter(sender As Object, e As System.EventArgs) Handles txtJob.MouseEnter
        lblHint.Visible = True
    End Sub

    Private Sub txtJob_MouseLeave(sender As Object, e As System.EventArgs) Handles txtJob.MouseLeave
        lblHint.Visible = False
    End Sub


    ''' <summary>
    ''' Opens the dialog in the application folder with a default extension of .EXE. It restores the
    ''' caller's current directory and returns "" on cancel, or after a message box when
    ''' KSPFileIsExist reports a missing file.
    ''' </summary>
    Public Function DoOpenDialogFile() As String
        Dim iCheck As Integer
        Dim Loc_RtnStr As String = ""
        Dim sCurrentDir As String
        Dim sDefaultDir As String
        Dim sMsg As String
        Dim sFilter As String
        Dim sDefaultFileExt As String

        sCurrentDir = System.IO.Directory.GetCurrentDirectory
        sDefaultDir = KSPBAS1.KSPMyAppDir()
        sDefaultFileExt = C_FILEEXT
        sFilter = C_FILTER

        Loc_RtnStr = KSPCommonDialog.KSPShowOpenDialog(sDefaultDir, "", sDefaultFileExt, sFilter)

        '↑にてカレントディレクトリが書き換わっているため、コールされる前のものに置き換える。
        System.Environment.CurrentDirectory = sCurrentDir

        If Loc_RtnStr.Length < 1 Then
            'キャンセルボタンが押された場合
            Return Loc_RtnStr
        End If
        iCheck = KSPBAS1.KSPFileIsExist(Loc_RtnStr)
        If iCheck <> 0 Then
            'ファイルがない
            sMsg = "ファイルがありません。(" & Loc_RtnStr & ")"
            MsgBox(sMsg, MsgBoxStyle.Critical, "実行モジュールを選択")
            Return ""
        End If

        Return Loc_RtnStr
    End Function

End Class
