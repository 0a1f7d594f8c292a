' Shows a full-window sequence of flat colours with Direct3D, driven by two INI files in the
' program's folder. Setting.ini supplies four levels, a channel selector and a duration, and
' Settinglo.ini supplies the window's position and size. Load places the window and creates the
' device, then Shown builds a vertex buffer and runs an endless loop. Each pass draws the start
' level for a number of frames, one frame of the OD level, the target level for the same number of
' frames and one frame of the ODL level. The loop reloads when Setting.ini's write time changes,
' and saving the window geometry launches ODpattern.exe again.
Imports System.Drawing
Imports System.Windows
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Interaction
Imports System.IO



Public Class form1

    ''' <summary>
    ''' Reads one INI value through the Win32 GetPrivateProfileString call into a buffer of 256
    ''' spaces and keeps only the text before the first null character, so longer values are cut
    ''' short. A missing key yields the empty default, which the callers using CInt cannot convert.
    ''' </summary>
    Public Function CTGetProfileString(ByVal sConfigFileName As String, ByVal sSection As String, ByVal sKey As String) As String
        Dim sReturnString As String
        Dim sDefaultString As String
        sReturnString = Space(256)
        sDefaultString = ""

        GetPrivateProfileString(sSection, sKey, sDefaultString, sReturnString, 256, sConfigFileName)
        CTGetProfileString = Mid(sReturnString, 1, InStr(sReturnString, Chr(0)) - 1)

    End Function

    ''' <summary>
    ''' WritePrivateProfileString creates the file, section or key if it does not exist yet.
    ''' </summary>
    Public Sub CTSaveProfileString(ByVal sConfigFileName As String, ByVal sSection As String, ByVal sKey As String, ByVal sValue As String)
        WritePrivateProfileString(sSection, sKey, sValue, sConfigFileName)
    End Sub

    ''' <summary>
    ''' Shared by every reader and writer below, each of which sets it to its own file before use.
    ''' </summary>
    Dim sInputInifile As String
    Dim device As Device
    Dim buffer As VertexBuffer
    Dim testout As Boolean
    Dim judge As Integer
    ''' <summary>
    ''' Channel selector from Setting.ini: 0 puts each level on all three channels, and 1, 2 and 3
    ''' put it on red, green or blue alone.
    ''' </summary>
    Dim Colorjudge As Integer
    Dim writetime As String
    Dim Xlo As Integer
    Dim Ylo As Integer
    Dim Xsi As Integer
    Dim Ysi As Integer
    ''' <summary>
    ''' The red, green and blue parts of each level are set in form_load according to Colorjudge,
    ''' and Color.FromArgb throws unless each is between 0 and 255.
    ''' </summary>
    Dim Start1 As Integer
    Dim Start2 As Integer
    Dim Start3 As Integer
    Dim OD1 As Integer
    Dim OD2 As Integer
    Dim OD3 As Integer
    Dim ODL1 As Integer
    Dim ODL2 As Integer
    Dim ODL3 As Integer
    Dim Target1 As Integer
    Dim Target2 As Integer
    Dim Target3 As Integer
    ''' <summary>
    ''' Length in milliseconds of the start and target phases, turned into a frame count in
    ''' form_load.
    ''' </summary>
    Dim Time As Integer
    ''' <summary>
    ''' The INI files and the launched executable are all resolved against the running assembly's
    ''' folder, not the working directory.
    ''' </summary>
    Public sPath = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)
    ''' <summary>
    ''' The four levels go into the text boxes, and form_load reads them back from there with CInt,
    ''' so a non-numeric value throws there.
    ''' </summary>
    Private Sub getparameter()

        sInputInifile = sPath & "\" & "Setting.ini"

        txtS.Text = CTGetProfileString(sInputInifile, "Condition", "Start")
        txtO.Text = CTGetProfileString(sInputInifile, "Condition", "OD")
        txtT.Text = CTGetProfileString(sInputInifile, "Condition", "Target")
        txtOL.Text = CTGetProfileString(sInputInifile, "Condition", "ODL")
        Colorjudge = CInt(CTGetProfileString(sInputInifile, "Condition", "Color"))
        Time = CInt(CTGetProfileString(sInputInifile, "Condition", "Time"))

    End Sub
    ''' <summary>
    ''' Must run before the device is created: directx_Load sizes the form from these values, and
    ''' initilizdx sizes the back buffer from the form.
    ''' </summary>
    Private Sub getlocation()
        sInputInifile = sPath & "\" & "Settinglo.ini"

        Xlo = CInt(CTGetProfileString(sInputInifile, "Condition", "X"))
        Ylo = CInt(CTGetProfileString(sInputInifile, "Condition", "Y"))
        Xsi = CInt(CTGetProfileString(sInputInifile, "Condition", "Xsize"))
        Ysi = CInt(CTGetProfileString(sInputInifile, "Condition", "Ysize"))
        judge = CInt(CTGetProfileString(sInputInifile, "Condition", "Judge"))



    End Sub

    ''' <summary>
    ''' Writes the geometry that getlocation reads at the next start and leaves Judge unchanged.
    ''' </summary>
    Private Sub savelocation(ByVal xlocation As Integer, ByVal ylocation As Integer, ByVal xsize As Integer, ByVal ysize As Integer)
        sInputInifile = sPath & "\" & "Settinglo.ini"

        CTSaveProfileString(sInputInifile, "Condition", "X", CStr(xlocation))
        CTSaveProfileString(sInputInifile, "Condition", "Y", CStr(ylocation))
        CTSaveProfileString(sInputInifile, "Condition", "Xsize", CStr(xsize))
        CTSaveProfileString(sInputInifile, "Condition", "Ysize", CStr(ysize))
    End Sub
    Private Sub savejudge(ByVal judge As Integer)

        sInputInifile = sPath & "\" & "Settinglo.ini"
        CTSaveProfileString(sInputInifile, "Condition", "Judge", CStr(judge))
    End Sub
    ''' <summary>
    ''' The result goes to writetime, which form_load compares with the value it took when
    ''' parameters were last loaded.
    ''' </summary>
    Private Sub filetime()
        sInputInifile = sPath & "\" & "Setting.ini"
        ' The whole text of the write time, date and time to the second, is compared.
        writetime = CStr(File.GetLastWriteTime(sInputInifile))

    End Sub

    ''' <summary>
    ''' Load comes before Shown, so the window is placed and the device exists before form_load
    ''' builds a buffer on it.
    ''' </summary>
    Private Sub directx_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        getlocation()
        Me.Height = Ysi
        Me.Width = Xsi
        Me.Location = New Point(Xlo, Ylo)
        Me.Size = New Size(Xsi, Ysi)
        initilizdx()
    End Sub
    ''' <summary>
    ''' Handles Shown and never returns; the window stays responsive only through the DoEvents call
    ''' in the loop.
    ''' </summary>
    Private Sub form_load() Handles MyBase.Shown

        Dim pxldisplayMode As Microsoft.DirectX.Direct3D.DisplayMode = Manager.Adapters.Default.CurrentDisplayMode
        ' Six vertices make two triangles. The Managed pool lets SetData refill the buffer for
        ' every phase.
        buffer = New VertexBuffer(GetType(CustomVertex.TransformedColored), 6, device, Usage.None, CustomVertex.TransformedColored.Format, Pool.Managed)

        Dim loadedwritetime As String
        filetime()
        loadedwritetime = writetime
        getparameter()
        Dim Repeatnum As Integer
        ' The refresh period in milliseconds is 1000 divided by the rate, so Time 100 at 60 Hz
        ' gives 100 / 16.67 = 6 frames. Time 50 at 144 Hz gives 50 / 6.94 = 7.2, rounded on
        ' assignment to 7.
        Repeatnum = Time / (1000 / pxldisplayMode.RefreshRate)
        Dim startcolor As Integer
        Dim ODcolor As Integer
        Dim Targetcolor As Integer
        Dim ODLcolor As Integer
        startcolor = CInt(txtS.Text)
        ODcolor = CInt(txtO.Text)
        Targetcolor = CInt(txtT.Text)
        ODLcolor = CInt(txtOL.Text)

        ' Any other selector value leaves all twelve channel fields as they were, which is zero on
        ' the first pass.
        If Colorjudge = 0 Then
            Start1 = startcolor
            Start2 = startcolor
            Start3 = startcolor
            OD1 = ODcolor
            OD2 = ODcolor
            OD3 = ODcolor
            Target1 = Targetcolor
            Target2 = Targetcolor
            Target3 = Targetcolor
            ODL1 = ODLcolor
            ODL2 = ODLcolor
            ODL3 = ODLcolor
        ElseIf Colorjudge = 1 Then
            Start1 = startcolor
            Start2 = 0
            Start3 = 0
            OD1 = ODcolor
            OD2 = 0
            OD3 = 0
            Target1 = Targetcolor
            Target2 = 0
            Target3 = 0
            ODL1 = ODLcolor
            ODL2 = 0
            ODL3 = 0
        ElseIf Colorjudge = 2 Then
            Start1 = 0
            Start2 = startcolor
            Start3 = 0
            OD1 = 0
            OD2 = ODcolor
            OD3 = 0
            Target1 = 0
            Target2 = Targetcolor
            Target3 = 0
            ODL1 = 0
            ODL2 = ODLcolor
            ODL3 = 0
        ElseIf Colorjudge = 3 Then
            Start1 = 0
            Start2 = 0
            Start3 = startcolor
            OD1 = 0
            OD2 = 0
            OD3 = ODcolor
            Target1 = 0
            Target2 = 0
            Target3 = Targetcolor
            ODL1 = 0
            ODL2 = 0
            ODL3 = ODLcolor
        End If


            ' The OD and ODL levels appear only for the single frame right after each transition.
            While True
            Application.DoEvents()

            filetime()

            ' The pause gives the writer time to finish the file. The nested form_load then builds
            ' a new buffer and runs its own endless loop, so this loop does not resume.
            If writetime <> loadedwritetime Then
                System.Threading.Thread.Sleep(100)
                getparameter()
                form_load()
            End If

            ' Each builder overwrites the one shared buffer, so draw_me always shows whichever
            ' colour was built last.
            creat_vertxbuffer()
            Dim reic As Integer
            While reic < Repeatnum

                'Start Repeat
                draw_me()
                'End Repeat
                reic += 1
            End While
            creat_vertxbufferO()

            draw_me()

            creat_vertxbufferT()

            Dim ODreic As Integer
            While ODreic < Repeatnum

                'Start Repeat
                draw_me()
                'End Repeat
                ODreic += 1
            End While

            creat_vertxbufferOL()

            draw_me()
            ' Runs a full collection and waits for finalizers once per cycle, between the ODL
            ' frame and the next start phase.
            GC.Collect()
            GC.WaitForPendingFinalizers()

            ' Locals declared without an initializer inside a Visual Basic loop keep their values
            ' between passes, so without this reset later passes would skip both repeat loops.
            reic = 0
            ODreic = 0
        End While


        '各種設定をinitilize
    End Sub
    ''' <summary>
    ''' The back buffer uses the current desktop format and the window's size, so the size must
    ''' already be set when this runs.
    ''' </summary>
    Public Sub initilizdx()
        Dim pp As New PresentParameters()
        pp.BackBufferCount = 1
        pp.BackBufferFormat = Direct3D.Manager.Adapters(0).CurrentDisplayMode.Format
        pp.BackBufferHeight = Me.Height
        pp.BackBufferWidth = Me.Width
        pp.Windowed = True
        pp.SwapEffect = SwapEffect.Discard
        device = New Device(
            0,
            Direct3D.DeviceType.Hardware,
            Me.Handle,
            Direct3D.CreateFlags.SoftwareVertexProcessing,
            pp)

        ' With culling off, both triangles are drawn whatever their winding order.
        device.RenderState.CullMode = Cull.None
    End Sub
    '背景作成（）
    Public Sub creat_vertxbuffer()
        ' Pre-transformed vertices are given in pixels with rhw 1. The triangles (0,0),(W,0),(0,H)
        ' and (W,H),(W,0),(0,H) together cover the whole W by H back buffer in one colour.
        Dim grapharia() As CustomVertex.TransformedColored = New  _
        CustomVertex.TransformedColored(5) {}

        grapharia(0) = New CustomVertex.TransformedColored( _
       0.0F, 0.0F, 0.0F, 1.0F, Color.FromArgb(Start1, Start2, Start3).ToArgb)
        grapharia(1) = New CustomVertex.TransformedColored( _
        Me.Width, 0.0F, 0.0F, 1.0F, Color.FromArgb(Start1, Start2, Start3).ToArgb)
        grapharia(2) = New CustomVertex.TransformedColored( _
        0.0F, Me.Height, 0.0F, 1.0F, Color.FromArgb(Start1, Start2, Start3).ToArgb)

        grapharia(3) = New CustomVertex.TransformedColored( _
       Me.Width, Me.Height, 0.0F, 1.0F, Color.FromArgb(Start1, Start2, Start3).ToArgb)
        grapharia(4) = New CustomVertex.TransformedColored( _
    Me.Width, 0.0F, 0.0F, 1.0F, Color.FromArgb(Start1, Start2, Start3).ToArgb)
        grapharia(5) = New CustomVertex.TransformedColored( _
        0.0F, Me.Height, 0.0F, 1.0F, Color.FromArgb(Start1, Start2, Start3).ToArgb)
        buffer.SetData(grapharia, 0, LockFlags.None)

    End Sub

    ''' <summary>
    ''' Same two triangles as creat_vertxbuffer, coloured with the OD level.
    ''' </summary>
    Public Sub creat_vertxbufferO()
        Dim grapharia() As CustomVertex.TransformedColored = New _
    CustomVertex.TransformedColored(5) {}

        grapharia(0) = New CustomVertex.TransformedColored( _
       0.0F, 0.0F, 0.0F, 1.0F, Color.FromArgb(OD1, OD2, OD3).ToArgb)
        grapharia(1) = New CustomVertex.TransformedColored( _
        Me.Width, 0.0F, 0.0F, 1.0F, Color.FromArgb(OD1, OD2, OD3).ToArgb)
        grapharia(2) = New CustomVertex.TransformedColored( _
        0.0F, Me.Height, 0.0F, 1.0F, Color.FromArgb(OD1, OD2, OD3).ToArgb)

        grapharia(3) = New CustomVertex.TransformedColored( _
       Me.Width, Me.Height, 0.0F, 1.0F, Color.FromArgb(OD1, OD2, OD3).ToArgb)
        grapharia(4) = New CustomVertex.TransformedColored( _
    Me.Width, 0.0F, 0.0F, 1.0F, Color.FromArgb(OD1, OD2, OD3).ToArgb)
        grapharia(5) = New CustomVertex.TransformedColored( _
        0.0F, Me.Height, 0.0F, 1.0F, Color.FromArgb(OD1, OD2, OD3).ToArgb)
        buffer.SetData(grapharia, 0, LockFlags.None)

    End Sub
    ''' <summary>
    ''' Same two triangles, coloured with the target level.
    ''' </summary>
    Public Sub creat_vertxbufferT()
    Dim grapharia() As CustomVertex.TransformedColored = New _
    CustomVertex.TransformedColored(5) {}

        grapharia(0) = New CustomVertex.TransformedColored( _
       0.0F, 0.0F, 0.0F, 1.0F, Color.FromArgb(Target1, Target2, Target3).ToArgb)
        grapharia(1) = New CustomVertex.TransformedColored( _
        Me.Width, 0.0F, 0.0F, 1.0F, Color.FromArgb(Target1, Target2, Target3).ToArgb)
        grapharia(2) = New CustomVertex.TransformedColored( _
        0.0F, Me.Height, 0.0F, 1.0F, Color.FromArgb(Target1, Target2, Target3).ToArgb)

        grapharia(3) = New CustomVertex.TransformedColored( _
       Me.Width, Me.Height, 0.0F, 1.0F, Color.FromArgb(Target1, Target2, Target3).ToArgb)
        grapharia(4) = New CustomVertex.TransformedColored( _
    Me.Width, 0.0F, 0.0F, 1.0F, Color.FromArgb(Target1, Target2, Target3).ToArgb)
        grapharia(5) = New CustomVertex.TransformedColored( _
        0.0F, Me.Height, 0.0F, 1.0F, Color.FromArgb(Target1, Target2, Target3).ToArgb)
        buffer.SetData(grapharia, 0, LockFlags.None)
    End Sub
    ''' <summary>
    ''' Same two triangles, coloured with the ODL level.
    ''' </summary>
    Public Sub creat_vertxbufferOL()
    Dim grapharia() As CustomVertex.TransformedColored = New _
    CustomVertex.TransformedColored(5) {}

        grapharia(0) = New CustomVertex.TransformedColored( _
       0.0F, 0.0F, 0.0F, 1.0F, Color.FromArgb(ODL1, ODL2, ODL3).ToArgb)
        grapharia(1) = New CustomVertex.TransformedColored( _
        Me.Width, 0.0F, 0.0F, 1.0F, Color.FromArgb(ODL1, ODL2, ODL3).ToArgb)
        grapharia(2) = New CustomVertex.TransformedColored( _
        0.0F, Me.Height, 0.0F, 1.0F, Color.FromArgb(ODL1, ODL2, ODL3).ToArgb)

        grapharia(3) = New CustomVertex.TransformedColored( _
       Me.Width, Me.Height, 0.0F, 1.0F, Color.FromArgb(ODL1, ODL2, ODL3).ToArgb)
        grapharia(4) = New CustomVertex.TransformedColored( _
    Me.Width, 0.0F, 0.0F, 1.0F, Color.FromArgb(ODL1, ODL2, ODL3).ToArgb)
        grapharia(5) = New CustomVertex.TransformedColored( _
        0.0F, Me.Height, 0.0F, 1.0F, Color.FromArgb(ODL1, ODL2, ODL3).ToArgb)
        buffer.SetData(grapharia, 0, LockFlags.None)
    End Sub
    ''' <summary>
    ''' Clears to white, then covers the whole target with the buffer's two triangles and presents
    ''' one frame. The phase loops count frames by counting calls to this method.
    ''' </summary>
    Public Sub draw_me()


        device.Clear(ClearFlags.Target, Color.White, 0.0F, 0)
        device.BeginScene()

        device.VertexFormat = CustomVertex.TransformedColored.Format

        device.SetStreamSource(0, buffer, 0)
        device.DrawPrimitives(PrimitiveType.TriangleList, 0, 2)
        device.EndScene()
        device.Present()
    End Sub

    Private Sub Eve_Handle()
        form_load()
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs)
        Environment.Exit(Environment.ExitCode)
        Application.Exit()

    End Sub

    ''' <summary>
    ''' The new size only reaches the back buffer when the device is created at load, so the
    ''' geometry is saved and the program is started again.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        ' 座標を取得
        Dim xlocation As Integer = Me.Location.X
        Dim ylocation As Integer = Me.Location.Y
        ' サイズを取得
        Dim xsize As Integer = Me.Size.Width
        Dim ysize As Integer = Me.Size.Height

        savelocation(xlocation, ylocation, xsize, ysize)
        Restart()
    End Sub

    Private Sub Restart()

        ' Starts ODpattern.exe from the program folder with focus, then ends this process at once,
        ' which also stops the drawing loop.
        Shell(Path.Combine(sPath, "ODpattern.exe"), AppWinStyle.NormalFocus)
        Environment.Exit(Environment.ExitCode)
    End Sub


    Private Sub exitpattern()
        '強制的にEnd処理を終了させる
        Environment.Exit(Environment.ExitCode)
        Application.Exit()
    End Sub
    '終了の処理（終了時にプログラムを終了させる)
    Private Sub form1_Closed(sender As Object, e As EventArgs) Handles MyBase.Closed
        '強制的にEnd処理を終了せる
        Environment.Exit(Environment.ExitCode)
        Application.Exit()
    End Sub

End Class
