<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ComboBoxEx
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.Lab = New System.Windows.Forms.Label()
        Me.Cbo = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'Lab
        '
        Me.Lab.BackColor = System.Drawing.Color.Transparent
        Me.Lab.Location = New System.Drawing.Point(0, 0)
        Me.Lab.Name = "Lab"
        Me.Lab.Size = New System.Drawing.Size(100, 21)
        Me.Lab.TabIndex = 1
        Me.Lab.Text = "Label1"
        Me.Lab.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Cbo
        '
        Me.Cbo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cbo.Location = New System.Drawing.Point(101, 0)
        Me.Cbo.Name = "Cbo"
        Me.Cbo.Size = New System.Drawing.Size(150, 21)
        Me.Cbo.TabIndex = 0
        '
        'ComboBoxEx
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.Cbo)
        Me.Controls.Add(Me.Lab)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.Name = "ComboBoxEx"
        Me.Size = New System.Drawing.Size(251, 21)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Lab As Label
    Friend WithEvents Cbo As ComboBox
End Class
