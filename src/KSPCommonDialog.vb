''' <summary>
''' Shows a file-open dialog preset with a folder, a file name, a default extension and a filter,
''' and returns the chosen full path.
''' </summary>
Module KSPCommonDialog
    Public Function KSPShowOpenDialog(ByVal sInitialDir As String, ByVal sFileName As String, ByVal sDefaultExt As String, ByVal sFilter As String) As String
        '************************************************************
        '   目的：ファイルを開くダイアログを表示する
        '   OUT:選択されたファイルのフルパス。キャンセル時は ""
        '************************************************************
        Using dlg As New System.Windows.Forms.OpenFileDialog()
            dlg.InitialDirectory = sInitialDir
            dlg.FileName = sFileName
            dlg.DefaultExt = sDefaultExt
            dlg.Filter = sFilter
            ' Any result other than OK, such as closing the window, returns the empty string.
            If dlg.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Return ""
            Return dlg.FileName
        End Using
    End Function
End Module
