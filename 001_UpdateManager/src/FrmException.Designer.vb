<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmException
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.ButExOk = New ButtonEx()
        Me.ButExCancel = New ButtonEx()
        Me.PanBar = New System.Windows.Forms.Panel()
        Me.TxtExName = New TextBoxEx()
        Me.TxtExEmail = New TextBoxEx()
        Me.LabDescription = New System.Windows.Forms.Label()
        Me.TxtDescription = New System.Windows.Forms.TextBox()
        Me.LabReport = New System.Windows.Forms.Label()
        Me.TxtReport = New System.Windows.Forms.TextBox()
        Me.PanBottom.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanBottom
        '
        Me.PanBottom.Controls.Add(Me.TableLayoutPanel1)
        Me.PanBottom.Controls.Add(Me.PanBar)
        Me.PanBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanBottom.Location = New System.Drawing.Point(0, 440)
        Me.PanBottom.Name = "PanBottom"
        Me.PanBottom.Size = New System.Drawing.Size(600, 40)
        Me.PanBottom.TabIndex = 100
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.AutoSize = True
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.ButExOk, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.ButExCancel, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(355, 4)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(242, 33)
        Me.TableLayoutPanel1.TabIndex = 10
        '
        'ButExOk
        '
        Me.ButExOk.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ButExOk.Location = New System.Drawing.Point(3, 3)
        Me.ButExOk.Name = "ButExOk"
        Me.ButExOk.Size = New System.Drawing.Size(115, 27)
        Me.ButExOk.TabIndex = 0
        Me.ButExOk.Text = "Send Report"
        '
        'ButExCancel
        '
        Me.ButExCancel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ButExCancel.Location = New System.Drawing.Point(124, 3)
        Me.ButExCancel.Name = "ButExCancel"
        Me.ButExCancel.Size = New System.Drawing.Size(115, 27)
        Me.ButExCancel.TabIndex = 1
        Me.ButExCancel.Text = "Cancel"
        '
        'PanBar
        '
        Me.PanBar.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanBar.Location = New System.Drawing.Point(0, 0)
        Me.PanBar.Name = "PanBar"
        Me.PanBar.Size = New System.Drawing.Size(100, 4)
        Me.PanBar.TabIndex = 9
        '
        'TxtExName
        '
        Me.TxtExName.LabText = "Your name:"
        Me.TxtExName.LabWidth = 100
        Me.TxtExName.Location = New System.Drawing.Point(8, 8)
        Me.TxtExName.Name = "TxtExName"
        Me.TxtExName.Size = New System.Drawing.Size(584, 21)
        Me.TxtExName.TabIndex = 1
        '
        'TxtExEmail
        '
        Me.TxtExEmail.LabText = "Your email:"
        Me.TxtExEmail.LabWidth = 100
        Me.TxtExEmail.Location = New System.Drawing.Point(8, 34)
        Me.TxtExEmail.Name = "TxtExEmail"
        Me.TxtExEmail.Size = New System.Drawing.Size(584, 21)
        Me.TxtExEmail.TabIndex = 2
        '
        'LabDescription
        '
        Me.LabDescription.AutoSize = True
        Me.LabDescription.Location = New System.Drawing.Point(8, 64)
        Me.LabDescription.Name = "LabDescription"
        Me.LabDescription.Size = New System.Drawing.Size(330, 13)
        Me.LabDescription.TabIndex = 3
        Me.LabDescription.Text = "Describe the problem and what you were doing when it happened:"
        '
        'TxtDescription
        '
        Me.TxtDescription.Location = New System.Drawing.Point(8, 82)
        Me.TxtDescription.Multiline = True
        Me.TxtDescription.Name = "TxtDescription"
        Me.TxtDescription.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TxtDescription.Size = New System.Drawing.Size(584, 90)
        Me.TxtDescription.TabIndex = 4
        '
        'LabReport
        '
        Me.LabReport.AutoSize = True
        Me.LabReport.Location = New System.Drawing.Point(8, 180)
        Me.LabReport.Name = "LabReport"
        Me.LabReport.Size = New System.Drawing.Size(170, 13)
        Me.LabReport.TabIndex = 5
        Me.LabReport.Text = "This report is sent with it:"
        '
        'TxtReport
        '
        Me.TxtReport.Location = New System.Drawing.Point(8, 198)
        Me.TxtReport.Multiline = True
        Me.TxtReport.Name = "TxtReport"
        Me.TxtReport.ReadOnly = True
        Me.TxtReport.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TxtReport.Size = New System.Drawing.Size(584, 234)
        Me.TxtReport.TabIndex = 6
        Me.TxtReport.WordWrap = False
        '
        'FrmException
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(600, 480)
        Me.Controls.Add(Me.TxtReport)
        Me.Controls.Add(Me.LabReport)
        Me.Controls.Add(Me.TxtDescription)
        Me.Controls.Add(Me.LabDescription)
        Me.Controls.Add(Me.TxtExEmail)
        Me.Controls.Add(Me.TxtExName)
        Me.Controls.Add(Me.PanBottom)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmException"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Trouble Report"
        Me.PanBottom.ResumeLayout(False)
        Me.PanBottom.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PanBottom As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ButExOk As ButtonEx
    Friend WithEvents ButExCancel As ButtonEx
    Friend WithEvents PanBar As System.Windows.Forms.Panel
    Friend WithEvents TxtExName As TextBoxEx
    Friend WithEvents TxtExEmail As TextBoxEx
    Friend WithEvents LabDescription As System.Windows.Forms.Label
    Friend WithEvents TxtDescription As System.Windows.Forms.TextBox
    Friend WithEvents LabReport As System.Windows.Forms.Label
    Friend WithEvents TxtReport As System.Windows.Forms.TextBox
End Class
