<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmStart
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmStart))
        Me.LabWarningTitle = New System.Windows.Forms.Label()
        Me.LabWarning = New System.Windows.Forms.Label()
        Me.Iml16x16 = New System.Windows.Forms.ImageList(Me.components)
        Me.PanBottom = New System.Windows.Forms.Panel()
        Me.ButExTroubleReport = New ButtonEx()
        Me.ButExReset = New ButtonEx()
        Me.ButExTest = New ButtonEx()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.ButExCancel = New ButtonEx()
        Me.ButExOk = New ButtonEx()
        Me.PanBar = New System.Windows.Forms.Panel()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabelMessage = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar()
        Me.ToolStripStatusLabelProgress = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LabAdministrator = New System.Windows.Forms.Label()
        Me.Announcements1 = New UpdateManager.Announcements()
        Me.PanBottom.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'LabWarningTitle
        '
        Me.LabWarningTitle.AutoSize = True
        Me.LabWarningTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 27.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabWarningTitle.ForeColor = System.Drawing.Color.Red
        Me.LabWarningTitle.Location = New System.Drawing.Point(12, 241)
        Me.LabWarningTitle.Name = "LabWarningTitle"
        Me.LabWarningTitle.Size = New System.Drawing.Size(162, 31)
        Me.LabWarningTitle.TabIndex = 9
        Me.LabWarningTitle.Text = "WARNING:"
        '
        'LabWarning
        '
        Me.LabWarning.Font = New System.Drawing.Font("Microsoft Sans Serif", 19.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabWarning.Location = New System.Drawing.Point(170, 248)
        Me.LabWarning.Name = "LabWarning"
        Me.LabWarning.Size = New System.Drawing.Size(566, 58)
        Me.LabWarning.TabIndex = 10
        Me.LabWarning.Text = "YOUR FILES CANNOT BE UPDATED IF THEY ARE IN USE. YOU MUST CLOSE ALL OTHER PROGRAM" &
    "S NOW."
        '
        'Iml16x16
        '
        Me.Iml16x16.ImageStream = CType(resources.GetObject("Iml16x16.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.Iml16x16.TransparentColor = System.Drawing.Color.Magenta
        Me.Iml16x16.Images.SetKeyName(0, "UpdateManager.bmp")
        '
        'PanBottom
        '
        Me.PanBottom.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanBottom.Controls.Add(Me.ButExTroubleReport)
        Me.PanBottom.Controls.Add(Me.ButExReset)
        Me.PanBottom.Controls.Add(Me.ButExTest)
        Me.PanBottom.Controls.Add(Me.TableLayoutPanel1)
        Me.PanBottom.Controls.Add(Me.PanBar)
        Me.PanBottom.Location = New System.Drawing.Point(0, 361)
        Me.PanBottom.Name = "PanBottom"
        Me.PanBottom.Size = New System.Drawing.Size(743, 40)
        Me.PanBottom.TabIndex = 24
        '
        'ButExTroubleReport
        '
        Me.ButExTroubleReport.Location = New System.Drawing.Point(210, 7)
        Me.ButExTroubleReport.Name = "ButExTroubleReport"
        Me.ButExTroubleReport.Size = New System.Drawing.Size(159, 27)
        Me.ButExTroubleReport.TabIndex = 12
        Me.ButExTroubleReport.Text = "Create a Trouble Report"
        '
        'ButExReset
        '
        Me.ButExReset.AutoSize = True
        Me.ButExReset.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButExReset.Location = New System.Drawing.Point(3, 7)
        Me.ButExReset.Name = "ButExReset"
        Me.ButExReset.Size = New System.Drawing.Size(97, 27)
        Me.ButExReset.TabIndex = 1
        Me.ButExReset.Text = "&Reset"
        Me.ButExReset.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ButExReset.UseVisualStyleBackColor = True
        '
        'ButExTest
        '
        Me.ButExTest.AutoSize = True
        Me.ButExTest.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButExTest.Location = New System.Drawing.Point(106, 7)
        Me.ButExTest.Name = "ButExTest"
        Me.ButExTest.Size = New System.Drawing.Size(98, 27)
        Me.ButExTest.TabIndex = 2
        Me.ButExTest.Text = "&Test Internet"
        Me.ButExTest.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ButExTest.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.AutoSize = True
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 60.57692!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 39.42308!))
        Me.TableLayoutPanel1.Controls.Add(Me.ButExCancel, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.ButExOk, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(492, 4)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(248, 33)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'ButExCancel
        '
        Me.ButExCancel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ButExCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButExCancel.Location = New System.Drawing.Point(161, 3)
        Me.ButExCancel.Name = "ButExCancel"
        Me.ButExCancel.Size = New System.Drawing.Size(75, 27)
        Me.ButExCancel.TabIndex = 1
        Me.ButExCancel.Text = "Cancel"
        '
        'ButExOk
        '
        Me.ButExOk.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ButExOk.Location = New System.Drawing.Point(3, 3)
        Me.ButExOk.Name = "ButExOk"
        Me.ButExOk.Size = New System.Drawing.Size(144, 27)
        Me.ButExOk.TabIndex = 0
        Me.ButExOk.Text = "OK"
        '
        'PanBar
        '
        Me.PanBar.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanBar.Location = New System.Drawing.Point(0, 0)
        Me.PanBar.Name = "PanBar"
        Me.PanBar.Size = New System.Drawing.Size(100, 4)
        Me.PanBar.TabIndex = 9
        '
        'StatusStrip1
        '
        Me.StatusStrip1.AutoSize = False
        Me.StatusStrip1.BackColor = System.Drawing.Color.SteelBlue
        Me.StatusStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabelMessage, Me.ToolStripProgressBar1, Me.ToolStripStatusLabelProgress})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 401)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(743, 25)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 35
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabelMessage
        '
        Me.ToolStripStatusLabelMessage.ForeColor = System.Drawing.Color.White
        Me.ToolStripStatusLabelMessage.Name = "ToolStripStatusLabelMessage"
        Me.ToolStripStatusLabelMessage.Size = New System.Drawing.Size(53, 20)
        Me.ToolStripStatusLabelMessage.Text = "Message"
        '
        'ToolStripProgressBar1
        '
        Me.ToolStripProgressBar1.Name = "ToolStripProgressBar1"
        Me.ToolStripProgressBar1.Size = New System.Drawing.Size(100, 19)
        Me.ToolStripProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        '
        'ToolStripStatusLabelProgress
        '
        Me.ToolStripStatusLabelProgress.ForeColor = System.Drawing.Color.White
        Me.ToolStripStatusLabelProgress.Name = "ToolStripStatusLabelProgress"
        Me.ToolStripStatusLabelProgress.Size = New System.Drawing.Size(52, 20)
        Me.ToolStripStatusLabelProgress.Text = "Progress"
        '
        'LabAdministrator
        '
        Me.LabAdministrator.Font = New System.Drawing.Font("Microsoft Sans Serif", 19.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabAdministrator.Location = New System.Drawing.Point(170, 306)
        Me.LabAdministrator.Name = "LabAdministrator"
        Me.LabAdministrator.Size = New System.Drawing.Size(566, 58)
        Me.LabAdministrator.TabIndex = 14
        Me.LabAdministrator.Text = "YOU MUST HAVE AN ADMINISTRATOR ACCOUNT TO RUN UPDATE MANAGER."
        '
        'Announcements1
        '
        Me.Announcements1.AutoSize = True
        Me.Announcements1.Location = New System.Drawing.Point(5, 7)
        Me.Announcements1.Name = "Announcements1"
        Me.Announcements1.Size = New System.Drawing.Size(735, 204)
        Me.Announcements1.TabIndex = 109
        '
        'FrmStart
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(743, 426)
        Me.Controls.Add(Me.Announcements1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.PanBottom)
        Me.Controls.Add(Me.LabAdministrator)
        Me.Controls.Add(Me.LabWarning)
        Me.Controls.Add(Me.LabWarningTitle)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmStart"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Update Manager"
        Me.PanBottom.ResumeLayout(False)
        Me.PanBottom.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LabWarningTitle As Label
    Friend WithEvents LabWarning As Label
    Friend WithEvents Iml16x16 As ImageList
    Friend WithEvents PanBottom As Panel
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents ButExOk As ButtonEx
    Friend WithEvents ButExCancel As ButtonEx
    Friend WithEvents PanBar As Panel
    Friend WithEvents ButExTest As ButtonEx
    Friend WithEvents ButExReset As ButtonEx
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents ToolStripStatusLabelMessage As ToolStripStatusLabel
    Friend WithEvents ToolStripProgressBar1 As ToolStripProgressBar
    Friend WithEvents ToolStripStatusLabelProgress As ToolStripStatusLabel
    Friend WithEvents LabAdministrator As Label
    Friend WithEvents ButExTroubleReport As ButtonEx
    Friend WithEvents Announcements1 As Announcements
End Class
