Imports Microsoft.Win32

Public Class ZoomTests
    Implements IDisposable

    ''' <summary>
    ''' Every test instance has its own home, so each one starts without a Zoom.ini.
    ''' </summary>
    Private ReadOnly Home As String = NewHome()
    Private ReadOnly Ini As String = IO.Path.Combine(Home, "Zoom.ini")

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Setting the My.Forms property to Nothing disposes the default instance, so the next
        ' ShowZoom builds a new window.
        Global.Zoom.My.MyProject.Forms.frmZoom = Nothing
        Pump(100)
    End Sub

    ''' <summary>
    ''' Tag is cleared before each call, then the timer handler runs once and the label text it
    ''' leaves is returned.
    ''' </summary>
    Private Function Tick(f As frmZoom) As String
        f.picZoom.Tag = ""
        Run(f, "tmrZoom_Tick", f, EventArgs.Empty)
        Return f.lblZoom.Text
    End Function

    <Fact>
    Public Sub StartWritesTheDefaultSettingsAndKeepsThem()
        Dim f As frmZoom = ShowZoom(Home)
        Assert.Equal("Zoom v1.0.0 by Jane Example", f.Text)
        Dim defaults As String() = IO.File.ReadAllLines(Ini)
        ' The first start writes a header line and then the defaults, with keys in alphabetical
        ' order.
        Assert.Equal({"[Zoom v1.0.0 by Jane Example]", "AlwaysOnTop=True", "Cross=1", "FormHeight=404", "FormWidth=488", "FormX=149", "FormY=149", "WindowState=Normal", "ZoomRatio=12"}, defaults)
        f.Close()
        Dim written As New Date(2020, 1, 1)
        ' The last-write time is set back to a fixed past date. If the second start rewrote the
        ' file, even with the same content, the next assertion would fail.
        IO.File.SetLastWriteTime(Ini, written)

        ShowZoom(Home)
        Assert.Equal(written, IO.File.GetLastWriteTime(Ini))
        Assert.Equal(defaults, IO.File.ReadAllLines(Ini))
    End Sub

    <Fact>
    Public Sub MagnifyShowsAreaPointerAndColourShortenedToFit()
        Dim f As frmZoom = ShowZoom(Home)
        ' The borderless 200×200 patch spans (700,500) to (900,700). The pointer at (800,600) is
        ' at its centre, so the sampled pixel is 12-34-56, which is #0C2238 in hex: 0C, 22, 38.
        Using patch As New Form With {.BackColor = Color.FromArgb(12, 34, 56), .FormBorderStyle = FormBorderStyle.None, .StartPosition = FormStartPosition.Manual, .Bounds = New Rectangle(700, 500, 200, 200), .ShowInTaskbar = False}
            patch.Show()
            Cursor.Position = New Point(800, 600)
            Pump(300)
            Assert.Equal("Viewing Area: 40×25 pixels" & vbCrLf & "Pointer Coordinates: (800;600)" & vbCrLf & "Colour (RGB): 12-34-56  #0C2238", Tick(f))
            Assert.Equal(f.picZoom.ClientSize, f.picZoom.Image.Size)
            Dim replaced As Image = f.picZoom.Image
            ' At the minimum width the area drops from 40 to 14 pixels wide, and the labels shrink
            ' to bare values, keeping only the hex colour.
            f.Width = f.MinimumSize.Width
            Pump(200)
            Assert.Equal("14×25" & vbCrLf & "(800;600)" & vbCrLf & "#0C2238", Tick(f))
            ' A redraw releases the bitmap it replaces.
            Assert.Throws(Of ArgumentException)(Function() replaced.Width)
        End Using
    End Sub

    <Fact>
    Public Sub MagnifyShowsScaledAndPhysicalPointerUnderWindowsScaling()
        Const ThemeManager As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\ThemeManager"
        ' A DPI of 144 over a PPI of 96 gives a scale of 1.5. The ratio becomes 12×1.5=18, and the
        ' pointer at (800,600) maps to physical (1200,900).
        Registry.SetValue("HKEY_CURRENT_USER\" & ThemeManager, "LastLoadedDPI", "144")
        Registry.SetValue("HKEY_CURRENT_USER\" & ThemeManager, "LastLoadedPPI", "96")
        Try
            Dim f As frmZoom = ShowZoom(Home)
            Cursor.Position = New Point(800, 600)
            Pump(100)
            Assert.Equal("18", f.cboRatio.Text)
            Dim lines As String() = Tick(f).Split({vbCrLf}, StringSplitOptions.None)
            Assert.Equal({"Viewing Area: 40×25 pixels", "Pointer Scaled Coordinates: (800;600)", "Pointer Physical Coordinates: (1200;900)"}, lines.Take(3))
        Finally
            ' The ThemeManager key is removed even when an assertion fails.
            Registry.CurrentUser.DeleteSubKeyTree(ThemeManager)
        End Try
    End Sub

    <Fact>
    Public Sub RatioKeysKeepDigitsBackspaceAndOnePoint()
        Dim f As frmZoom = ShowZoom(Home)
        f.cboRatio.Text = "1"
        ' With the text "1", a letter is suppressed to ChrW(0). A digit and backspace pass through
        ' unchanged, and a comma becomes a point.
        For Each c In {("a"c, ChrW(0)), ("7"c, "7"c), (ChrW(8), ChrW(8)), (","c, "."c)}
            Dim e As New KeyPressEventArgs(c.Item1)
            Run(f, "cboRatio_KeyPress", f.cboRatio, e)
            Assert.Equal(c.Item2, e.KeyChar)
        Next
        f.cboRatio.Text = "1.5"
        Dim point As New KeyPressEventArgs(","c)
        ' The text already holds a point, so a second separator is suppressed.
        Run(f, "cboRatio_KeyPress", f.cboRatio, point)
        Assert.Equal(ChrW(0), point.KeyChar)
    End Sub

    <Fact>
    Public Sub RatioLeaveClampsPaintsRedAndCutsToFourCharacters()
        Dim f As frmZoom = ShowZoom(Home)
        ' A value below 0.5, an empty value or one above 300 is clamped to the nearest bound, and
        ' the box is painted red.
        For Each c In {("0.2", "0.5"), ("", "0.5"), ("999", "300")}
            f.cboRatio.Text = c.Item1
            Run(f, "cboRatio_Leave", f.cboRatio, EventArgs.Empty)
            Assert.Equal(c.Item2, f.cboRatio.Text)
            Assert.Equal(Color.Red, f.cboRatio.BackColor)
        Next
        ' 1.4142 is in range, so it is only cut to four characters, "1.41", and the colours return
        ' to the system defaults.
        f.cboRatio.Text = "1.4142"
        Run(f, "cboRatio_Leave", f.cboRatio, EventArgs.Empty)
        Assert.Equal("1.41", f.cboRatio.Text)
        Assert.Equal(SystemColors.Window, f.cboRatio.BackColor)
        Assert.Equal(SystemColors.WindowText, f.cboRatio.ForeColor)
    End Sub

    <Fact>
    Public Sub CrosshairClicksCycleAndZeroDropsTheColourLine()
        Dim f As frmZoom = ShowZoom(Home)
        ' Starting from the default Cross=1, each click moves on through 2, 3, 0 and back to 1.
        ' Only at 0 is the colour line left out.
        For Each size In {2, 3, 0, 1}
            Run(f, "picZoom_Clicks", f.picZoom, EventArgs.Empty)
            Assert.Equal(size, Field(f, "Cross"))
            If size = 0 Then Assert.DoesNotContain("Colour", Tick(f))
        Next
        Assert.Contains("Colour", Tick(f))
    End Sub

    <Fact>
    Public Sub StayOnTopSetsTopMost()
        Dim f As frmZoom = ShowZoom(Home)
        ' Setting Checked raises the box's own change event, so no handler is called by name here.
        f.chkOnTop.Checked = False
        Assert.False(f.TopMost)
        f.chkOnTop.Checked = True
        Assert.True(f.TopMost)
    End Sub

    <Fact>
    Public Sub ClosingSavesChangesAndANewWindowLoadsThem()
        Dim f As frmZoom = ShowZoom(Home)
        ' The bounds, a ratio of 8, on-top off and one crosshair click (Cross 1 to 2) are all
        ' saved when the window closes.
        f.Bounds = New Rectangle(200, 180, 600, 450)
        f.cboRatio.Text = "8"
        f.chkOnTop.Checked = False
        Run(f, "picZoom_Clicks", f.picZoom, EventArgs.Empty)
        Pump(200)
        f.Close()
        Assert.Equal({"[Zoom v1.0.0 by Jane Example]", "AlwaysOnTop=False", "Cross=2", "FormHeight=450", "FormWidth=600", "FormX=200", "FormY=180", "WindowState=Normal", "ZoomRatio=8"}, IO.File.ReadAllLines(Ini))

        Dim g As frmZoom = ShowZoom(Home)
        Assert.Equal(New Rectangle(200, 180, 600, 450), g.Bounds)
        Assert.Equal("8", g.cboRatio.Text)
        Assert.False(g.TopMost)
        Assert.Equal(2, Field(g, "Cross"))
    End Sub

    <Fact>
    Public Sub OutOfBoundsValueAndOtherVersionAreRewritten()
        ' This file has an older version header and an out-of-range Cross=7. On load, Cross falls
        ' back to 1 and the file is rewritten with the current header, keeping the other values.
        IO.File.WriteAllLines(Ini, {"[Zoom v0.9.0 by Jane Example]", "AlwaysOnTop=False", "Cross=7", "FormHeight=450", "FormWidth=600", "FormX=200", "FormY=180", "WindowState=Normal", "ZoomRatio=8"})
        Dim f As frmZoom = ShowZoom(Home)
        Assert.Equal(1, Field(f, "Cross"))
        Assert.Equal({"[Zoom v1.0.0 by Jane Example]", "AlwaysOnTop=False", "Cross=1", "FormHeight=450", "FormWidth=600", "FormX=200", "FormY=180", "WindowState=Normal", "ZoomRatio=8"}, IO.File.ReadAllLines(Ini))
    End Sub

    <Fact>
    Public Sub MaximizedLoadsTheDefaultNormalBounds()
        ' The file saves a maximized window with bounds 200,180,600×450. When the window is
        ' restored to Normal, it takes the default location (149,149) and width 488, not the saved
        ' bounds.
        IO.File.WriteAllLines(Ini, {"[Zoom v1.0.0 by Jane Example]", "AlwaysOnTop=True", "Cross=1", "FormHeight=450", "FormWidth=600", "FormX=200", "FormY=180", "WindowState=Maximized", "ZoomRatio=12"})
        Dim f As frmZoom = ShowZoom(Home)
        Assert.Equal(FormWindowState.Maximized, f.WindowState)
        f.WindowState = FormWindowState.Normal
        Pump(200)
        Assert.Equal(New Point(149, 149), f.Location)
        Assert.Equal(488, f.Width)
    End Sub
End Class
