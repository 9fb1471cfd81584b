Namespace My
    ' The application framework starts here and shows frmZoom as the main form.
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Zoom.frmZoom
        End Sub
    End Class
End Namespace
