Imports System
Imports System.CodeDom
Imports System.Diagnostics
Module mConsole

    Public Function RunExeAndWait(sProgFull As String, sArg As String,
                sWorkDir As String, bGetStdOut As Boolean, bGetStdErr As Boolean,
                Optional ByRef sOut As String = "", Optional ByRef sErr As String = "") As Boolean
        Using Prog As New Process
            Prog.StartInfo.FileName = sProgFull
            Prog.StartInfo.Arguments = sArg
            Prog.StartInfo.WorkingDirectory = sWorkDir
            ' Redirecting standard output or error requires UseShellExecute to be False.
            Prog.StartInfo.UseShellExecute = False
            Prog.StartInfo.RedirectStandardOutput = bGetStdOut
            Prog.StartInfo.RedirectStandardError = bGetStdErr
            Prog.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            Prog.StartInfo.CreateNoWindow = True
            Prog.Start()
            ' Read the redirected output before WaitForExit, so the child cannot block on a full pipe
            ' while we wait for it. Standard error is read in the background while standard output
            ' is read, so neither pipe can fill while the other is waited on.
            Dim ErrRead As Threading.Tasks.Task(Of String) = Nothing
            If bGetStdErr = True Then
                ErrRead = Prog.StandardError.ReadToEndAsync
            End If
            If bGetStdOut = True Then
                sOut = Prog.StandardOutput.ReadToEnd
            End If
            If bGetStdErr = True Then
                sErr = ErrRead.Result
            End If
            Prog.WaitForExit()
        End Using
        ' Always True; a failed Start throws to the caller instead of returning False.
        RunExeAndWait = True
    End Function
End Module
