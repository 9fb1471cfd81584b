<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmZoom
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmZoom))
        Me.tmrZoom = New System.Windows.Forms.Timer(Me.components)
        Me.cmdAbout = New System.Windows.Forms.Button()
        Me.cboRatio = New System.Windows.Forms.ComboBox()
        Me.chkOnTop = New System.Windows.Forms.CheckBox()
        Me.picZoom = New System.Windows.Forms.PictureBox()
        Me.lblRatio = New System.Windows.Forms.Label()
        Me.lblZoom = New System.Windows.Forms.Label()
        CType(Me.picZoom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tmrZoom
        '
        Me.tmrZoom.Interval = 42
        '
        'cmdAbout
        '
        Me.cmdAbout.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdAbout.Cursor = System.Windows.Forms.Cursors.Help
        Me.cmdAbout.Image = CType(resources.GetObject("cmdAbout.Image"), System.Drawing.Image)
        Me.cmdAbout.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdAbout.Location = New System.Drawing.Point(3, 345)
        Me.cmdAbout.Name = "cmdAbout"
        Me.cmdAbout.Size = New System.Drawing.Size(81, 23)
        Me.cmdAbout.TabIndex = 3
        Me.cmdAbout.Text = "&About... "
        Me.cmdAbout.UseVisualStyleBackColor = True
        '
        'cboRatio
        '
        Me.cboRatio.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cboRatio.FormattingEnabled = True
        Me.cboRatio.Items.AddRange(New Object() {"0.5", "0.7", "1", "1.4", "2", "3", "4", "6", "8", "12", "16", "24", "32", "48", "64"})
        Me.cboRatio.Location = New System.Drawing.Point(36, 305)
        Me.cboRatio.MaxLength = 4
        Me.cboRatio.Name = "cboRatio"
        Me.cboRatio.Size = New System.Drawing.Size(47, 21)
        Me.cboRatio.TabIndex = 1
        '
        'chkOnTop
        '
        Me.chkOnTop.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkOnTop.AutoSize = True
        Me.chkOnTop.Location = New System.Drawing.Point(4, 328)
        Me.chkOnTop.Name = "chkOnTop"
        Me.chkOnTop.Size = New System.Drawing.Size(86, 17)
        Me.chkOnTop.TabIndex = 2
        Me.chkOnTop.Text = "&Stay On Top"
        Me.chkOnTop.UseVisualStyleBackColor = True
        '
        'picZoom
        '
        Me.picZoom.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picZoom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picZoom.Cursor = System.Windows.Forms.Cursors.Cross
        Me.picZoom.ErrorImage = CType(resources.GetObject("picZoom.ErrorImage"), System.Drawing.Image)
        Me.picZoom.Location = New System.Drawing.Point(-1, -1)
        Me.picZoom.Margin = New System.Windows.Forms.Padding(0)
        Me.picZoom.Name = "picZoom"
        Me.picZoom.Size = New System.Drawing.Size(482, 302)
        Me.picZoom.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picZoom.TabIndex = 3
        Me.picZoom.TabStop = False
        '
        'lblRatio
        '
        Me.lblRatio.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblRatio.AutoSize = True
        Me.lblRatio.Location = New System.Drawing.Point(1, 308)
        Me.lblRatio.Name = "lblRatio"
        Me.lblRatio.Size = New System.Drawing.Size(35, 13)
        Me.lblRatio.TabIndex = 0
        Me.lblRatio.Text = "&Ratio:"
        '
        'lblZoom
        '
        Me.lblZoom.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblZoom.BackColor = System.Drawing.SystemColors.Info
        Me.lblZoom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblZoom.ForeColor = System.Drawing.SystemColors.InfoText
        Me.lblZoom.Location = New System.Drawing.Point(87, 305)
        Me.lblZoom.Margin = New System.Windows.Forms.Padding(0)
        Me.lblZoom.Name = "lblZoom"
        Me.lblZoom.Size = New System.Drawing.Size(389, 62)
        Me.lblZoom.TabIndex = 4
        Me.lblZoom.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'frmZoom
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(480, 371)
        Me.Controls.Add(Me.lblZoom)
        Me.Controls.Add(Me.cboRatio)
        Me.Controls.Add(Me.lblRatio)
        Me.Controls.Add(Me.picZoom)
        Me.Controls.Add(Me.chkOnTop)
        Me.Controls.Add(Me.cmdAbout)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(149, 149)
        Me.Name = "frmZoom"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        CType(Me.picZoom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tmrZoom As System.Windows.Forms.Timer
    Friend WithEvents cmdAbout As System.Windows.Forms.Button
    Friend WithEvents cboRatio As System.Windows.Forms.ComboBox
    Friend WithEvents chkOnTop As System.Windows.Forms.CheckBox
    Friend WithEvents picZoom As System.Windows.Forms.PictureBox
    Friend WithEvents lblRatio As System.Windows.Forms.Label
    Friend WithEvents lblZoom As System.Windows.Forms.Label

End Class
