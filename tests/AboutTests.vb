Imports System.Runtime.CompilerServices
Imports Microsoft.Win32

Public Class AboutTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own main window, shown with a new empty home directory, and Dispose
    ''' closes it. The About box and the manual warning are opened from this window.
    ''' </summary>
    Private ReadOnly Zoom As frmZoom = ShowZoom(NewHome())

    Public Sub Dispose() Implements IDisposable.Dispose
        Zoom.Close()
        ' Pumping lets the close messages run before the next test shows its window.
        Pump(100)
    End Sub

    ''' <summary>
    ''' The compiler fills source with this file's path, so stubs resolve beside the tests folder
    ''' whatever the working directory is. For example, tests/AboutTests.vb gives
    ''' tests/../stubs/name.
    ''' </summary>
    Private Shared Function Stub(name As String, <CallerFilePath> Optional source As String = "") As String
        Return IO.Path.GetFullPath(IO.Path.Combine(IO.Path.GetDirectoryName(source), "..", "stubs", name))
    End Function

    ''' <summary>
    ''' Opens the About box with F2, as a user does, and runs check on it.
    ''' </summary>
    Private Sub WithAbout(check As Action(Of frmAbout))
        ' The F2 handler is called by name, just as the key event would call it. Modal's timer
        ' finds the frmAbout inside the modal loop, runs check and closes the box, and only then
        ' does this call return.
        Modal("frmAbout", Sub() Run(Zoom, "frmZoom_KeyDown", Zoom, New KeyEventArgs(Keys.F2)), Sub(f) check(DirectCast(f, frmAbout)))
    End Sub

    <Fact>
    Public Sub AboutShowsProductVersionCopyrightAndIcon()
        WithAbout(Sub(a)
                      Assert.Equal("About Zoom", a.Text)
                      Assert.Equal("Zoom by Welvetia Welnoria", a.fraInfo.Text)
                      Assert.Equal("Version 1.0.0 for Windows operating systems", a.lblVersion.Text)
                      Assert.Equal("Copyright © 2026 Jane Example", a.lblCopyright.Text)
                      ' The icon is compared with the About button's image by size only, not by
                      ' pixels.
                      Assert.Equal(Zoom.cmdAbout.Image.Size, a.Icon.Size)
                  End Sub)
    End Sub

    <Fact>
    Public Sub LicenceImageSwapsOnHoverAndKeepsItsPlace()
        WithAbout(Sub(a)
                      Run(a, "picLicence_MouseEnter", a.picLicence, EventArgs.Empty)
                      Assert.Same(a.picLicence.ErrorImage, a.picLicence.Image)
                      ' The hovered picture is lifted by 15 pixels. If lblVersion.Top is 100, it
                      ' sits at 85, and after MouseLeave it is back at 100 with its starting
                      ' image.
                      Assert.Equal(a.lblVersion.Top - 15, a.picLicence.Top)
                      Assert.Equal(a.lbleMailDrasaRex.Right - 4, a.picLicence.Right)
                      Run(a, "picLicence_MouseLeave", a.picLicence, EventArgs.Empty)
                      Assert.Same(a.picLicence.InitialImage, a.picLicence.Image)
                      Assert.Equal(a.lblVersion.Top, a.picLicence.Top)
                  End Sub)
    End Sub

    <Fact>
    Public Sub UpdateCheckReportsNewVersionUpToDateOrUnable()
        Dim updates As String = IO.Path.GetTempFileName()
        ' The script path and the temp file are quoted so that spaces survive. ReadLine blocks
        ' until the stub prints its port on its first line.
        Dim server As Process = Process.Start(New ProcessStartInfo("python3", """" & Stub("update-server.py") & """ """ & updates & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' The test sends the program's HTTP traffic through the stub server by way of http_proxy.
        Environment.SetEnvironmentVariable("http_proxy", "http://127.0.0.1:" & server.StandardOutput.ReadLine())
        Dim check = Function(a As frmAbout) As String
                        Run(a, "UpdatesCheck")
                        ' Without the pump, the label could still hold its old text when it is
                        ' read.
                        Pump(200)
                        Return a.lblCheck.Text
                    End Function
        Try
            WithAbout(Sub(a)
                          ' Only the Zoom line should count. 9.0.0 is above the running 1.0.0, so
                          ' the newer-version message is expected, in lblVersion's font.
                          IO.File.WriteAllText(updates, "Other v3.0.0" & vbCrLf & "Zoom v9.0.0" & vbCrLf & "Last v0.1.0")
                          Assert.Equal("[A new version of Zoom (9.0.0) is available!]", check(a))
                          Assert.Same(a.lblVersion.Font, a.lblCheck.Font)
                          ' An equal version ending in LF reads as up-to-date. The unparseable
                          ' "1.x" reads as unable. Both messages use lblURL's font.
                          For Each c In {("Zoom v1.0.0" & vbLf, "[Zoom is up-to-date!]"), ("Zoom v1.x", "[Zoom is not able to check for updates.]")}
                              IO.File.WriteAllText(updates, c.Item1)
                              Assert.Equal(c.Item2, check(a))
                              Assert.Same(a.lblURL.Font, a.lblCheck.Font)
                          Next
                          ' Once the server is gone, the proxy cannot be reached, so the check
                          ' must report that it is unable.
                          server.Kill()
                          server.WaitForExit()
                          Assert.Equal("[Zoom is not able to check for updates.]", check(a))
                      End Sub)
        Finally
            ' The server is killed even when an assertion fails before the kill above.
            If Not server.HasExited Then server.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub LinksReachTheBrowserAndTheClipboard()
        Const Command As String = "HKEY_CLASSES_ROOT\http\shell\open\command"
        Dim log As String = IO.Path.GetTempFileName()
        Environment.SetEnvironmentVariable("BROWSER_LOG", log)
        ' The http open command now runs the stub browser with the target quoted, and BROWSER_LOG
        ' tells it where to log.
        Registry.SetValue(Command, "", Stub("browser.exe") & " ""%1""")
        Try
            WithAbout(Sub(a)
                          ' Each tuple holds the handler, the sender, the target the browser
                          ' should get and the clipboard text. For the e-mail label, the clipboard
                          ' gets the bare address, while the browser gets the mailto form with its
                          ' subject.
                          Dim links = {("lbl_Click", CObj(a.lblURLDrasaRex), "http://www.drasarex.net/Software.html#Zoom", "http://www.drasarex.net/Software.html#Zoom"),
                                       ("lbl_Click", CObj(a.lbleMailDrasaRex), "mailto://DrasaRex@drasarex.net?subject=Zoom_v1.0.0", "DrasaRex@drasarex.net"),
                                       ("picLicence_Click", CObj(a.picLicence), "http://creativecommons.org/licenses/by-nc-nd/4.0/", "http://creativecommons.org/licenses/by-nc-nd/4.0/")}
                          For i As Integer = 0 To links.Length - 1
                              Run(a, links(i).Item1, links(i).Item2, EventArgs.Empty)
                              Dim until As Date = Now.AddSeconds(5)
                              ' The browser runs as a separate process, so the test polls for up
                              ' to 5 seconds until the log holds i+1 lines.
                              Do While IO.File.ReadAllLines(log).Length <= i And Now < until
                                  Pump(50)
                              Loop
                              Assert.Equal(links(i).Item3, IO.File.ReadAllLines(log).Last())
                              Assert.Equal(links(i).Item4, Clipboard.GetText())
                          Next
                      End Sub)
        Finally
            ' The whole http key under HKEY_CLASSES_ROOT is deleted, even when the test fails.
            Registry.ClassesRoot.DeleteSubKeyTree("http")
        End Try
    End Sub

    <Fact>
    Public Sub ManualThatCannotOpenGivesAWarningNamingPathAndError()
        ' With F1, a modal MessageBoxForm is expected, since the test's startup path has no
        ' openable ReadMe.pdf.
        Modal("MessageBoxForm", Sub() Run(Zoom, "frmZoom_KeyDown", Zoom, New KeyEventArgs(Keys.F1)),
              Sub(m)
                  Dim lines As String() = CStr(Field(m, "msgbox_text")).Split({vbCrLf}, StringSplitOptions.None)
                  Assert.Equal("Zoom - Warning!", m.Text)
                  Assert.Equal("""" & Application.StartupPath & "\ReadMe.pdf"":", lines(1))
                  Assert.NotEmpty(lines(2))
                  Assert.Equal("Restore it from a distribution of ""Zoom v1.0.0"".", lines(4))
              End Sub)
    End Sub
End Class
