Module ModPROC
    Public Sub DoExplorer(ByVal sFolder As String)
        '************************************************************
        '   
        '   目的：指定されたフォルダをエクスプローラで開く
        '   IN:sFolder   フルパスでフォルダを指定する ex. C:\XXXX\
        '************************************************************
        ' Process.Start with a bare string goes through the shell, so a folder opens in Explorer.
        System.Diagnostics.Process.Start(sFolder)
    End Sub

    Public Sub DoExec(ByVal sName As String)
        '************************************************************
        '   
        '   目的：指定されたプログラムを実行
        '   IN:sName   コマンド デフォルト登録している場合とか
        '              フルパスでプログラムを指定する ex. C:\XXXX\TEST.BAT
        '************************************************************
        ' A missing file raises Win32Exception here.
        System.Diagnostics.Process.Start(sName)
    End Sub
End Module
