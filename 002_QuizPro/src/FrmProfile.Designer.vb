<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmProfile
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
        Me.PanBottom = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.ButExOk = New QuizPro.ButtonEx()
        Me.ButExCancel = New QuizPro.ButtonEx()
        Me.PanBar = New System.Windows.Forms.Panel()
        Me.FlowLayoutPanelMain = New System.Windows.Forms.FlowLayoutPanel()
        Me.FlowLayoutPanelWho = New System.Windows.Forms.FlowLayoutPanel()
        Me.TxtExName = New QuizPro.TextBoxEx()
        Me.CboExState = New QuizPro.ComboBoxEx()
        Me.CboExWhat = New QuizPro.ComboBoxEx()
        Me.PanContestant = New System.Windows.Forms.Panel()
        Me.LabIdsStep2Directions = New System.Windows.Forms.Label()
        Me.LabIdsStep1Directions = New System.Windows.Forms.Label()
        Me.LabIdsStep2 = New System.Windows.Forms.Label()
        Me.LabIdsStep1 = New System.Windows.Forms.Label()
        Me.TxtIdsInitials = New System.Windows.Forms.TextBox()
        Me.LsvExIds = New QuizPro.ListViewEx()
        Me.ButIdsDelete = New System.Windows.Forms.Button()
        Me.ButIdsEdit = New System.Windows.Forms.Button()
        Me.ButIdsNew = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.LabIdsUseInitials = New System.Windows.Forms.Label()
        Me.RadIdsUseId = New System.Windows.Forms.RadioButton()
        Me.RadIdsUseInitials = New System.Windows.Forms.RadioButton()
        Me.PanBottom.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.FlowLayoutPanelMain.SuspendLayout()
        Me.FlowLayoutPanelWho.SuspendLayout()
        Me.PanContestant.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanBottom
        '
        Me.PanBottom.Controls.Add(Me.TableLayoutPanel1)
        Me.PanBottom.Controls.Add(Me.PanBar)
        Me.PanBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanBottom.Location = New System.Drawing.Point(0, 400)
        Me.PanBottom.Name = "PanBottom"
        Me.PanBottom.Size = New System.Drawing.Size(249, 40)
        Me.PanBottom.TabIndex = 99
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
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(84, 4)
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
        Me.ButExOk.TabIndex = 3
        Me.ButExOk.Text = "OK"
        '
        'ButExCancel
        '
        Me.ButExCancel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ButExCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButExCancel.Location = New System.Drawing.Point(84, 3)
        Me.ButExCancel.Name = "ButExCancel"
        Me.ButExCancel.Size = New System.Drawing.Size(75, 27)
        Me.ButExCancel.TabIndex = 4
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
        'FlowLayoutPanelMain
        '
        Me.FlowLayoutPanelMain.AutoSize = True
        Me.FlowLayoutPanelMain.Controls.Add(Me.FlowLayoutPanelWho)
        Me.FlowLayoutPanelMain.Controls.Add(Me.PanContestant)
        Me.FlowLayoutPanelMain.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.FlowLayoutPanelMain.Location = New System.Drawing.Point(0, 3)
        Me.FlowLayoutPanelMain.Name = "FlowLayoutPanelMain"
        Me.FlowLayoutPanelMain.Size = New System.Drawing.Size(249, 391)
        Me.FlowLayoutPanelMain.TabIndex = 0
        '
        'FlowLayoutPanelWho
        '
        Me.FlowLayoutPanelWho.Controls.Add(Me.TxtExName)
        Me.FlowLayoutPanelWho.Controls.Add(Me.CboExState)
        Me.FlowLayoutPanelWho.Controls.Add(Me.CboExWhat)
        Me.FlowLayoutPanelWho.Location = New System.Drawing.Point(3, 3)
        Me.FlowLayoutPanelWho.Name = "FlowLayoutPanelWho"
        Me.FlowLayoutPanelWho.Size = New System.Drawing.Size(243, 84)
        Me.FlowLayoutPanelWho.TabIndex = 27
        '
        'TxtExName
        '
        Me.TxtExName.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.TxtExName.LabBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TxtExName.LabHeight = 20
        Me.TxtExName.LabText = "Name:"
        Me.TxtExName.LabTextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TxtExName.LabWidth = 75
        Me.TxtExName.Location = New System.Drawing.Point(3, 3)
        Me.TxtExName.Name = "TxtExName"
        Me.TxtExName.Size = New System.Drawing.Size(235, 21)
        Me.TxtExName.TabIndex = 0
        Me.TxtExName.TxtFilter = QuizPro.TextBoxEx.EnumTextBoxExFilter.File
        Me.TxtExName.TxtFilterCase = QuizPro.TextBoxEx.EnumTextBoxExCase.None
        Me.TxtExName.TxtForecolor = System.Drawing.SystemColors.WindowText
        Me.TxtExName.TxtHeight = 20
        Me.TxtExName.TxtMaxLength = 32767
        Me.TxtExName.TxtMultiline = False
        Me.TxtExName.TxtScrollbars = System.Windows.Forms.ScrollBars.None
        Me.TxtExName.TxtText = ""
        Me.TxtExName.TxtWidth = 159
        '
        'CboExState
        '
        Me.CboExState.CboText = ""
        Me.CboExState.CboWidth = 159
        Me.CboExState.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.CboExState.LabBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CboExState.LabText = "From:"
        Me.CboExState.LabWidth = 75
        Me.CboExState.Location = New System.Drawing.Point(3, 30)
        Me.CboExState.Name = "CboExState"
        Me.CboExState.Size = New System.Drawing.Size(235, 21)
        Me.CboExState.TabIndex = 1
        '
        'CboExWhat
        '
        Me.CboExWhat.CboText = ""
        Me.CboExWhat.CboWidth = 159
        Me.CboExWhat.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.CboExWhat.LabBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CboExWhat.LabText = "I am a:"
        Me.CboExWhat.LabWidth = 75
        Me.CboExWhat.Location = New System.Drawing.Point(3, 57)
        Me.CboExWhat.Name = "CboExWhat"
        Me.CboExWhat.Size = New System.Drawing.Size(235, 21)
        Me.CboExWhat.TabIndex = 2
        Me.CboExWhat.Visible = False
        '
        'PanContestant
        '
        Me.PanContestant.Controls.Add(Me.LabIdsStep2Directions)
        Me.PanContestant.Controls.Add(Me.LabIdsStep1Directions)
        Me.PanContestant.Controls.Add(Me.LabIdsStep2)
        Me.PanContestant.Controls.Add(Me.LabIdsStep1)
        Me.PanContestant.Controls.Add(Me.TxtIdsInitials)
        Me.PanContestant.Controls.Add(Me.LsvExIds)
        Me.PanContestant.Controls.Add(Me.ButIdsDelete)
        Me.PanContestant.Controls.Add(Me.ButIdsEdit)
        Me.PanContestant.Controls.Add(Me.ButIdsNew)
        Me.PanContestant.Controls.Add(Me.Panel1)
        Me.PanContestant.Controls.Add(Me.LabIdsUseInitials)
        Me.PanContestant.Controls.Add(Me.RadIdsUseId)
        Me.PanContestant.Controls.Add(Me.RadIdsUseInitials)
        Me.PanContestant.Location = New System.Drawing.Point(3, 93)
        Me.PanContestant.Name = "PanContestant"
        Me.PanContestant.Size = New System.Drawing.Size(243, 293)
        Me.PanContestant.TabIndex = 1
        Me.PanContestant.Visible = False
        '
        'LabIdsStep2Directions
        '
        Me.LabIdsStep2Directions.AutoSize = True
        Me.LabIdsStep2Directions.ForeColor = System.Drawing.Color.Red
        Me.LabIdsStep2Directions.Location = New System.Drawing.Point(66, 45)
        Me.LabIdsStep2Directions.Name = "LabIdsStep2Directions"
        Me.LabIdsStep2Directions.Size = New System.Drawing.Size(164, 13)
        Me.LabIdsStep2Directions.TabIndex = 20
        Me.LabIdsStep2Directions.Text = "Choose how to save your scores:"
        '
        'LabIdsStep1Directions
        '
        Me.LabIdsStep1Directions.AutoSize = True
        Me.LabIdsStep1Directions.ForeColor = System.Drawing.Color.Red
        Me.LabIdsStep1Directions.Location = New System.Drawing.Point(66, 12)
        Me.LabIdsStep1Directions.Name = "LabIdsStep1Directions"
        Me.LabIdsStep1Directions.Size = New System.Drawing.Size(89, 13)
        Me.LabIdsStep1Directions.TabIndex = 19
        Me.LabIdsStep1Directions.Text = "Enter your initials:"
        '
        'LabIdsStep2
        '
        Me.LabIdsStep2.AutoSize = True
        Me.LabIdsStep2.Font = New System.Drawing.Font("Microsoft Sans Serif", 13.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabIdsStep2.Location = New System.Drawing.Point(3, 43)
        Me.LabIdsStep2.Name = "LabIdsStep2"
        Me.LabIdsStep2.Size = New System.Drawing.Size(55, 16)
        Me.LabIdsStep2.TabIndex = 18
        Me.LabIdsStep2.Text = "Step 2:"
        '
        'LabIdsStep1
        '
        Me.LabIdsStep1.AutoSize = True
        Me.LabIdsStep1.Font = New System.Drawing.Font("Microsoft Sans Serif", 13.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabIdsStep1.Location = New System.Drawing.Point(3, 10)
        Me.LabIdsStep1.Name = "LabIdsStep1"
        Me.LabIdsStep1.Size = New System.Drawing.Size(55, 16)
        Me.LabIdsStep1.TabIndex = 17
        Me.LabIdsStep1.Text = "Step 1:"
        '
        'TxtIdsInitials
        '
        Me.TxtIdsInitials.Location = New System.Drawing.Point(158, 9)
        Me.TxtIdsInitials.MaxLength = 3
        Me.TxtIdsInitials.Name = "TxtIdsInitials"
        Me.TxtIdsInitials.Size = New System.Drawing.Size(72, 20)
        Me.TxtIdsInitials.TabIndex = 0
        '
        'LsvExIds
        '
        Me.LsvExIds.CheckBoxes = True
        Me.LsvExIds.CheckboxFromSelected = True
        Me.LsvExIds.CheckboxStyle = QuizPro.ListViewEx.EnumCheckboxStyle.Radio
        Me.LsvExIds.Enabled = False
        Me.LsvExIds.FullRowSelect = True
        Me.LsvExIds.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.LsvExIds.HideSelection = False
        Me.LsvExIds.Initialized = False
        Me.LsvExIds.LabelEdit = True
        Me.LsvExIds.LabelWrap = False
        Me.LsvExIds.Location = New System.Drawing.Point(41, 144)
        Me.LsvExIds.MultiSelect = False
        Me.LsvExIds.Name = "LsvExIds"
        Me.LsvExIds.ReportEndOfPage = False
        Me.LsvExIds.ReportFromContent = False
        Me.LsvExIds.Size = New System.Drawing.Size(189, 97)
        Me.LsvExIds.TabIndex = 3
        Me.LsvExIds.Text = "ListViewEx"
        Me.LsvExIds.UseCompatibleStateImageBehavior = False
        Me.LsvExIds.View = System.Windows.Forms.View.Details
        '
        'ButIdsDelete
        '
        Me.ButIdsDelete.Location = New System.Drawing.Point(170, 247)
        Me.ButIdsDelete.Name = "ButIdsDelete"
        Me.ButIdsDelete.Size = New System.Drawing.Size(60, 23)
        Me.ButIdsDelete.TabIndex = 14
        Me.ButIdsDelete.Text = "Delete"
        Me.ButIdsDelete.UseVisualStyleBackColor = True
        '
        'ButIdsEdit
        '
        Me.ButIdsEdit.Location = New System.Drawing.Point(105, 247)
        Me.ButIdsEdit.Name = "ButIdsEdit"
        Me.ButIdsEdit.Size = New System.Drawing.Size(60, 23)
        Me.ButIdsEdit.TabIndex = 13
        Me.ButIdsEdit.Text = "Edit"
        Me.ButIdsEdit.UseVisualStyleBackColor = True
        '
        'ButIdsNew
        '
        Me.ButIdsNew.Location = New System.Drawing.Point(41, 247)
        Me.ButIdsNew.Name = "ButIdsNew"
        Me.ButIdsNew.Size = New System.Drawing.Size(60, 23)
        Me.ButIdsNew.TabIndex = 12
        Me.ButIdsNew.Text = "New"
        Me.ButIdsNew.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Location = New System.Drawing.Point(25, 111)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(215, 4)
        Me.Panel1.TabIndex = 10
        '
        'LabIdsUseInitials
        '
        Me.LabIdsUseInitials.AutoSize = True
        Me.LabIdsUseInitials.Location = New System.Drawing.Point(38, 95)
        Me.LabIdsUseInitials.Name = "LabIdsUseInitials"
        Me.LabIdsUseInitials.Size = New System.Drawing.Size(200, 13)
        Me.LabIdsUseInitials.TabIndex = 2
        Me.LabIdsUseInitials.Text = "(cannot post these scores to the internet)"
        '
        'RadIdsUseId
        '
        Me.RadIdsUseId.AutoSize = True
        Me.RadIdsUseId.Location = New System.Drawing.Point(23, 121)
        Me.RadIdsUseId.Name = "RadIdsUseId"
        Me.RadIdsUseId.Size = New System.Drawing.Size(127, 17)
        Me.RadIdsUseId.TabIndex = 2
        Me.RadIdsUseId.TabStop = True
        Me.RadIdsUseId.Text = "Use my contestant ID"
        Me.RadIdsUseId.UseVisualStyleBackColor = True
        '
        'RadIdsUseInitials
        '
        Me.RadIdsUseInitials.AutoSize = True
        Me.RadIdsUseInitials.Location = New System.Drawing.Point(23, 75)
        Me.RadIdsUseInitials.Name = "RadIdsUseInitials"
        Me.RadIdsUseInitials.Size = New System.Drawing.Size(174, 17)
        Me.RadIdsUseInitials.TabIndex = 1
        Me.RadIdsUseInitials.TabStop = True
        Me.RadIdsUseInitials.Text = "Use my initials to save my score"
        Me.RadIdsUseInitials.UseVisualStyleBackColor = True
        '
        'FrmProfile
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(249, 440)
        Me.Controls.Add(Me.FlowLayoutPanelMain)
        Me.Controls.Add(Me.PanBottom)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmProfile"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = ""
        Me.Text = "Who are you?"
        Me.PanBottom.ResumeLayout(False)
        Me.PanBottom.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanelMain.ResumeLayout(False)
        Me.FlowLayoutPanelWho.ResumeLayout(False)
        Me.PanContestant.ResumeLayout(False)
        Me.PanContestant.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PanBottom As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ButExOk As QuizPro.ButtonEx
    Friend WithEvents ButExCancel As QuizPro.ButtonEx
    Friend WithEvents PanBar As System.Windows.Forms.Panel
    Friend WithEvents FlowLayoutPanelMain As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents PanContestant As System.Windows.Forms.Panel
    Friend WithEvents LabIdsUseInitials As System.Windows.Forms.Label
    Friend WithEvents RadIdsUseId As System.Windows.Forms.RadioButton
    Friend WithEvents RadIdsUseInitials As System.Windows.Forms.RadioButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ButIdsEdit As System.Windows.Forms.Button
    Friend WithEvents ButIdsNew As System.Windows.Forms.Button
    Friend WithEvents ButIdsDelete As System.Windows.Forms.Button
    Friend WithEvents LsvExIds As QuizPro.ListViewEx
    Friend WithEvents TxtIdsInitials As System.Windows.Forms.TextBox
    Friend WithEvents LabIdsStep1Directions As System.Windows.Forms.Label
    Friend WithEvents LabIdsStep2 As System.Windows.Forms.Label
    Friend WithEvents LabIdsStep1 As System.Windows.Forms.Label
    Friend WithEvents LabIdsStep2Directions As System.Windows.Forms.Label
    Friend WithEvents FlowLayoutPanelWho As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents TxtExName As QuizPro.TextBoxEx
    Friend WithEvents CboExState As QuizPro.ComboBoxEx
    Friend WithEvents CboExWhat As QuizPro.ComboBoxEx
End Class
