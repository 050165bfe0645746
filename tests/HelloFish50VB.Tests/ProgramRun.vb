''' <summary>
''' Starts HelloFish50VB as its user does: dotnet with its .dll, the controller stand-in on
''' LD_LIBRARY_PATH, a working folder of its own that holds the port file COM4, and standard input closed.
''' </summary>
NotInheritable Class ProgramRun
    Implements IDisposable

    Private ReadOnly program As Process
    Private ReadOnly outputLines As New List(Of String)
    Private ReadOnly errorLines As New List(Of String)
    ''' <summary>
    ''' Each run gets its own new temporary folder, so COM4 files of different runs never meet;
    ''' Dispose deletes it.
    ''' </summary>
    Private ReadOnly folder As String = Directory.CreateTempSubdirectory().FullName

    Public Sub New(port As String)
        ' With Nothing, no COM4 file is written, which is the case where the program reports
        ' OpenError.
        If port IsNot Nothing Then Me.Port(port)
        Dim root As New DirectoryInfo(AppContext.BaseDirectory)
        ' Walks up from the test output folder until it reaches the folder holding HelloFish.slnx,
        ' whose stubs/bin then goes on LD_LIBRARY_PATH.
        Do Until File.Exists(Path.Combine(root.FullName, "HelloFish.slnx"))
            root = root.Parent
        Loop
        Dim start As New ProcessStartInfo("dotnet", Path.Combine(AppContext.BaseDirectory, "HelloFish50VB.dll")) With {
            .WorkingDirectory = folder,
            .RedirectStandardInput = True,
            .RedirectStandardOutput = True,
            .RedirectStandardError = True}
        start.Environment("LD_LIBRARY_PATH") = Path.Combine(root.FullName, "stubs", "bin")
        program = Process.Start(start)
        ' The handlers are attached before the asynchronous line reads begin, so the first lines
        ' reach the lists too.
        AddHandler program.OutputDataReceived, Sub(s, e) Keep(outputLines, e.Data)
        AddHandler program.ErrorDataReceived, Sub(s, e) Keep(errorLines, e.Data)
        program.BeginOutputReadLine()
        program.BeginErrorReadLine()
        program.StandardInput.Close()
    End Sub

    Private Shared Sub Keep(lines As List(Of String), line As String)
        ' Nothing marks the end of the stream and is not stored.
        If line Is Nothing Then Return
        ' The handlers run on other threads while Output and Errors copy these lists, hence the
        ' lock.
        SyncLock lines
            lines.Add(line)
        End SyncLock
    End Sub

    Public ReadOnly Property Output As String()
        Get
            SyncLock outputLines
                Return outputLines.ToArray()
            End SyncLock
        End Get
    End Property

    Public ReadOnly Property Errors As String()
        Get
            SyncLock errorLines
                Return errorLines.ToArray()
            End SyncLock
        End Get
    End Property

    Public Sub Port(inputs As String)
        File.WriteAllText(Path.Combine(folder, "COM4"), inputs)
    End Sub

    ''' <summary>
    ''' Waits for the prompt, sees that no lamp is switched while I3 reads 0, then presses I3.
    ''' </summary>
    Public Sub PressI3(prompt As String)
        For i = 1 To 200
            ' Polls up to 200 times at 50 ms, about ten seconds, for the prompt.
            If Output.Contains(prompt) Then Exit For
            Thread.Sleep(50)
        Next
        Assert.Contains(prompt, Output)
        ' With I3 still at 0, any lamp line written in this half second would show up in Errors.
        Thread.Sleep(500)
        Assert.Empty(Errors)
        Port("I3=1" & vbLf)
    End Sub

    Public Function [Exit]() As Integer
        Assert.True(program.WaitForExit(30000), "program did not end")
        ' The wait without a timeout also lets the asynchronous reads drain, so Output and Errors
        ' are complete afterwards.
        program.WaitForExit()
        Return program.ExitCode
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not program.HasExited Then program.Kill()
        Directory.Delete(folder, True)
    End Sub
End Class
