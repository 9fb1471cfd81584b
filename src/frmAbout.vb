Public Class frmAbout
    ''' <summary>
    ''' Written by the update thread and read by the timer tick; while no check has started it stays
    ''' empty, so the label stays blank.
    ''' </summary>
    Private CheckResult As String = ""         'Risultato del controllo aggiornamenti
    ''' <summary>
    ''' Executable path trimmed at .exe in Load; it is empty when the registry value is missing, and
    ''' launch errors below are ignored.
    ''' </summary>
    Private DefaultBrowser As String           'Browser predefinito

    Public Declare Ansi Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As Long, ByVal wMsg As Long, ByVal wParam As Integer, ByVal lParam As Long) As Long

    Private Sub BrowserClipboard(ByVal Addr As String)
        ' Apre l'indirizzo di posta elettronica o la pagina internet "Addr" nel browser predefinito e lo copia nella clipboard

        On Error Resume Next
        ' An @ marks an e-mail address: the browser is started hidden with a mailto argument whose
        ' subject is the product name plus _vMajor.Minor.Build, e.g. MyApp_v1.2.3.
        If InStr(Addr, "@") > 0 Then
            Shell(DefaultBrowser & " mailto://" & Addr & "?subject=" & My.Application.Info.ProductName & "_v" & Format(My.Application.Info.Version.Major) & "." & Format(My.Application.Info.Version.Minor) & "." & Format(My.Application.Info.Version.Build), AppWinStyle.Hide)
        Else
            Shell(DefaultBrowser & " " & Addr, AppWinStyle.NormalFocus)
        End If
        ' Error suppression ends here, so a clipboard failure reaches the caller while launch
        ' failures above do not.
        On Error GoTo 0
        Clipboard.SetText(Addr)

    End Sub

    ''' <summary>
    ''' Runs on a worker thread and only sets CheckResult; when the product line is absent from the
    ''' downloaded text, CheckResult keeps the text set before the thread started.
    ''' </summary>
    Private Sub UpdatesCheck()
        'Controlla la disponibilità di un aggiornamento
        Dim DownloadedString As String = My.Application.Info.ProductName & " v"
        Dim index As Integer = 0
        ' -1 marks a part not yet parsed; the comparison below runs only when all three parts were
        ' found.
        Dim online(2) As Integer : online(0) = -1 : online(1) = -1 : online(2) = -1
        Dim Appoggio As String = ""

        Try
            ' Preleva il testo del file remoto
            DownloadedString = New System.Net.WebClient().DownloadString("http://www.drasarex.net/SoftwareUpdates.txt")

            ' Ricerca la stringa "Nome prodotto & " v"
            index = InStr(DownloadedString, My.Application.Info.ProductName & " v")
            If index > 0 Then
                ' Taglia la parte precedente la versione
                DownloadedString = Mid(DownloadedString, index + Len(My.Application.Info.ProductName & " v"))

                ' Ricerca la fine della linea
                index = InStr(DownloadedString, vbCr)
                ' The text is cut at CR and then at LF, so either line ending ends the version
                ' text.
                If index > 0 Then
                    'Taglia il resto della linea
                    DownloadedString = Strings.Left(DownloadedString, index - 1)
                End If
                index = InStr(DownloadedString, vbLf)
                If index > 0 Then
                    'Taglia il resto della linea
                    DownloadedString = Strings.Left(DownloadedString, index - 1)
                End If
                ' Keeps the whole version text, e.g. 2.10.5, for the message before it is consumed
                ' piece by piece.
                Appoggio = DownloadedString

                'Versione MAIOR
                index = InStr(DownloadedString, ".")
                ' index > 1 also rejects an empty part before the dot. Trace for 2.10.5: major 2,
                ' rest 10.5; minor 10, rest 5; build 5. A two-part text such as 2.10 leaves minor
                ' and build at -1 and reports failure.
                If index > 1 Then
                    online(0) = Val(Strings.Left(DownloadedString, index - 1))
                    'Versione MINOR
                    DownloadedString = Strings.Mid(DownloadedString, index + 1)
                    index = InStr(DownloadedString, ".")
                    If index > 1 Then
                        online(1) = Val(Strings.Left(DownloadedString, index - 1))
                        DownloadedString = Strings.Mid(DownloadedString, index + 1)
                        If DownloadedString <> "" Then online(2) = Val(DownloadedString) 'Versione BUILD
                    End If
                End If
                If online(0) >= 0 And online(1) >= 0 And online(2) >= 0 Then 'Verosimile analisi riuscita
                    'Controllo aggiornamenti
                    If online(0) > My.Application.Info.Version.Major Or (online(0) = My.Application.Info.Version.Major And online(1) > My.Application.Info.Version.Minor) Or (online(0) = My.Application.Info.Version.Major And online(1) = My.Application.Info.Version.Minor And online(2) > My.Application.Info.Version.Build) Then
                        ' The text ends with available!], which lblCheck_TextChanged detects to
                        ' switch the font.
                        CheckResult = "[A new version of " & My.Application.Info.ProductName & " (" & Appoggio & ")" & " is available!]"
                    Else
                        CheckResult = "[" & My.Application.Info.ProductName & " is up-to-date!]"
                    End If
                Else
                    CheckResult = "[" & My.Application.Info.ProductName & " is not able to check for updates.]"
                End If
            End If
        Catch ex As Exception
            ' Download or parse exceptions give the same text as an incomplete version.
            CheckResult = "[" & My.Application.Info.ProductName & " is not able to check for updates.]"
        End Try

    End Sub

    Private Sub frmAbout_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Controllo automatico degli aggiornamenti
        Dim CheckThread As New System.Threading.Thread(AddressOf UpdatesCheck)
        ' A background thread does not keep the program running after it is closed.
        CheckThread.IsBackground = True

        ' The timer is enabled on every activation, so lblCheck keeps mirroring CheckResult.
        tmrCheck.Enabled = True
        ' Tag must hold a value convertible to Boolean; it acts as a one-shot flag, cleared here
        ' so that later activations start no further check.
        If Me.Tag Then
            Me.Tag = False
            ' The check runs only when the command line contains /check, in any letter case.
            If InStr(System.Environment.CommandLine.ToLower(), "/check") > 0 Then
                CheckResult = "[Checking for updates...]"
                CheckThread.Start()
            End If
        End If
    End Sub

    Private Sub frmAbout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The icon comes from a button image on frmZoom, so frmZoom.cmdAbout must carry a bitmap.
        Dim ZoomIcon As System.Drawing.Bitmap = CType(frmZoom.cmdAbout.Image, System.Drawing.Bitmap)

        'Recupera l'icona del programma
        Me.Icon = System.Drawing.Icon.FromHandle(ZoomIcon.GetHicon())

        'Correggi nella finestra i nome dell'applicazione
        Me.Text = Me.Text.Replace("???", My.Application.Info.ProductName)

        'Correggi nella finestra i nome dell'applicazione
        Me.fraInfo.Text = Me.fraInfo.Text.Replace("???", My.Application.Info.ProductName)

        'Correggi nella finestra la versione dell'applicazione
        Me.lblVersion.Text = Me.lblVersion.Text.Replace("#.#.#", Format(My.Application.Info.Version.Major) & "." & Format(My.Application.Info.Version.Minor) & "." & Format(My.Application.Info.Version.Build))

        'Correggi nella finestra il Copyright dell'applicazione
        lblCopyright.Text = My.Application.Info.Copyright

        'Initializza il testo del controllo versione
        lblCheck.Text = ""

        'Recupera il browser predefinito associato ai collegamenti http
        DefaultBrowser = My.Computer.Registry.GetValue("HKEY_CLASSES_ROOT\http\shell\open\command", "", "")
        ' Keeps the text up to and including .exe and drops any arguments; e.g. C:\b\x.exe -url %1
        ' becomes C:\b\x.exe.
        DefaultBrowser = Strings.Left(DefaultBrowser, InStr(DefaultBrowser, ".exe") + 4)

        ' Carica l'immagine della licenza
        picLicence.Image = picLicence.InitialImage
        ' Called directly to place the picture once at load, because the handler otherwise runs
        ' only on later resizes.
        picLicence_Resize(Me, Nothing)

    End Sub

    Public Sub cmdHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Dim ManualPath As String = Application.StartupPath
        If Not ManualPath.EndsWith("\") Then ManualPath &= "\"
        Try
            ' Opens the PDF with its associated program; any failure, such as a missing file,
            ' shows a warning with the path and the exception message.
            System.Diagnostics.Process.Start(ManualPath & "ReadMe.pdf")
        Catch ex As Exception
            MsgBox(My.Application.Info.ProductName & " can not open the user manual " & vbCrLf & """" & ManualPath & "ReadMe.pdf"":" & vbCrLf & ex.Message & vbCrLf & vbCrLf & "Restore it from a distribution of """ & My.Application.Info.ProductName & " v" & Format(My.Application.Info.Version.Major) & "." & Format(My.Application.Info.Version.Minor) & "." & Format(My.Application.Info.Version.Build) & """.", MsgBoxStyle.Exclamation, My.Application.Info.ProductName & " - Warning!")
        End Try
    End Sub

    Private Sub lblCheck_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblCheck.TextChanged
        ' Only the newer-version message gets lblVersion's font; all other texts use lblURL's
        ' font.
        If lblCheck.Text.EndsWith("available!]") Then
            lblCheck.Font = lblVersion.Font
        Else
            lblCheck.Font = lblURL.Font
        End If
    End Sub

    Private Sub lbl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbleMailDrasaRex.Click, lblURLDrasaRex.Click
        ' Comportamento del clic sull'eMail e sull'URL
        If Strings.Mid(sender.ToString(), 35).StartsWith("http://") Then
            BrowserClipboard(Strings.Mid(sender.ToString(), 35) & "#" & My.Application.Info.ProductName)
        Else
            BrowserClipboard(Strings.Mid(sender.ToString(), 35))
        End If
    End Sub

    Private Sub picLicence_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picLicence.Click
        ' Comportamento del clic sulla licenza
        BrowserClipboard("http://creativecommons.org/licenses/by-nc-nd/4.0/")
    End Sub

    Private Sub picLicence_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles picLicence.MouseEnter
        ' ErrorImage serves as the hover picture and InitialImage as the normal one, swapped on
        ' enter and leave.
        picLicence.Image = Me.picLicence.ErrorImage
    End Sub

    Private Sub picLicence_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles picLicence.MouseLeave
        picLicence.Image = Me.picLicence.InitialImage
    End Sub

    Private Sub picLicence_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles picLicence.Resize
        ' Reimposta le coordinate della licenza
        picLicence.Left = Me.lbleMailDrasaRex.Left + Me.lbleMailDrasaRex.Width - 4 - picLicence.Width
        ' The picture is right-aligned 4 pixels inside the e-mail label's right edge; at its
        ' initial image height it lines up with lblVersion's top, otherwise it sits 15 pixels
        ' higher.
        If picLicence.Height = Me.picLicence.InitialImage.Height Then
            picLicence.Top = Me.lblVersion.Top
        Else
            picLicence.Top = Me.lblVersion.Top - 15
        End If
    End Sub

    Private Sub tmrCheck_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrCheck.Tick
        ' Polling from the timer keeps all control access on the UI thread while the worker only
        ' writes the field.
        Me.lblCheck.Text = CheckResult
    End Sub
End Class
