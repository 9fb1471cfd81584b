''' <summary>
''' Screen magnifier: a timer repeatedly copies the screen area around the mouse pointer, enlarges
''' it by the ratio typed in cboRatio, optionally draws a crosshair, and shows in lblZoom the
''' pointer coordinates, the capture size and the colour of the centre pixel. On load the form sets
''' its minimum size and title, and LoadINI restores options from an .ini file in the program folder
''' before the timer starts. Option changes set OptionsChanged, and closing then saves them through
''' SaveINI, which writes lines in the same fixed order that LoadINI reads them. Between ticks,
''' picZoom.Tag holds the last pointer text drawn and lblZoom.Tag holds the last colour text.
''' </summary>
Public Class frmZoom
    Inherits System.Windows.Forms.Form
    Public HomePath As String = Application.StartupPath
    ''' <summary>
    ''' Computed when the field is initialised, from the form's size at construction.
    ''' </summary>
    Private BorderW As Integer = (Width - ClientSize.Width) \ 2    ' Get size of the Window border.
    Private Cross As Integer = 1
    ''' <summary>
    ''' Crosshair arm lengths as fractions of the picture size, indexed by Cross: 0 draws no
    ''' crosshair, about 0.043, about 0.618, and 2 (arms reach past the edges).
    ''' </summary>
    Private ReadOnly CSize() As Double = {0, Math.Exp(-Math.PI), (Math.Sqrt(5) - 1) / 2, 2}
    ''' <summary>
    ''' Forces a redraw at least once a second even when the pointer has not moved.
    ''' </summary>
    Private LastZoom As Date = Now
    Private OptionsChanged As Boolean = False
    Private TitleH As Integer = Height - ClientSize.Height - BorderW
    ''' <summary>
    ''' Each exception in a tick uses up one count, and the application restarts when the count
    ''' reaches zero.
    ''' </summary>
    Private RestartCounter As Integer = 24
    Private WMF As Double = WindowsMagnifyingFactor()   ' Windows magnification factor.

    ''' <summary>
    ''' Clamps the ratio to between 0.5 and the picture's client width and height. It also colours
    ''' the box red on yellow when it had to clamp. For example, "0.2" gives 0.5, and "400" with a
    ''' 480×300 picture gives 300; both return False.
    ''' </summary>
    Private Function CheckZoom(Optional ByRef z As Double = 1) As Boolean
        Dim R As Boolean = True

        z = Val(Trim(cboRatio.Text))
        If z < 0.5 Then
            z = 0.5
            R = False
        End If
        If z > picZoom.ClientSize.Width Then
            z = picZoom.ClientSize.Width
            R = False
        End If
        If z > picZoom.ClientSize.Height Then
            z = picZoom.ClientSize.Height
            R = False
        End If
        If R Then
            cboRatio.BackColor = SystemColors.Window
            cboRatio.ForeColor = SystemColors.WindowText
        Else
            cboRatio.BackColor = Color.Red
            cboRatio.ForeColor = Color.Yellow
        End If

        Return R
    End Function

    ''' <summary>
    ''' Parses one "head=value" line; on any mismatch it returns def and clears INIok. An Integer
    ''' max of Integer.MinValue means no upper bound. Integer lines must carry 1 to 9 characters
    ''' after the head.
    ''' </summary>
    Private Function IniData(ByVal line As String, ByVal head As String, ByVal def As Object, ByRef INIok As Boolean, Optional ByVal min As Integer = Integer.MinValue, Optional ByVal max As Integer = Integer.MinValue) As Object
        Dim R As Object

        ' A file that ends early gives Nothing, which counts as a missing value.
        If line Is Nothing Then line = ""
        If TypeOf def Is Integer Then
            If line.StartsWith(head) And Len(line) > Len(head) And Len(line) < Len(head) + 10 Then
                R = CInt(Val(Strings.Right(line, Len(line) - Len(head))))
                If min > Integer.MinValue And CInt(R) < min Then
                    R = def
                    INIok = False
                End If
                If max > Integer.MinValue And CInt(R) > max Then
                    R = def
                    INIok = False
                End If
            Else
                R = def
                INIok = False
            End If
        ElseIf TypeOf def Is Boolean Then
            ' Only the exact texts "True" and "False" are accepted, which match what Format writes
            ' in SaveINI.
            Select Case line
                Case head & "True"
                    R = True
                Case head & "False"
                    R = False
                Case Else
                    R = def
                    INIok = False
            End Select
        ElseIf line.StartsWith(head) And TypeOf def Is String Then
            R = Strings.Right(line, Len(line) - Len(head))
        Else
            R = def
            INIok = False
        End If

        Return R
    End Function

    Private Sub LoadINI()
        Dim INIok As Boolean = True
        Dim strIn As System.IO.StreamReader

        ' Reads the lines strictly in order, one ReadLine per setting, so a missing or reordered
        ' line makes every later setting fall back to its default.
        If IO.File.Exists(HomePath & My.Application.Info.ProductName & ".ini") Then
            ' With Resume Next, a failing statement is skipped and the next setting is still read.
            On Error Resume Next
            strIn = New System.IO.StreamReader(HomePath & My.Application.Info.ProductName & ".ini")
            ' The header must equal the current title, which includes the version, so a title
            ' change marks the file invalid and it is rewritten.
            If strIn.ReadLine() <> "[" & Text & "]" Then INIok = False
            chkOnTop.Checked = IniData(strIn.ReadLine(), "AlwaysOnTop=", True, INIok)
            Cross = IniData(strIn.ReadLine(), "Cross=", 1, INIok, 0, CSize.Length - 1)
            ' The default height gives picZoom a client height of 300; the range runs from
            ' MinimumSize up to twice the screen height.
            Me.Height = IniData(strIn.ReadLine(), "FormHeight=", 300 + BorderW + TitleH + ClientSize.Height - picZoom.ClientSize.Height, INIok, MinimumSize.Height, 2 * My.Computer.Screen.Bounds.Height)
            Me.Width = IniData(strIn.ReadLine, "FormWidth=", 480 + 2 * BorderW, INIok, MinimumSize.Width, 2 * My.Computer.Screen.Bounds.Width)
            ' The minimum lets the window sit almost entirely off the left edge while keeping at
            ' least one pixel visible. For example, with Width 496 and BorderW 8 the minimum is
            ' -487.
            Me.Left = IniData(strIn.ReadLine, "FormX=", 149, INIok, BorderW + 1 - Me.Width, My.Computer.Screen.Bounds.Width - BorderW - 1)
            Me.Top = IniData(strIn.ReadLine, "FormY=", 149, INIok, BorderW + 1 - Me.Height, My.Computer.Screen.Bounds.Height - BorderW - 1)
            Select Case CStr(IniData(strIn.ReadLine(), "WindowState=", "Normal", INIok))
                Case "Maximized"
                    ' Normal bounds are reset to the defaults before maximizing or minimizing, so
                    ' that restoring the window gives the default normal size.
                    Me.Height = 300 + BorderW + TitleH + ClientSize.Height - picZoom.ClientSize.Height
                    Me.Width = 480 + 2 * BorderW
                    Me.Left = 149
                    Me.Top = 149
                    Me.WindowState = FormWindowState.Maximized
                Case "Minimized"
                    Me.Height = 300 + BorderW + TitleH + ClientSize.Height - picZoom.ClientSize.Height
                    Me.Width = 480 + 2 * BorderW
                    Me.Left = 149
                    Me.Top = 149
                    Me.WindowState = FormWindowState.Minimized
                Case "Normal"
                    Me.WindowState = FormWindowState.Normal
                Case Else
                    INIok = False
            End Select
            ' The default ratio is 12 scaled by WMF; for example, a WMF of 1.5 gives "18".
            cboRatio.Text = IniData(strIn.ReadLine(), "ZoomRatio=", Format(CInt(12 * WMF)), INIok)
            strIn.Close()
            On Error GoTo 0
        Else
            INIok = False
            chkOnTop.Checked = True
            Cross = 1
            Me.Height = 300 + BorderW + TitleH + ClientSize.Height - picZoom.ClientSize.Height
            Me.Width = 480 + 2 * BorderW
            cboRatio.Text = Format(CInt(12 * WMF))
        End If

        ' An incomplete or invalid file is rewritten straight away with the values now in effect.
        If Not INIok Then
            Beep()
            SaveINI()
        Else
            ' Setting the size and location above raised the changed events; this clears the flag
            ' so that unchanged options are not saved on close.
            OptionsChanged = False
        End If
    End Sub

    Private Sub SaveINI()
        Dim strOut As System.IO.StreamWriter
        On Error Resume Next
        ' CreateText overwrites the file. Any failing write is skipped under Resume Next, and the
        ' flag is still cleared.
        strOut = IO.File.CreateText(HomePath & My.Application.Info.ProductName & ".ini")
        strOut.WriteLine("[" & Text & "]")
        strOut.WriteLine("AlwaysOnTop=" & Format(chkOnTop.Checked))
        strOut.WriteLine("Cross=" & Format(Cross))
        strOut.WriteLine("FormHeight=" & Format(Me.Height))
        strOut.WriteLine("FormWidth=" & Format(Me.Width))
        strOut.WriteLine("FormX=" & Format(Me.Left))
        strOut.WriteLine("FormY=" & Format(Me.Top))
        strOut.WriteLine("WindowState=" & WindowState.ToString)
        strOut.WriteLine("ZoomRatio=" & Trim(cboRatio.Text))
        strOut.Flush()
        strOut.Close()
        On Error GoTo 0
        OptionsChanged = False
    End Sub

    ''' <summary>
    ''' Divides the DPI by the PPI from the theme registry values. Each value defaults to 96, and
    ''' zero is also treated as 96, so the result is 1 when nothing is set.
    ''' </summary>
    Private Function WindowsMagnifyingFactor() As Double
        Dim R As Double, dpi As Double, ppi As Double

        dpi = Val(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\Microsoft\Windows\CurrentVersion\ThemeManager", "LastLoadedDPI", "96"))
        ppi = Val(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\Microsoft\Windows\CurrentVersion\ThemeManager", "LastLoadedPPI", "96"))
        If dpi = 0 Then dpi = 96
        If ppi = 0 Then ppi = 96
        R = dpi / ppi

        Return R
    End Function

    Private Sub frmZoom_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If OptionsChanged Then
            SaveINI()
        End If
    End Sub

    Private Sub frmZoom_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.F1 Then frmAbout.cmdHelp_Click(Me, EventArgs.Empty)
        If e.KeyCode = Keys.F2 Then cmdAbout_Click(Me, EventArgs.Empty)
    End Sub

    Private Sub frmZoom_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The width fits the longest coordinate text, for the bottom-right screen pixel at
        ' physical scale, plus fixed space for the controls.
        MinimumSize = New Size(TextRenderer.MeasureText("(" & Format(CInt(My.Computer.Screen.Bounds.Width * WMF - 1)) & "," & Format(CInt(My.Computer.Screen.Bounds.Height * WMF - 1)) & ")", lblZoom.Font).Width + 93 + 2 * BorderW, 70 + BorderW + TitleH)
        ' The trailing backslash is needed because the .ini path is built by plain concatenation
        ' in LoadINI and SaveINI.
        If Not HomePath.EndsWith("\") Then HomePath &= "\"
        Text = My.Application.Info.ProductName & " v" & Format(My.Application.Info.Version.Major) & "." & Format(My.Application.Info.Version.Minor) & "." & Format(My.Application.Info.Version.Build) & " by Jane Example"
        LoadINI()
        tmrZoom.Enabled = True
    End Sub

    ''' <summary>
    ''' Any move or resize marks the options to be saved on close.
    ''' </summary>
    Private Sub frmZoom_LocationOrSizeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.LocationChanged, Me.SizeChanged
        OptionsChanged = True
    End Sub

    Private Sub cboRatio_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboRatio.KeyPress
        ' Only backspace, digits, comma and dot get through; any other key is cancelled by
        ' replacing it with an empty character.
        If e.KeyChar <> vbBack And e.KeyChar <> "," And e.KeyChar <> "." And (e.KeyChar < Chr(48) Or e.KeyChar > Chr(57)) Then e.KeyChar = ""
        If e.KeyChar = "," Then e.KeyChar = "."
        ' Allows a single decimal point; the check uses the text as it stands before this key is
        ' inserted.
        If e.KeyChar = "." And InStr(cboRatio.Text, ".") > 0 Then e.KeyChar = ""
        CheckZoom()
    End Sub

    Private Sub cboRatio_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboRatio.Leave
        Dim ztxt As String = "", z As Double = 1
        If Not CheckZoom(z) Then Beep()
        ' The clamped value is truncated to 4 characters, for example 12.345 becomes "12.3". A
        ' culture comma is then turned into a dot.
        ztxt = Format(z)
        If Len(ztxt) > 4 Then ztxt = Strings.Left(ztxt, 4)
        ztxt = ztxt.Replace(",", ".")
        cboRatio.Text = ztxt
    End Sub

    Private Sub cboRatio_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboRatio.TextChanged
        OptionsChanged = True
        ' Clearing the tag forces a redraw on the next tick.
        picZoom.Tag = ""
    End Sub

    Private Sub chkOnTop_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkOnTop.CheckedChanged
        OptionsChanged = True
        Me.TopMost = chkOnTop.Checked
    End Sub

    Private Sub cmdAbout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAbout.Click
        frmAbout.Tag = True
        frmAbout.TopMost = Me.TopMost
        ' The dialog takes the same TopMost state so that it is not hidden behind this form.
        frmAbout.ShowDialog(Me)
    End Sub

    Private Sub picZoom_Clicks(ByVal sender As Object, ByVal e As EventArgs) Handles picZoom.Click, picZoom.DoubleClick
        OptionsChanged = True
        ' Cycles Cross through 0 to 3, back to 0; a double click raises this handler as well.
        Cross = (Cross + 1) Mod CSize.Length
        picZoom.Tag = ""
    End Sub

    Private Sub tmrZoom_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrZoom.Tick
        ' u is the pointer clamped onto the screen. v is u multiplied by WMF; for example, WMF 1.5
        ' turns (100,200) into (150,300).
        Dim i As Integer = 0, j As Integer = 0, u As New Point(Math.Min(Math.Max(0, MousePosition.X), My.Computer.Screen.Bounds.Width - 1), Math.Min(Math.Max(0, MousePosition.Y), My.Computer.Screen.Bounds.Height - 1)), v As New Point(CInt(u.X * WMF), CInt(u.Y * WMF))
        Dim sz1 As Size, sz2 As Size, t(3) As String, R As String = "", Ptext As String = "(" & Format(v.X) & ";" & Format(v.Y) & ")", z As Double = 1

        Try
            If Cross > 0 Then
                ' When no redraw happens, the colour line from the previous redraw is shown again.
                t(3) = CStr(lblZoom.Tag)
            Else
                t(3) = ""
            End If
            If Me.WindowState <> FormWindowState.Minimized And picZoom.ClientSize.Height > 0 Then
                CheckZoom(z)
                ' The capture size is the picture size in physical pixels divided by the ratio.
                ' For example, 480×300 at z=12 and WMF 1 gives 40×25; one extra pixel is captured
                ' in each direction.
                sz1.Width = CInt(picZoom.ClientSize.Width * WMF / z)
                sz1.Height = CInt(picZoom.ClientSize.Height * WMF / z)
                sz2.Height = sz1.Height + 1
                sz2.Width = sz1.Width + 1
                ' Redraws only when the pointer text differs from the last one drawn, the tag was
                ' cleared, or a second has passed.
                If CStr(picZoom.Tag) <> Ptext Or DateDiff(DateInterval.Second, LastZoom, Now) >= 1 Then
                    LastZoom = Now
                    If sz1.Height > 0 And sz1.Width > 0 And sz1.Width <= My.Computer.Screen.Bounds.Width And sz1.Height <= My.Computer.Screen.Bounds.Height Then
                        Dim bmg As New Bitmap(sz2.Width, sz2.Height, System.Drawing.Imaging.PixelFormat.Format32bppArgb)
                        Dim bmp As New Bitmap(picZoom.ClientSize.Width, picZoom.ClientSize.Height)
                        Dim gr As Graphics = Graphics.FromImage(bmg)
                        ' Any pixels the screen copy does not overwrite stay dark red.
                        gr.Clear(Color.DarkRed)
                        ' The capture starts one pixel up and left of the centred rectangle, which
                        ' the -1 offsets in DrawImage allow for.
                        gr.CopyFromScreen(v.X - sz1.Width \ 2 - 1, v.Y - sz1.Height \ 2 - 1, 0, 0, sz2)
                        Using Grx As Graphics = Graphics.FromImage(bmp)
                            Grx.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
                            ' Stretches the capture one zoom step wider and taller than the
                            ' picture and shifts it left and up. With z=12 the image starts at -7
                            ' and is 493 wide for a 480-pixel picture.
                            Grx.DrawImage(bmg, -1 - CInt(z / WMF) \ 2, -1 - CInt(z / WMF) \ 2, bmp.Width + CInt(z / WMF) + 1, bmp.Height + CInt(z / WMF) + 1)
                            If Cross > 0 Then
                                i = picZoom.ClientSize.Width \ 2
                                ' For an even capture width, the centre moves half a zoom step;
                                ' for example, 40 wide at z=12 moves i from 240 to 246.
                                If sz1.Width = 2 * (sz1.Width \ 2) Then i += CInt(z / WMF) \ 2
                                j = picZoom.ClientSize.Height \ 2
                                If sz1.Height = 2 * (sz1.Height \ 2) Then j += CInt(z / WMF) \ 2
                                ' The colour is read before the lines are drawn. The line colour
                                ' then contrasts with that pixel's brightness.
                                Dim P As Pen, myColor As Color = bmp.GetPixel(i, j)
                                If myColor.GetBrightness() < 0.5 Then P = Pens.White Else P = Pens.Black
                                Grx.DrawLine(P, CInt(i - picZoom.ClientSize.Width * CSize(Cross) / 2), j, CInt(i + picZoom.ClientSize.Width * CSize(Cross) / 2), j)
                                Grx.DrawLine(P, i, CInt(j - picZoom.ClientSize.Height * CSize(Cross) / 2), i, CInt(j + picZoom.ClientSize.Height * CSize(Cross) / 2))
                                t(3) = "Colour (RGB): " & Format(myColor.R) & "-" & Format(myColor.G) & "-" & Format(myColor.B) & "  #" & Strings.Right("0" & Hex(myColor.R), 2) & Strings.Right("0" & Hex(myColor.G), 2) & Strings.Right("0" & Hex(myColor.B), 2)
                                ' Each step shortens the colour text only while it is still at
                                ' least as wide as the label.
                                If TextRenderer.MeasureText(t(3), lblZoom.Font).Width >= lblZoom.ClientSize.Width Then
                                    t(3) = t(3).Replace(" (RGB)", "")
                                    If TextRenderer.MeasureText(t(3), lblZoom.Font).Width >= lblZoom.ClientSize.Width Then
                                        ' Cuts the last 8 characters: the hex code and one of the
                                        ' two spaces before it.
                                        t(3) = Strings.Left(t(3), Len(t(3)) - 8)
                                        If TextRenderer.MeasureText(t(3), lblZoom.Font).Width >= lblZoom.ClientSize.Width Then
                                            t(3) = "Colour: " & Format(myColor.R) & "-" & Format(myColor.G) & "-" & Format(myColor.B)
                                            If TextRenderer.MeasureText(t(3), lblZoom.Font).Width >= lblZoom.ClientSize.Width Then
                                                t(3) = "Colour: #" & Strings.Right("0" & Hex(myColor.R), 2) & Strings.Right("0" & Hex(myColor.G), 2) & Strings.Right("0" & Hex(myColor.B), 2)
                                                If TextRenderer.MeasureText(t(3), lblZoom.Font).Width >= lblZoom.ClientSize.Width Then
                                                    t(3) = "#" & Strings.Right("0" & Hex(myColor.R), 2) & Strings.Right("0" & Hex(myColor.G), 2) & Strings.Right("0" & Hex(myColor.B), 2)
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                                lblZoom.Tag = t(3)
                            End If
                        End Using
                        gr.Dispose()
                        bmg.Dispose()
                        ' The bitmap shown so far is released as soon as it is replaced.
                        Dim shown As Image = picZoom.Image
                        picZoom.Image = bmp
                        ' The previous image is disposed only when it is not the shared
                        ' ErrorImage.
                        If shown IsNot Nothing And shown IsNot picZoom.ErrorImage Then shown.Dispose()
                    Else
                        picZoom.Image = picZoom.ErrorImage
                    End If
                End If
            End If
        Catch
            picZoom.Image = picZoom.ErrorImage
            RestartCounter -= 1
            ' After enough failed ticks, the application restarts as a whole.
            If RestartCounter <= 0 Then Application.Restart()
        End Try

        If picZoom.ClientSize.Height > 0 Then
            ' If the form is minimized, sz1 was never set, so this reads 0×0.
            t(0) = "Viewing Area: " & Format(sz1.Width) & "×" & Format(sz1.Height) & " pixels"
        Else
            t(0) = ""
        End If
        If TextRenderer.MeasureText(t(0), lblZoom.Font).Width >= lblZoom.ClientSize.Width Then
            t(0) = t(0).Replace("pixels", "p")
            If TextRenderer.MeasureText(t(0), lblZoom.Font).Width >= lblZoom.ClientSize.Width Then
                t(0) = t(0).Replace("Viewing ", "")
                If TextRenderer.MeasureText(t(0), lblZoom.Font).Width >= lblZoom.ClientSize.Width Then
                    t(0) = t(0).Replace(" p", "")
                    If TextRenderer.MeasureText(t(0), lblZoom.Font).Width >= lblZoom.ClientSize.Width Then
                        t(0) = t(0).Replace("Area: ", "")
                    End If
                End If
            End If
        End If
        ' The scaled and physical coordinates differ only when WMF is not 1, and in that case both
        ' are shown.
        If v <> u Then
            t(1) = "Pointer Scaled Coordinates: (" & Format(u.X) & ";" & Format(u.Y) & ")"
            t(2) = "Pointer Physical Coordinates: " & Ptext
        Else
            t(1) = ""
            t(2) = "Pointer Coordinates: " & Ptext
        End If
        ' Both lines are shortened in the same steps until the wider one fits.
        If Math.Max(TextRenderer.MeasureText(t(1), lblZoom.Font).Width, TextRenderer.MeasureText(t(2), lblZoom.Font).Width) >= lblZoom.ClientSize.Width Then
            t(1) = t(1).Replace("Pointer ", "")
            t(2) = t(2).Replace("Pointer ", "")
            If Math.Max(TextRenderer.MeasureText(t(1), lblZoom.Font).Width, TextRenderer.MeasureText(t(2), lblZoom.Font).Width) >= lblZoom.ClientSize.Width Then
                t(1) = t(1).Replace("Coordinates", "Coords")
                t(2) = t(2).Replace("Coordinates", "Coords")
                If Math.Max(TextRenderer.MeasureText(t(1), lblZoom.Font).Width, TextRenderer.MeasureText(t(2), lblZoom.Font).Width) >= lblZoom.ClientSize.Width Then
                    t(1) = t(1).Replace("Scaled", "Sc.")
                    t(2) = t(2).Replace("Physical", "Ph.")
                    If Math.Max(TextRenderer.MeasureText(t(1), lblZoom.Font).Width, TextRenderer.MeasureText(t(2), lblZoom.Font).Width) >= lblZoom.ClientSize.Width Then
                        t(1) = t(1).Replace(" Coords", "")
                        t(2) = t(2).Replace(" Coords", "").Replace("Coords: ", "")
                        If Math.Max(TextRenderer.MeasureText(t(1), lblZoom.Font).Width, TextRenderer.MeasureText(t(2), lblZoom.Font).Width) >= lblZoom.ClientSize.Width Then
                            t(1) = t(1).Replace("Sc.: ", "")
                            t(2) = t(2).Replace("Ph.: ", "")
                        End If
                    End If
                End If
            End If
        End If
        ' Joins the non-empty lines with line breaks, so an empty line leaves no blank row.
        For i = 0 To 3
            If R <> "" And t(i) <> "" Then R &= vbCrLf
            R &= t(i)
        Next
        If lblZoom.Text <> R Then
            lblZoom.Text = R
            ' The right padding is half the label's free width, recomputed only when the text
            ' changes.
            lblZoom.Padding = New Padding(0, 0, ((lblZoom.ClientSize.Width - TextRenderer.MeasureText(R, lblZoom.Font).Width) \ 2), 0)
        End If
        ' Records the pointer text that this tick handled, for the comparison in the next tick.
        picZoom.Tag = Ptext
    End Sub

End Class
