<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WebBrowserEx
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
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PanMain = New System.Windows.Forms.Panel()
        Me.LabLoading = New System.Windows.Forms.Label()
        Me.WebBro = New System.Windows.Forms.WebBrowser()
        Me.PanMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanMain
        '
        Me.PanMain.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.PanMain.Controls.Add(Me.WebBro)
        Me.PanMain.Controls.Add(Me.LabLoading)
        Me.PanMain.Location = New System.Drawing.Point(0, 0)
        Me.PanMain.Name = "PanMain"
        Me.PanMain.Size = New System.Drawing.Size(200, 100)
        Me.PanMain.TabIndex = 0
        '
        'LabLoading
        '
        Me.LabLoading.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.LabLoading.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabLoading.Location = New System.Drawing.Point(5, 6)
        Me.LabLoading.Name = "LabLoading"
        Me.LabLoading.Size = New System.Drawing.Size(190, 89)
        Me.LabLoading.TabIndex = 0
        Me.LabLoading.Text = "Loading..."
        Me.LabLoading.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'WebBro
        '
        Me.WebBro.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.WebBro.Location = New System.Drawing.Point(0, 0)
        Me.WebBro.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBro.Name = "WebBro"
        Me.WebBro.Size = New System.Drawing.Size(200, 100)
        Me.WebBro.TabIndex = 1
        '
        'WebBrowserEx
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.PanMain)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.Name = "WebBrowserEx"
        Me.Size = New System.Drawing.Size(200, 100)
        Me.PanMain.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PanMain As Panel
    Friend WithEvents LabLoading As Label
    Friend WithEvents WebBro As WebBrowser
End Class
