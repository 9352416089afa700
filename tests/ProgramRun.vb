' Starts the built program under Mono as the README's start command does: from a working folder
' where E: leads to the stand-in iPod, with the browser stand-in on PATH. Its windows and
' controls are X windows named by their text, and xdotool presses them.
Friend Class ProgramRun
    Implements IDisposable

    Private ReadOnly Program As Process
    Private ReadOnly Printed As New Text.StringBuilder

    Public Sub New()
        Dim start As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "iPodMusicTransfer.exe") & """")
        start.UseShellExecute = False
        start.RedirectStandardOutput = True
        start.WorkingDirectory = NewWorkFolder(StandIniPod)
        start.EnvironmentVariables("PATH") = Path.Combine(RepositoryRoot, "stubs", "browser") & ":" & start.EnvironmentVariables("PATH")
        start.EnvironmentVariables("MONO_IOMAP") = "all"
        Program = Process.Start(start)
        AddHandler Program.OutputDataReceived, Sub(sender, e)
                                                   SyncLock Printed
                                                       Printed.AppendLine(e.Data)
                                                   End SyncLock
                                               End Sub
        Program.BeginOutputReadLine()
    End Sub

    ''' <summary>
    ''' The X window shown under exactly this name: waits up to 30 s for it, or with wait False
    ''' returns "" at once when there is none.
    ''' </summary>
    Public Function FindWindow(ByVal name As String, Optional ByVal wait As Boolean = True) As String
        Return Xdotool("search " & If(wait, "--sync ", "") & "--name ""^" & name & "$""")
    End Function

    ''' <summary>
    ''' Clicks the control shown under exactly this name once it is on screen.
    ''' </summary>
    Public Sub Click(ByVal name As String)
        Xdotool("mousemove --window " & Xdotool("search --sync --onlyvisible --name ""^" & name & "$""") & " 10 8 click 1")
    End Sub

    Private Shared Function Xdotool(ByVal arguments As String) As String
        Dim run As New ProcessStartInfo("xdotool", arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using tool As Process = Process.Start(run)
            Dim output As Threading.Tasks.Task(Of String) = tool.StandardOutput.ReadToEndAsync()
            If Not tool.WaitForExit(30000) Then tool.Kill()
            Return output.Result.Split(ControlChars.Lf)(0)
        End Using
    End Function

    ''' <summary>
    ''' Waits up to 10 s for the program, or what it starts, to print line.
    ''' </summary>
    Public Function Prints(ByVal line As String) As Boolean
        For attempt As Integer = 1 To 100
            SyncLock Printed
                If Printed.ToString().Contains(line & Environment.NewLine) Then Return True
            End SyncLock
            Threading.Thread.Sleep(100)
        Next
        Return False
    End Function

    Public ReadOnly Property Running() As Boolean
        Get
            Return Not Program.HasExited
        End Get
    End Property

    Public Function Ends() As Boolean
        Return Program.WaitForExit(10000)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Program.HasExited Then Program.Kill()
        Program.Dispose()
    End Sub
End Class
