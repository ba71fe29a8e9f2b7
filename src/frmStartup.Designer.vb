Partial Class frmStartup
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblHelp As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblHelp = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblHelp
        '
        Me.lblHelp.Location = New System.Drawing.Point(8, 8)
        Me.lblHelp.Name = "lblHelp"
        Me.lblHelp.Size = New System.Drawing.Size(336, 168)
        Me.lblHelp.TabIndex = 0
        Me.lblHelp.Text = "Welcome to Photo Stacker." & vbCrLf & vbCrLf & _
            "1. Browse... chooses the folder of pictures (JPEG files)." & vbCrLf & _
            "2. Count and Size set how many pictures are stacked and how large." & vbCrLf & _
            "3. Pick a background: a colour, a tile from the list, or a photo." & vbCrLf & _
            "4. Refresh shows a preview of the layout." & vbCrLf & _
            "5. Generate stacks the pictures and makes the result your wallpaper." & vbCrLf & _
            "6. Export... saves the wallpaper as a JPEG."
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOK.Location = New System.Drawing.Point(282, 184)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(62, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        '
        'frmStartup
        '
        Me.AcceptButton = Me.btnOK
        Me.ClientSize = New System.Drawing.Size(352, 216)
        Me.Controls.Add(Me.lblHelp)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmStartup"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Photo Stacker"
        Me.ResumeLayout(False)

    End Sub

End Class
