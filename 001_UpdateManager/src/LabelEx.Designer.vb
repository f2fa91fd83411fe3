Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LabelEx
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
    Private components As IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Lab = New System.Windows.Forms.Label()
        Me.LabTitle = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Lab
        '
        Me.Lab.Location = New System.Drawing.Point(101, 0)
        Me.Lab.Name = "Lab"
        Me.Lab.Size = New System.Drawing.Size(148, 20)
        Me.Lab.TabIndex = 5
        Me.Lab.Text = "Lab"
        Me.Lab.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabTitle
        '
        Me.LabTitle.Location = New System.Drawing.Point(0, 0)
        Me.LabTitle.Name = "LabTitle"
        Me.LabTitle.Size = New System.Drawing.Size(100, 20)
        Me.LabTitle.TabIndex = 4
        Me.LabTitle.Text = "LabTitle"
        Me.LabTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelEx
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.Lab)
        Me.Controls.Add(Me.LabTitle)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.Name = "LabelEx"
        Me.Size = New System.Drawing.Size(250, 21)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Lab As System.Windows.Forms.Label
    Friend WithEvents LabTitle As System.Windows.Forms.Label

End Class
