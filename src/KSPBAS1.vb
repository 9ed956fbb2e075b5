''' <summary>
''' Shared helpers: a leveled, append-only log file in the program's folder, a single-instance check
''' that keeps a byte lock on a lock file for the life of the process, and small wrappers for the
''' program folder, the current directory, sleeping, centering a form, file existence and full
''' paths. Init must run before KSPWrite_Logging, because Init sets the log path. The integer
''' results use 0 for the good case and -1 otherwise.
''' </summary>
Module KSPBAS1
    ''' <summary>
    ''' Messages whose level is at most this are logged. Level 1 is normal, level 2 is ERR.
    ''' </summary>
    Public G_MyLOGLevelNow As Integer = 2
    ''' <summary>
    ''' The main window's list is emptied once it holds more lines than this.
    ''' </summary>
    Public G_MaxLine_Listbox As Integer = 500

    ''' <summary>
    ''' Init sets this to the program folder plus the name and ".log".
    ''' </summary>
    Private Loc_LogFile As String = ""
    ''' <summary>
    ''' Kept open after a successful check so that the lock lasts until the process ends.
    ''' </summary>
    Private Loc_RunLock As System.IO.FileStream

    Public Sub Init(ByVal sName As String)
        '************************************************************
        '   目的：プログラム名を記録する。ログファイル名になる
        '************************************************************
        Loc_LogFile = IO.Path.Combine(KSPMyAppDir(), sName + ".log")
    End Sub

    ''' <summary>
    ''' With iLevelNow 1, a level-2 message is dropped. With G_MyLOGLevelNow's value of 2, both
    ''' levels are written.
    ''' </summary>
    Public Sub KSPWrite_Logging(ByVal iLevelNow As Integer, ByVal iLevel As Integer, ByVal sMsg As String)
        '************************************************************
        '   目的：iLevel が iLevelNow 以下のとき、時刻とメッセージをログファイルに追記する
        '************************************************************
        If iLevel > iLevelNow Then Exit Sub
        IO.File.AppendAllText(Loc_LogFile, System.DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss") + " " + sMsg + vbCrLf)
    End Sub

    Public Function KSPCheckDuplicateRun() As Integer
        '************************************************************
        '   目的：同じフォルダのこのプログラムが既に動いていれば -1、なければ 0
        '   A lock on a file kept open is seen by other processes, under Mono too.
        '************************************************************
        If Loc_RunLock IsNot Nothing Then Return 0
        Dim sPath As String = IO.Path.Combine(KSPMyAppDir(), IO.Path.GetFileNameWithoutExtension(System.Reflection.Assembly.GetExecutingAssembly().Location) + ".lock")
        ' FileShare.ReadWrite lets a second copy open the file, so that its failure comes from
        ' Lock and not from the open.
        Dim fs As New IO.FileStream(sPath, IO.FileMode.OpenOrCreate, IO.FileAccess.ReadWrite, IO.FileShare.ReadWrite)
        Try
            ' Locking a single byte is the test: while the first process holds it, a second
            ' process gets IOException here.
            fs.Lock(0, 1)
        Catch ex As IO.IOException
            fs.Close()
            Return -1
        End Try
        Loc_RunLock = fs
        Return 0
    End Function

    Public Function KSPMyAppDir() As String
        Return IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
    End Function

    Public Sub KSPSetCurrentDirToMyAppDir()
        System.IO.Directory.SetCurrentDirectory(KSPMyAppDir())
    End Sub

    Public Sub KSPSleep(ByVal iMSec As Integer)
        System.Threading.Thread.Sleep(iMSec)
    End Sub

    Public Sub KSPCenterForm(ByVal frm As System.Windows.Forms.Form)
        '************************************************************
        '   目的：フォームを画面の作業領域の中央に置く
        '************************************************************
        Dim rArea As System.Drawing.Rectangle = System.Windows.Forms.Screen.FromControl(frm).WorkingArea
        ' Integer division. For example, a working area at Left 0 and 1920 wide, with a form 800
        ' wide, gives Left 560.
        frm.Left = rArea.Left + (rArea.Width - frm.Width) \ 2
        frm.Top = rArea.Top + (rArea.Height - frm.Height) \ 2
    End Sub

    Public Function KSPFileIsExist(ByVal sPath As String) As Integer
        If IO.File.Exists(sPath) Then Return 0
        Return -1
    End Function

    Public Function KSPMakeFullpath_ForCheckInput(ByVal sPath As String) As String
        Return IO.Path.GetFullPath(sPath)
    End Function
End Module
