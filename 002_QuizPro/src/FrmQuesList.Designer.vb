<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmQuesList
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
        Me.ButExClose = New QuizPro.ButtonEx()
        Me.PanBar = New System.Windows.Forms.Panel()
        Me.LsvExQues = New QuizPro.ListViewEx()
        Me.PanBottom.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanBottom
        '
        Me.PanBottom.Controls.Add(Me.TableLayoutPanel1)
        Me.PanBottom.Controls.Add(Me.PanBar)
        Me.PanBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanBottom.Location = New System.Drawing.Point(0, 385)
        Me.PanBottom.Name = "PanBottom"
        Me.PanBottom.Size = New System.Drawing.Size(751, 40)
        Me.PanBottom.TabIndex = 100
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.AutoSize = True
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.ButExClose, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(667, 4)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(81, 33)
        Me.TableLayoutPanel1.TabIndex = 10
        '
        'ButExClose
        '
        Me.ButExClose.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ButExClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButExClose.Location = New System.Drawing.Point(3, 3)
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
        'LsvExQues
        '
        Me.LsvExQues.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LsvExQues.FullRowSelect = True
        Me.LsvExQues.HideSelection = False
        Me.LsvExQues.Location = New System.Drawing.Point(0, 0)
        Me.LsvExQues.MultiSelect = False
        Me.LsvExQues.Name = "LsvExQues"
        Me.LsvExQues.Size = New System.Drawing.Size(751, 385)
        Me.LsvExQues.TabIndex = 0
        Me.LsvExQues.UseCompatibleStateImageBehavior = False
        Me.LsvExQues.View = System.Windows.Forms.View.Details
        '
        'FrmQuesList
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.ButExClose
        Me.ClientSize = New System.Drawing.Size(751, 425)
        Me.Controls.Add(Me.LsvExQues)
        Me.Controls.Add(Me.PanBottom)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.MinimizeBox = False
        Me.Name = "FrmQuesList"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Questions"
        Me.PanBottom.ResumeLayout(False)
        Me.PanBottom.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanBottom As Panel
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents ButExClose As ButtonEx
    Friend WithEvents PanBar As Panel
    Friend WithEvents LsvExQues As ListViewEx
End Class
