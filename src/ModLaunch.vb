''' <summary>
''' Keeps the launcher's settings in LAUNCHER.ini, a KEY=VALUE text file in the program folder.
''' InitLaunch loads DISP and INTERVAL, and DoReadLaunchJobInf loads the job slots into 1-based
''' arrays. Every save reads the whole file, replaces only its own keys and writes everything back.
''' Display options and job slots are therefore saved separately without erasing each other's keys.
''' </summary>
Module ModLaunch
    ''' <summary>
    ''' Nonzero while the settings dialog is open; no launch round starts then.
    ''' </summary>
    Public G_Setting As Integer = 0
    ''' <summary>
    ''' 1: the full window, 0: the compact top row.
    ''' </summary>
    Public G_LaunchDisp As Integer = 1
    Public G_SystemIntervalSec As Integer = C_INTERVAL_DEFAULT
    ''' <summary>
    ''' The highest slot that holds a job path, 0 when none.
    ''' </summary>
    Public G_LaunchJobCnt As Integer = 0
    ' Slots are 1-based; the settings dialog accepts numbers up to 10.
    Public G_LaunchJob(10) As String
    Public G_LaunchJobMemo(10) As String
    Public G_pROC(10) As System.Diagnostics.Process

    ''' <summary>
    ''' Only slots 1 to this value are read from and saved to the file.
    ''' </summary>
    Public Const C_JOBMAX As Integer = 5
    Private Const C_INTERVAL_DEFAULT As Integer = 30
    Private Const C_SETTINGFILE As String = "LAUNCHER.ini"

    Public Sub InitLaunch()
        Dim dic As Dictionary(Of String, String) = DoReadSettingFile()
        G_LaunchDisp = CInt(Val(DoGetSetting(dic, "DISP", "1")))
        ' Val gives 0 for text such as "abc", and the normalizer turns that 0 into 30. A value of
        ' "7" stays 7.
        G_SystemIntervalSec = DoNormalizeJobHealthCheckInterval(CInt(Val(DoGetSetting(dic, "INTERVAL", C_INTERVAL_DEFAULT.ToString))))
    End Sub

    Public Sub InitLaunchJob()
        DoReadLaunchJobInf()
    End Sub

    Public Sub DoSaveLaunchDispOption()
        Dim dic As Dictionary(Of String, String) = DoReadSettingFile()
        dic("DISP") = G_LaunchDisp.ToString
        dic("INTERVAL") = G_SystemIntervalSec.ToString
        DoWriteSettingFile(dic)
    End Sub

    ''' <summary>
    ''' Values below 1 fall back to 30. There is no upper limit.
    ''' </summary>
    Public Function DoNormalizeJobHealthCheckInterval(ByVal iSec As Integer) As Integer
        If iSec < 1 Then Return C_INTERVAL_DEFAULT
        Return iSec
    End Function

    Public Sub DoSaveLaunchJobInf()
        Dim dic As Dictionary(Of String, String) = DoReadSettingFile()
        Dim iCnt As Integer
        For iCnt = 1 To C_JOBMAX
            ' Empty slots are still written, as "JOB4=", so clearing a slot overwrites its old
            ' value in the file.
            dic("MEMO" + iCnt.ToString) = G_LaunchJobMemo(iCnt)
            dic("JOB" + iCnt.ToString) = G_LaunchJob(iCnt)
        Next
        DoWriteSettingFile(dic)
    End Sub

    Public Sub DoReadLaunchJobInf()
        Dim dic As Dictionary(Of String, String) = DoReadSettingFile()
        Dim iCnt As Integer
        ' Reset first so the count reflects only this read. For example, only JOB2 set gives 2,
        ' and JOB2 plus JOB4 gives 4.
        G_LaunchJobCnt = 0
        For iCnt = 1 To C_JOBMAX
            G_LaunchJobMemo(iCnt) = DoGetSetting(dic, "MEMO" + iCnt.ToString, "")
            G_LaunchJob(iCnt) = DoGetSetting(dic, "JOB" + iCnt.ToString, "")
            If G_LaunchJob(iCnt) <> "" Then G_LaunchJobCnt = iCnt
        Next
    End Sub

    '************************************************************
    '   設定ファイル：プログラムのフォルダの KEY=VALUE 形式のテキスト
    '************************************************************
    Private Function DoSettingFilePath() As String
        Return IO.Path.Combine(KSPMyAppDir(), C_SETTINGFILE)
    End Function

    Private Function DoReadSettingFile() As Dictionary(Of String, String)
        Dim dic As New Dictionary(Of String, String)
        If Not IO.File.Exists(DoSettingFilePath()) Then Return dic
        For Each sLine As String In IO.File.ReadAllLines(DoSettingFilePath())
            Dim iPos As Integer = sLine.IndexOf("=")
            ' Splits at the first "=", so a value may contain "=". Lines with no "=" or with an
            ' empty key are skipped, and a repeated key keeps its last value.
            If iPos > 0 Then dic(sLine.Substring(0, iPos)) = sLine.Substring(iPos + 1)
        Next
        Return dic
    End Function

    Private Sub DoWriteSettingFile(ByVal dic As Dictionary(Of String, String))
        Dim sLines As New List(Of String)
        For Each kv As KeyValuePair(Of String, String) In dic
            sLines.Add(kv.Key + "=" + kv.Value)
        Next
        IO.File.WriteAllLines(DoSettingFilePath(), sLines)
    End Sub

    Private Function DoGetSetting(ByVal dic As Dictionary(Of String, String), ByVal sKey As String, ByVal sDefault As String) As String
        ' A key that is present with an empty value returns "", not the default.
        If dic.ContainsKey(sKey) Then Return dic(sKey)
        Return sDefault
    End Function
End Module
