Namespace RemoveItems
Partial Class Removals
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents InstructionLabel As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents FolderProgress As System.Windows.Forms.ProgressBar
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.InstructionLabel = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.FolderProgress = New System.Windows.Forms.ProgressBar()
        Me.SuspendLayout()
        '
        'InstructionLabel
        '
        Me.InstructionLabel.BackColor = System.Drawing.Color.White
        Me.InstructionLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.InstructionLabel.Location = New System.Drawing.Point(4, 2)
        Me.InstructionLabel.Name = "Label1"
        Me.InstructionLabel.Size = New System.Drawing.Size(192, 110)
        Me.InstructionLabel.TabIndex = 0
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.SystemColors.Control
        Me.Button1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button1.Location = New System.Drawing.Point(82, 136)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(36, 24)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "OK"
        '
        'FolderProgress
        '
        Me.FolderProgress.Location = New System.Drawing.Point(16, 120)
        Me.FolderProgress.Name = "FolderProgress"
        Me.FolderProgress.Size = New System.Drawing.Size(168, 10)
        Me.FolderProgress.Step = 100
        Me.FolderProgress.TabIndex = 2
        Me.FolderProgress.Visible = False
        '
        'Removals
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(224, Byte), CType(192, Byte))
        Me.ClientSize = New System.Drawing.Size(200, 170)
        Me.ControlBox = False
        Me.Controls.Add(Me.FolderProgress)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.InstructionLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(206, 176)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(206, 176)
        Me.Name = "Removals"
        Me.ShowInTaskbar = False
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
