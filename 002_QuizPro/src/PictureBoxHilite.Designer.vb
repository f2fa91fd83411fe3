<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class PictureBoxHilite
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
        Me.PanText = New System.Windows.Forms.Panel()
        Me.PicText = New System.Windows.Forms.PictureBox()
        Me.VscManual = New System.Windows.Forms.VScrollBar()
        Me.PanText.SuspendLayout()
        CType(Me.PicText, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanText
        '
        Me.PanText.Controls.Add(Me.PicText)
        Me.PanText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanText.Location = New System.Drawing.Point(0, 0)
        Me.PanText.Name = "PanText"
        Me.PanText.Size = New System.Drawing.Size(353, 150)
        Me.PanText.TabIndex = 0
        '
        'PicText
        '
        Me.PicText.Location = New System.Drawing.Point(0, 0)
        Me.PicText.Name = "PicText"
        Me.PicText.Size = New System.Drawing.Size(348, 150)
        Me.PicText.TabIndex = 0
        Me.PicText.TabStop = False
        '
        'VscManual
        '
        Me.VscManual.Dock = System.Windows.Forms.DockStyle.Right
        Me.VscManual.Location = New System.Drawing.Point(353, 0)
        Me.VscManual.Maximum = 0
        Me.VscManual.Name = "VscManual"
        Me.VscManual.Size = New System.Drawing.Size(17, 150)
        Me.VscManual.TabIndex = 1
        '
        'PictureBoxHilite
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.PanText)
        Me.Controls.Add(Me.VscManual)
        Me.Name = "PictureBoxHilite"
        Me.Size = New System.Drawing.Size(370, 150)
        Me.PanText.ResumeLayout(False)
        CType(Me.PicText, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PanText As Panel
    Friend WithEvents PicText As PictureBox
    Friend WithEvents VscManual As VScrollBar
End Class
