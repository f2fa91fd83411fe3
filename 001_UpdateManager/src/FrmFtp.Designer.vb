<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmFtp
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LsvExFile = New ListViewEx()
        Me.PanBottom = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.ButExOk = New ButtonEx()
        Me.ButExCancel = New ButtonEx()
        Me.PanBar = New System.Windows.Forms.Panel()
        Me.PanBottom.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'LsvExFile
        '
        Me.LsvExFile.CheckBoxes = True
        Me.LsvExFile.CheckboxFromSelected = False
        Me.LsvExFile.CheckboxStyle = ListViewEx.EnumCheckboxStyle.None
        Me.LsvExFile.FullRowSelect = True
        Me.LsvExFile.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.LsvExFile.HideSelection = False
        Me.LsvExFile.Initialized = False
        Me.LsvExFile.LabelWrap = False
        Me.LsvExFile.Location = New System.Drawing.Point(5, 5)
        Me.LsvExFile.MultiSelect = False
        Me.LsvExFile.Name = "LsvExFile"
        Me.LsvExFile.ReportEndOfPage = False
        Me.LsvExFile.ReportFromContent = False
        Me.LsvExFile.Size = New System.Drawing.Size(751, 332)
        Me.LsvExFile.TabIndex = 0
        Me.LsvExFile.Text = "ListViewEx"
        Me.LsvExFile.UseCompatibleStateImageBehavior = False
        Me.LsvExFile.View = System.Windows.Forms.View.Details
        '
        'PanBottom
        '
        Me.PanBottom.Controls.Add(Me.TableLayoutPanel1)
        Me.PanBottom.Controls.Add(Me.PanBar)
        Me.PanBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanBottom.Location = New System.Drawing.Point(0, 343)
        Me.PanBottom.Name = "PanBottom"
        Me.PanBottom.Size = New System.Drawing.Size(761, 40)
        Me.PanBottom.TabIndex = 24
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
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(594, 4)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(162, 33)
        Me.TableLayoutPanel1.TabIndex = 10
        '
        'ButExOk
        '
        Me.ButExOk.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ButExOk.Location = New System.Drawing.Point(3, 3)
        Me.ButExOk.Name = "ButExOk"
        Me.ButExOk.Size = New System.Drawing.Size(75, 27)
        Me.ButExOk.TabIndex = 0
        Me.ButExOk.Text = "OK"
        '
        'ButExCancel
        '
        Me.ButExCancel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ButExCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButExCancel.Location = New System.Drawing.Point(84, 3)
        Me.ButExCancel.Name = "ButExCancel"
        Me.ButExCancel.Size = New System.Drawing.Size(75, 27)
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
        'FrmFtp
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(761, 383)
        Me.Controls.Add(Me.PanBottom)
        Me.Controls.Add(Me.LsvExFile)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmFtp"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Download"
        Me.PanBottom.ResumeLayout(False)
        Me.PanBottom.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents LsvExFile As ListViewEx
    Friend WithEvents PanBottom As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ButExOk As ButtonEx
    Friend WithEvents ButExCancel As ButtonEx
    Friend WithEvents PanBar As Panel
End Class
