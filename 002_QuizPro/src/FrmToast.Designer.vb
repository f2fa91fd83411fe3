<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmToast
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.LabTitle = New System.Windows.Forms.Label()
        Me.LabMessages = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'LabTitle
        '
        Me.LabTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabTitle.Location = New System.Drawing.Point(0, 0)
        Me.LabTitle.Name = "LabTitle"
        Me.LabTitle.Size = New System.Drawing.Size(300, 30)
        Me.LabTitle.TabIndex = 0
        Me.LabTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabMessages
        '
        Me.LabMessages.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabMessages.Location = New System.Drawing.Point(0, 30)
        Me.LabMessages.Name = "LabMessages"
        Me.LabMessages.Size = New System.Drawing.Size(300, 70)
        Me.LabMessages.TabIndex = 1
        Me.LabMessages.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FrmToast
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.LightYellow
        Me.ClientSize = New System.Drawing.Size(300, 100)
        Me.Controls.Add(Me.LabMessages)
        Me.Controls.Add(Me.LabTitle)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "FrmToast"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents LabTitle As Label
    Friend WithEvents LabMessages As Label
End Class
