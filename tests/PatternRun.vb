''' <summary>
''' Runs ODpattern.exe as built, started the README's way, in a folder of its own with the ini
''' files that a test gives, and reads its window off the X display.
''' </summary>
Public Class PatternRun
    Implements IDisposable

    Public ReadOnly Folder As String
    Public ReadOnly Program As Process

    Public Sub New(ByVal setting As String, ByVal settinglo As String)
        Folder = Path.Combine(Path.GetTempPath(), "odpattern-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Folder)
        For Each name As String In {"ODpattern.exe", "Stubs.dll"}
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, name), Path.Combine(Folder, name))
        Next
        File.WriteAllText(Path.Combine(Folder, "Setting.ini"), setting)
        File.WriteAllText(Path.Combine(Folder, "Settinglo.ini"), settinglo)
        Dim start As New ProcessStartInfo("mono", """" & Path.Combine(Folder, "ODpattern.exe") & """") With {.UseShellExecute = False}
        start.EnvironmentVariables("MONO_IOMAP") = "all"
        Program = Process.Start(start)
    End Sub

    Public Shared Function Condition(ByVal start As Integer, ByVal od As Integer, ByVal target As Integer, ByVal odl As Integer, ByVal color As Integer) As String
        Return String.Format("[Condition]{0}Start={1}{0}OD={2}{0}Target={3}{0}ODL={4}{0}Color={5}{0}Time=100{0}", vbLf, start, od, target, odl, color)
    End Function

    Public Shared Function Location(ByVal x As Integer, ByVal y As Integer) As String
        Return String.Format("[Condition]{0}X={1}{0}Y={2}{0}Xsize=400{0}Ysize=300{0}Judge=0{0}", vbLf, x, y)
    End Function

    ''' <summary>Polls until the check holds, for 30 seconds at the most.</summary>
    Public Shared Function Poll(ByVal check As Func(Of Boolean)) As Boolean
        Dim deadline As Date = Date.Now.AddSeconds(30)
        Do
            If check() Then Return True
            Threading.Thread.Sleep(50)
        Loop While Date.Now < deadline
        Return False
    End Function

    Public Shared Function Tool(ByVal name As String, ByVal arguments As String) As String
        Dim start As New ProcessStartInfo(name, arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True, .StandardOutputEncoding = Text.Encoding.UTF8}
        Using running As Process = Process.Start(start)
            Dim output As String = running.StandardOutput.ReadToEnd()
            running.WaitForExit()
            Return output
        End Using
    End Function

    ''' <summary>The X window of the "Pattern" form, once there is exactly one.</summary>
    Public Shared Function Window() As String
        Dim found As String() = {}
        Assert.True(Poll(Function()
                             found = Tool("xdotool", "search --onlyvisible --name ^Pattern$").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
                             Return found.Length = 1
                         End Function), "no Pattern window")
        Return found(0)
    End Function

    ''' <summary>The window's client area on the screen, as xwininfo reports it.</summary>
    Public Shared Function Geometry(ByVal id As String) As Rectangle
        Dim info As String = Tool("xwininfo", "-id " & id)
        Dim value As Func(Of String, Integer) = Function(label) CInt(Text.RegularExpressions.Regex.Match(info, label & ":\s*(-?\d+)").Groups(1).Value)
        Return New Rectangle(value("Absolute upper-left X"), value("Absolute upper-left Y"), value("Width"), value("Height"))
    End Function

    ''' <summary>The screen's colour inside the window, left of its boxes.</summary>
    Public Shared Function Pixel(ByVal place As Rectangle) As Color
        Using shot As New Bitmap(1, 1)
            Using g As Graphics = Graphics.FromImage(shot)
                g.CopyFromScreen(place.X + 40, place.Y + 40, 0, 0, New Size(1, 1))
            End Using
            Dim c As Color = shot.GetPixel(0, 0)
            Return Color.FromArgb(c.R, c.G, c.B)
        End Using
    End Function

    ''' <summary>Ends this run's programs, the restarted one too, and waits for their window to go.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Tool("pkill", "-f " & Folder)
        Poll(Function() Tool("xdotool", "search --onlyvisible --name ^Pattern$") = "")
        Directory.Delete(Folder, True)
    End Sub

End Class
