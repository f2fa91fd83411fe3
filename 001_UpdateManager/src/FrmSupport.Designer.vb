<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSupport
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
        Me.PanBottom = New System.Windows.Forms.Panel()
        Me.ButExTroubleReport = New ButtonEx()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.ButExClose = New ButtonEx()
        Me.PanBar = New System.Windows.Forms.Panel()
        Me.GbxFiles = New System.Windows.Forms.GroupBox()
        Me.LabFiles = New System.Windows.Forms.Label()
        Me.LsvExFiles = New ListViewEx()
        Me.GbxPeriod = New System.Windows.Forms.GroupBox()
        Me.LabPeriod = New System.Windows.Forms.Label()
        Me.GbxBulletins = New System.Windows.Forms.GroupBox()
        Me.WebBroExBulletins = New WebBrowserEx()
        Me.PanBottom.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GbxFiles.SuspendLayout()
        Me.GbxPeriod.SuspendLayout()
        Me.GbxBulletins.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanBottom
        '
        Me.PanBottom.Controls.Add(Me.ButExTroubleReport)
        Me.PanBottom.Controls.Add(Me.TableLayoutPanel1)
        Me.PanBottom.Controls.Add(Me.PanBar)
        Me.PanBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanBottom.Location = New System.Drawing.Point(0, 385)
        Me.PanBottom.Name = "PanBottom"
        Me.PanBottom.Size = New System.Drawing.Size(878, 40)
        Me.PanBottom.TabIndex = 100
        '
        'ButExTroubleReport
        '
        Me.ButExTroubleReport.Location = New System.Drawing.Point(5, 7)
        Me.ButExTroubleReport.Name = "ButExTroubleReport"
        Me.ButExTroubleReport.Size = New System.Drawing.Size(159, 27)
        Me.ButExTroubleReport.TabIndex = 11
        Me.ButExTroubleReport.Text = "Create a Trouble Report"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.AutoSize = True
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.ButExClose, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(713, 4)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(162, 33)
        Me.TableLayoutPanel1.TabIndex = 10
        '
        'ButExClose
        '
        Me.ButExClose.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ButExClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButExClose.Location = New System.Drawing.Point(84, 3)
        Me.ButExClose.Name = "ButExClose"
        Me.ButExClose.Size = New System.Drawing.Size(75, 27)
        Me.ButExClose.TabIndex = 1
        Me.ButExClose.Text = "Close"
        '
        'PanBar
        '
        Me.PanBar.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanBar.Location = New System.Drawing.Point(0, 0)
        Me.PanBar.Name = "PanBar"
        Me.PanBar.Size = New System.Drawing.Size(100, 4)
        Me.PanBar.TabIndex = 9
        '
        'GbxFiles
        '
        Me.GbxFiles.Controls.Add(Me.LabFiles)
        Me.GbxFiles.Controls.Add(Me.LsvExFiles)
        Me.GbxFiles.Location = New System.Drawing.Point(481, 237)
        Me.GbxFiles.Name = "GbxFiles"
        Me.GbxFiles.Size = New System.Drawing.Size(391, 142)
        Me.GbxFiles.TabIndex = 102
        Me.GbxFiles.TabStop = False
        Me.GbxFiles.Text = "These files need to be updated:"
        '
        'LabFiles
        '
        Me.LabFiles.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabFiles.AutoSize = True
        Me.LabFiles.Location = New System.Drawing.Point(6, 121)
        Me.LabFiles.Name = "LabFiles"
        Me.LabFiles.Size = New System.Drawing.Size(275, 13)
        Me.LabFiles.TabIndex = 103
        Me.LabFiles.Text = "Run Update Manager to automatically update these files."
        '
        'LsvExFiles
        '
        Me.LsvExFiles.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LsvExFiles.CheckboxFromSelected = False
        Me.LsvExFiles.CheckboxStyle = ListViewEx.EnumCheckboxStyle.None
        Me.LsvExFiles.FullRowSelect = True
        Me.LsvExFiles.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.LsvExFiles.HideSelection = False
        Me.LsvExFiles.Initialized = False
        Me.LsvExFiles.LabelWrap = False
        Me.LsvExFiles.Location = New System.Drawing.Point(6, 19)
        Me.LsvExFiles.MultiSelect = False
        Me.LsvExFiles.Name = "LsvExFiles"
        Me.LsvExFiles.ReportEndOfPage = False
        Me.LsvExFiles.ReportFromContent = False
        Me.LsvExFiles.Size = New System.Drawing.Size(379, 99)
        Me.LsvExFiles.TabIndex = 101
        Me.LsvExFiles.Text = "ListViewEx"
        Me.LsvExFiles.UseCompatibleStateImageBehavior = False
        Me.LsvExFiles.View = System.Windows.Forms.View.Details
        '
        'GbxPeriod
        '
        Me.GbxPeriod.Controls.Add(Me.LabPeriod)
        Me.GbxPeriod.Location = New System.Drawing.Point(8, 237)
        Me.GbxPeriod.Name = "GbxPeriod"
        Me.GbxPeriod.Size = New System.Drawing.Size(467, 142)
        Me.GbxPeriod.TabIndex = 104
        Me.GbxPeriod.TabStop = False
        Me.GbxPeriod.Text = "Support period"
        '
        'LabPeriod
        '
        Me.LabPeriod.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabPeriod.Location = New System.Drawing.Point(6, 20)
        Me.LabPeriod.Name = "LabPeriod"
        Me.LabPeriod.Size = New System.Drawing.Size(455, 115)
        Me.LabPeriod.TabIndex = 0
        Me.LabPeriod.Text = "Label1"
        '
        'GbxBulletins
        '
        Me.GbxBulletins.Controls.Add(Me.WebBroExBulletins)
        Me.GbxBulletins.Location = New System.Drawing.Point(5, 5)
        Me.GbxBulletins.Name = "GbxBulletins"
        Me.GbxBulletins.Size = New System.Drawing.Size(867, 226)
        Me.GbxBulletins.TabIndex = 105
        Me.GbxBulletins.TabStop = False
        Me.GbxBulletins.Text = "Bulletins"
        '
        'WebBroExBulletins
        '
        Me.WebBroExBulletins.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.WebBroExBulletins.Location = New System.Drawing.Point(5, 16)
        Me.WebBroExBulletins.Name = "WebBroExBulletins"
        Me.WebBroExBulletins.ShowLoadingMessage = False
        Me.WebBroExBulletins.Size = New System.Drawing.Size(856, 204)
        Me.WebBroExBulletins.TabIndex = 0
        '
        'FrmSupport
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(878, 425)
        Me.Controls.Add(Me.GbxBulletins)
        Me.Controls.Add(Me.GbxPeriod)
        Me.Controls.Add(Me.GbxFiles)
        Me.Controls.Add(Me.PanBottom)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmSupport"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Support Center"
        Me.PanBottom.ResumeLayout(False)
        Me.PanBottom.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.GbxFiles.ResumeLayout(False)
        Me.GbxFiles.PerformLayout()
        Me.GbxPeriod.ResumeLayout(False)
        Me.GbxBulletins.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanBottom As System.Windows.Forms.Panel
    Friend WithEvents ButExTroubleReport As ButtonEx
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ButExClose As ButtonEx
    Friend WithEvents PanBar As System.Windows.Forms.Panel
    Friend WithEvents LsvExFiles As ListViewEx
    Friend WithEvents GbxFiles As System.Windows.Forms.GroupBox
    Friend WithEvents LabFiles As System.Windows.Forms.Label
    Friend WithEvents GbxPeriod As System.Windows.Forms.GroupBox
    Friend WithEvents LabPeriod As System.Windows.Forms.Label
    Friend WithEvents GbxBulletins As System.Windows.Forms.GroupBox
    Friend WithEvents WebBroExBulletins As WebBrowserEx
End Class
