''' <summary>Starts the built program under the X display of the run and drives it with xdotool.</summary>
Public Class ProcessTests
    Private Shared Function Run(command As String, arguments As String) As String
        ' Standard output is redirected so that xdotool and pgrep results come back as text.
        Dim info As New ProcessStartInfo(command, arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using p = Process.Start(info)
            ' Output is read to the end before WaitForExit, so a full pipe cannot stall the child.
            Dim output = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return output.Trim()
        End Using
    End Function

    Private Shared Function WaitForWindow(name As String) As String
        ' The window is polled 100 times, 200 ms apart, so the wait lasts about 20 seconds. The
        ' name is a regular expression, and only the first of several matching ids is returned.
        For attempt = 1 To 100
            Dim ids = Run("xdotool", "search --onlyvisible --name """ & name & """")
            If ids <> "" Then Return ids.Split(ControlChars.Lf)(0)
            Threading.Thread.Sleep(200)
        Next
        Throw New TimeoutException("No window named " & name)
    End Function

    ''' <summary>Starts the program and picks a file with two sections in its first dialog.</summary>
    Private Shared Function StartAndLoad() As Process
        Dim path = IO.Path.GetTempFileName()
        File.WriteAllText(path, "[REPEL]" & vbLf & "Name = Repel" & vbLf & "Price = 400" & vbLf & "[POTION]" & vbLf & "Name = Potion")
        ' The assembly path is quoted so that spaces in it do not split the argument.
        Dim program = Process.Start("mono", """" & GetType(Form1).Assembly.Location & """")
        Run("xdotool", "windowfocus " & WaitForWindow("^Select a Text File$") & " type --delay 20 " & path)
        Run("xdotool", "key Return")
        ' The Potion box appears only once loading has finished.
        WaitForWindow("^Potion$")
        Return program
    End Function

    ''' <summary>Opens the File menu and clicks its item at the given row: 0 Open New File, 1 Save, 2 Close.</summary>
    Private Shared Sub ChooseFromFileMenu(row As Integer)
        Dim menu = WaitForWindow("^MenuStrip1$")
        ' The menu is clicked at 15,12, then after one second the item rows are clicked 22 pixels
        ' apart from y 39, so row 2 is clicked at y 83.
        Run("xdotool", $"mousemove --window {menu} 15 12 click 1 sleep 1 mousemove --window {menu} 56 {39 + 22 * row} click 1")
    End Sub

    <Fact>
    Public Sub StartShowsTheLoadedFileAndCloseEndsWithZero()
        Using program = StartAndLoad()
            WaitForWindow("^\[REPEL\]$")
            WaitForWindow("^400$")
            WaitForWindow("^Pokemon PBS Editor [0-9.]+  BETA$")
            ChooseFromFileMenu(2)
            Assert.True(program.WaitForExit(20000))
            Assert.Equal(0, program.ExitCode)
        End Using
    End Sub

    <Fact>
    Public Sub OpenNewFileEndsThisInstanceAndAsksForAFileInANewOne()
        Using program = StartAndLoad()
            ChooseFromFileMenu(0)
            Assert.True(program.WaitForExit(20000))
            Assert.Equal(0, program.ExitCode)
            WaitForWindow("^Select a Text File$")
            ' pgrep -n returns the newest matching process, which is the instance the old one
            ' started, and the test kills it so it does not outlive the test.
            Process.GetProcessById(CInt(Run("pgrep", "-n -f PokemonEditor.exe"))).Kill()
        End Using
    End Sub
End Class
