''' <summary>
''' One test a job, each through ODpattern.exe as a process on the X display, then the colour
''' rule that the pattern rests on. The tests share one window name, so they run one at a time.
''' </summary>
Public Class PatternTests

    <Fact>
    Public Sub StartOpensTheWindowAtSettingloPlaceAndSize()
        Using run As New PatternRun(PatternRun.Condition(64, 255, 192, 0, 0), PatternRun.Location(200, 150))
            AssertPlace(PatternRun.Geometry(PatternRun.Window()), 200, 150)
        End Using
    End Sub

    ''' <summary>
    ''' The client area sits inside the window manager's frame, whose corner is at x, y; both are
    ''' within the size of 400 by 300 that PatternRun.Location gives.
    ''' </summary>
    Private Shared Sub AssertPlace(ByVal place As Rectangle, ByVal x As Integer, ByVal y As Integer)
        Assert.InRange(place.X, x, x + 10)
        Assert.InRange(place.Y, y, y + 40)
        Assert.InRange(place.Width, 380, 400)
        Assert.InRange(place.Height, 260, 300)
    End Sub

    <Fact>
    Public Sub PatternShowsStartAndTargetOnTheNamedChannel()
        Using run As New PatternRun(PatternRun.Condition(40, 255, 200, 0, 2), PatternRun.Location(100, 100))
            Dim place As Rectangle = PatternRun.Geometry(PatternRun.Window())
            Dim seen As New HashSet(Of Color)
            Assert.True(PatternRun.Poll(Function()
                                            seen.Add(PatternRun.Pixel(place))
                                            Return seen.Contains(Color.FromArgb(0, 40, 0)) AndAlso seen.Contains(Color.FromArgb(0, 200, 0))
                                        End Function), "seen: " & String.Join(" ", seen))
        End Using
    End Sub

    <Fact>
    Public Sub ReloadShowsTheRewrittenSetting()
        Using run As New PatternRun(PatternRun.Condition(200, 200, 200, 200, 1), PatternRun.Location(100, 100))
            Dim place As Rectangle = PatternRun.Geometry(PatternRun.Window())
            Assert.True(PatternRun.Poll(Function() PatternRun.Pixel(place) = Color.FromArgb(200, 0, 0)))
            Dim setting As String = Path.Combine(run.Folder, "Setting.ini")
            Dim written As Date = File.GetLastWriteTime(setting)
            File.WriteAllText(setting, PatternRun.Condition(100, 100, 100, 100, 3))
            File.SetLastWriteTime(setting, written.AddSeconds(61))
            Assert.True(PatternRun.Poll(Function() PatternRun.Pixel(place) = Color.FromArgb(0, 0, 100)))
            ' Written ten minutes after that, the time's text differs only in its minutes.
            File.WriteAllText(setting, PatternRun.Condition(100, 100, 100, 100, 2))
            File.SetLastWriteTime(setting, written.AddSeconds(61).AddMinutes(10))
            Assert.True(PatternRun.Poll(Function() PatternRun.Pixel(place) = Color.FromArgb(0, 100, 0)))
        End Using
    End Sub

    <Fact>
    Public Sub RecordSavesTheMovedPlaceAndRestartsThere()
        Using run As New PatternRun(PatternRun.Condition(64, 255, 192, 0, 0), PatternRun.Location(100, 100))
            Dim window As String = PatternRun.Window()
            PatternRun.Tool("xdotool", "windowmove " & window & " 300 250")
            Assert.True(PatternRun.Poll(Function() PatternRun.Geometry(window).X >= 300))
            ' xdotool's name search misses the button's non-ASCII name, which xwininfo prints.
            Dim tree As String = PatternRun.Tool("xwininfo", "-tree -id " & window)
            Dim button As String = Text.RegularExpressions.Regex.Match(tree, "(0x[0-9a-f]+) ""記錄""").Groups(1).Value
            PatternRun.Tool("xdotool", "mousemove --window " & button & " 5 5 click 1")
            Assert.True(PatternRun.Poll(Function() run.Program.HasExited))
            Dim saved As String = File.ReadAllText(Path.Combine(run.Folder, "Settinglo.ini"))
            Assert.Contains("X=300", saved)
            Assert.Contains("Y=250", saved)
            Dim place As Rectangle
            Assert.True(PatternRun.Poll(Function()
                                            place = PatternRun.Geometry(PatternRun.Window())
                                            Return place.X >= 300
                                        End Function))
            AssertPlace(place, 300, 250)
        End Using
    End Sub

    <Fact>
    Public Sub ClosingTheWindowEndsTheProgram()
        Using run As New PatternRun(PatternRun.Condition(64, 255, 192, 0, 0), PatternRun.Location(100, 100))
            PatternRun.Window()
            PatternRun.Tool("wmctrl", "-c Pattern")
            Assert.True(PatternRun.Poll(Function() run.Program.HasExited))
        End Using
    End Sub

    <Fact>
    Public Sub ColorPutsTheLevelOnItsChannelsAndAnyOtherValueLeavesBlack()
        For Each rule As Integer() In {New Integer() {0, 90, 90, 90}, New Integer() {1, 90, 0, 0}, New Integer() {2, 0, 90, 0}, New Integer() {3, 0, 0, 90}, New Integer() {4, 0, 0, 0}}
            Using run As New PatternRun(PatternRun.Condition(90, 90, 90, 90, rule(0)), PatternRun.Location(100, 100))
                Dim place As Rectangle = PatternRun.Geometry(PatternRun.Window())
                Dim expected As Color = Color.FromArgb(rule(1), rule(2), rule(3))
                Assert.True(PatternRun.Poll(Function() PatternRun.Pixel(place) = expected), "Color=" & rule(0))
                ' All four phases have the same level, so no frame of the cycle may show another colour.
                ' Only the form's own background may show, painted on an expose until the next frame
                ' covers it; black is also the window's colour before that first paint, so the frames
                ' must show the colour again afterwards.
                For sample As Integer = 1 To 20
                    Threading.Thread.Sleep(50)
                    Assert.Contains(PatternRun.Pixel(place), {expected, Color.FromArgb(SystemColors.Control.ToArgb())})
                Next
                Assert.True(PatternRun.Poll(Function() PatternRun.Pixel(place) = expected), "Color=" & rule(0))
            End Using
        Next
    End Sub

End Class
