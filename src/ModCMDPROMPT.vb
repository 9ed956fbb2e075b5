''' <summary>
''' Starts the command interpreter named by the ComSpec environment variable. DoCMDPrompt opens it
''' in a visible window of its own and returns without waiting. DoCMDPrompt_Sample runs a wide
''' listing of C:\ with no window, collects its output and writes it to the console.
''' </summary>
Module ModCMDPROMPT
    Public Sub DoCMDPrompt()
        Dim p As New System.Diagnostics.Process()

        p.StartInfo.FileName = System.Environment.GetEnvironmentVariable("ComSpec")

        p.StartInfo.UseShellExecute = False
        p.StartInfo.RedirectStandardOutput = False
        p.StartInfo.RedirectStandardInput = False
        p.StartInfo.CreateNoWindow = False
        '  cmd.exeのコマンドや実行したいプログラムを指定する
        p.StartInfo.Arguments = ""

        p.Start()
    End Sub
    Public Sub DoCMDPrompt_Sample()
        Dim p As New System.Diagnostics.Process()

        p.StartInfo.FileName = System.Environment.GetEnvironmentVariable("ComSpec")

        p.StartInfo.UseShellExecute = False
        p.StartInfo.RedirectStandardOutput = True
        p.StartInfo.RedirectStandardInput = False
        p.StartInfo.CreateNoWindow = True
        '  cmd.exeのコマンドや実行したいプログラムを指定する
        p.StartInfo.Arguments = "/c dir c:\ /w"

        p.Start()

        ' All output is read before WaitForExit, so a full output pipe cannot stall the child
        ' while this waits.
        Dim results As String = p.StandardOutput.ReadToEnd()

        p.WaitForExit()
        p.Close()

        System.Console.WriteLine(results)
    End Sub
End Module
