Imports System.IO
Imports Xunit

' Runs CloseApp.exe with mono, as a user does, against real xmessage windows on the X display.
Public Class CloseAppTests
    Implements IDisposable

    ''' <summary>
    ''' Holds every xmessage process this test instance starts; RunCloseApp waits for this many
    ''' windows, and Dispose ends them.
    ''' </summary>
    Private ReadOnly windows As New List(Of Process)

    Private Shared Function Start(ByVal file As String, ByVal args As String) As Process
        ' Standard output is redirected so the tests can read what xwininfo and CloseApp print;
        ' redirection needs UseShellExecute set to False.
        Return Process.Start(New ProcessStartInfo(file, args) With {.UseShellExecute = False, .RedirectStandardOutput = True})
    End Function

    Private Function OpenWindow(ByVal title As String) As Process
        ' The title is used both as the window title and as the message text, unquoted, so it must
        ' be a single word.
        Dim window = Start("xmessage", "-title " & title & " " & title)
        windows.Add(window)
        Return window
    End Function

    ' Waits until every window this test opened is on the display, then runs CloseApp, which
    ' must exit 0 without printing an exception.
    Private Sub RunCloseApp(ByVal args As String)
        Dim deadline = Date.Now.AddSeconds(10)
        Do
            Using info = Start("xwininfo", "-root -children")
                ' Counts the xwininfo lines naming the xmessage class; with three windows opened,
                ' the loop ends once three such lines appear.
                If info.StandardOutput.ReadToEnd().Split(ControlChars.Lf).Count(Function(l) l.Contains("(""xmessage""")) = windows.Count Then Exit Do
            End Using
            Assert.True(Date.Now < deadline, "the windows did not appear")
            Threading.Thread.Sleep(100)
        Loop
        ' The path is quoted so a base directory containing spaces stays one argument.
        Using app = Start("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CloseApp.exe") & """ " & args)
            Assert.True(app.WaitForExit(20000), "CloseApp did not exit")
            Assert.Equal(0, app.ExitCode)
            Assert.Equal("", app.StandardOutput.ReadToEnd())
        End Using
    End Sub

    <Fact>
    Public Sub ClosesTheNamedWindowsAndLeavesTheOthers()
        Dim alpha = OpenWindow("Alpha"), beta = OpenWindow("Beta"), gamma = OpenWindow("Gamma")
        ' This passes three arguments, with an empty one in the middle, which must not stop Alpha
        ' and Beta from closing.
        RunCloseApp("Alpha """" Beta")
        Assert.True(alpha.WaitForExit(5000))
        Assert.True(beta.WaitForExit(5000))
        Assert.False(gamma.WaitForExit(1000))
    End Sub

    <Fact>
    Public Sub ClosesOnlyTheFirstOfTwoWindowsWithTheTitle()
        Dim twins = {OpenWindow("Twin"), OpenWindow("Twin")}
        RunCloseApp("Twin")
        ' Exactly one of the two same-titled windows may exit.
        Assert.Equal(1, twins.Count(Function(w) w.WaitForExit(3000)))
    End Sub

    <Fact>
    Public Sub LeavesAWindowWhoseTitleOnlyBeginsWithTheArgument()
        Dim alpha = OpenWindow("Alpha")
        RunCloseApp("Alph")
        Assert.False(alpha.WaitForExit(2000))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each window In windows
            ' Only processes still running are killed; each is then waited on and disposed.
            If Not window.HasExited Then window.Kill()
            window.WaitForExit()
            window.Dispose()
        Next
    End Sub
End Class
