<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class TextBoxEx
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
        Me.Txt = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'Lab
        '
        Me.Lab.BackColor = System.Drawing.Color.Transparent
        Me.Lab.Location = New System.Drawing.Point(0, 0)
        Me.Lab.Name = "Lab"
        Me.Lab.Size = New System.Drawing.Size(100, 20)
        Me.Lab.TabIndex = 1
        Me.Lab.Text = "Label1"
        Me.Lab.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Txt
        '
        Me.Txt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Txt.Location = New System.Drawing.Point(101, 0)
        Me.Txt.Name = "Txt"
        Me.Txt.Size = New System.Drawing.Size(150, 20)
        Me.Txt.TabIndex = 0
        '
        'TextBoxEx
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.Txt)
        Me.Controls.Add(Me.Lab)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.Name = "TextBoxEx"
        Me.Size = New System.Drawing.Size(251, 21)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Lab As Label
    Friend WithEvents Txt As TextBox
End Class
