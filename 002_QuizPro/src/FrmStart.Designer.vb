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
        Me.GbxTarget = New System.Windows.Forms.GroupBox()
        Me.LsvExTarget = New QuizPro.ListViewEx()
        Me.GbxOptions = New System.Windows.Forms.GroupBox()
        Me.FlwOptions = New System.Windows.Forms.FlowLayoutPanel()
        Me.ChkPredictedScore = New System.Windows.Forms.CheckBox()
        Me.ChkMinuteWarning = New System.Windows.Forms.CheckBox()
        Me.ChkRepeatMode = New System.Windows.Forms.CheckBox()
        Me.ChkMemoryPrompt = New System.Windows.Forms.CheckBox()
        Me.ChkQuoteBeeMode = New System.Windows.Forms.CheckBox()
        Me.ChkSuppressPopups = New System.Windows.Forms.CheckBox()
        Me.ChkTypewriter = New System.Windows.Forms.CheckBox()
        Me.GbxAnswerStyle = New System.Windows.Forms.GroupBox()
        Me.RadAnswerStyleWordBank = New System.Windows.Forms.RadioButton()
        Me.RadAnswerStyleQuadWords = New System.Windows.Forms.RadioButton()
        Me.ChkAnswerStyleWordBankHide = New System.Windows.Forms.CheckBox()
        Me.LabOptionsTimer = New System.Windows.Forms.Label()
        Me.UpdOptionsTimerMinutes = New System.Windows.Forms.NumericUpDown()
        Me.GbxRange = New System.Windows.Forms.GroupBox()
        Me.CboExRanges = New QuizPro.ComboBoxEx()
        Me.Range1 = New QuizPro.Range()
        Me.GbxStyle = New System.Windows.Forms.GroupBox()
        Me.LsvExStyle = New QuizPro.ListViewEx()
        Me.GbxQuesFilter = New System.Windows.Forms.GroupBox()
        Me.LsvExQuesFilter0 = New QuizPro.ListViewEx()
        Me.LsvExQuesFilter1 = New QuizPro.ListViewEx()
        Me.PanBottom = New System.Windows.Forms.Panel()
        Me.ButExRules = New QuizPro.ButtonEx()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.ButExOk = New QuizPro.ButtonEx()
        Me.ButExCancel = New QuizPro.ButtonEx()
        Me.PanBar = New System.Windows.Forms.Panel()
        Me.GbxTimer = New System.Windows.Forms.GroupBox()
        Me.GbxTarget.SuspendLayout()
        Me.GbxOptions.SuspendLayout()
        Me.FlwOptions.SuspendLayout()
        Me.GbxAnswerStyle.SuspendLayout()
        CType(Me.UpdOptionsTimerMinutes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GbxRange.SuspendLayout()
        Me.GbxStyle.SuspendLayout()
        Me.GbxQuesFilter.SuspendLayout()
        Me.PanBottom.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GbxTimer.SuspendLayout()
        Me.SuspendLayout()
        '
        'GbxTarget
        '
        Me.GbxTarget.Controls.Add(Me.LsvExTarget)
        Me.GbxTarget.Location = New System.Drawing.Point(6, 10)
        Me.GbxTarget.Margin = New System.Windows.Forms.Padding(1)
        Me.GbxTarget.Name = "GbxTarget"
        Me.GbxTarget.Size = New System.Drawing.Size(173, 87)
        Me.GbxTarget.TabIndex = 12
        Me.GbxTarget.TabStop = False
        Me.GbxTarget.Text = "I want to work with"
        '
        'LsvExTarget
        '
        Me.LsvExTarget.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LsvExTarget.CheckBoxes = True
        Me.LsvExTarget.CheckboxFromSelected = True
        Me.LsvExTarget.CheckboxStyle = QuizPro.ListViewEx.EnumCheckboxStyle.Radio
        Me.LsvExTarget.FullRowSelect = True
        Me.LsvExTarget.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.LsvExTarget.HideSelection = False
        Me.LsvExTarget.ImageLists = Nothing
        Me.LsvExTarget.Initialized = False
        Me.LsvExTarget.LabelWrap = False
        Me.LsvExTarget.Location = New System.Drawing.Point(6, 17)
        Me.LsvExTarget.MultiSelect = False
        Me.LsvExTarget.Name = "LsvExTarget"
        Me.LsvExTarget.ReportEndOfPage = False
        Me.LsvExTarget.ReportFromContent = False
        Me.LsvExTarget.Size = New System.Drawing.Size(161, 64)
        Me.LsvExTarget.TabIndex = 3
        Me.LsvExTarget.Text = "ListViewEx"
        Me.LsvExTarget.UseCompatibleStateImageBehavior = False
        Me.LsvExTarget.View = System.Windows.Forms.View.Details
        '
        'GbxOptions
        '
        Me.GbxOptions.Controls.Add(Me.FlwOptions)
        Me.GbxOptions.Location = New System.Drawing.Point(409, 113)
        Me.GbxOptions.Name = "GbxOptions"
        Me.GbxOptions.Size = New System.Drawing.Size(173, 99)
        Me.GbxOptions.TabIndex = 2
        Me.GbxOptions.TabStop = False
        Me.GbxOptions.Text = "Options"
        '
        'FlwOptions
        '
        Me.FlwOptions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.FlwOptions.AutoSize = True
        Me.FlwOptions.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.FlwOptions.BackColor = System.Drawing.SystemColors.Control
        Me.FlwOptions.Controls.Add(Me.ChkPredictedScore)
        Me.FlwOptions.Controls.Add(Me.ChkMinuteWarning)
        Me.FlwOptions.Controls.Add(Me.ChkRepeatMode)
        Me.FlwOptions.Controls.Add(Me.ChkMemoryPrompt)
        Me.FlwOptions.Controls.Add(Me.ChkQuoteBeeMode)
        Me.FlwOptions.Controls.Add(Me.ChkSuppressPopups)
        Me.FlwOptions.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.FlwOptions.Location = New System.Drawing.Point(6, 19)
        Me.FlwOptions.Name = "FlwOptions"
        Me.FlwOptions.Size = New System.Drawing.Size(267, 85)
        Me.FlwOptions.TabIndex = 3
        Me.FlwOptions.WrapContents = False
        '
        'ChkPredictedScore
        '
        Me.ChkPredictedScore.AutoSize = True
        Me.ChkPredictedScore.Location = New System.Drawing.Point(0, 0)
        Me.ChkPredictedScore.Margin = New System.Windows.Forms.Padding(0)
        Me.ChkPredictedScore.Name = "ChkPredictedScore"
        Me.ChkPredictedScore.Size = New System.Drawing.Size(129, 17)
        Me.ChkPredictedScore.TabIndex = 1
        Me.ChkPredictedScore.Text = "Show predicted score"
        Me.ChkPredictedScore.UseVisualStyleBackColor = True
        '
        'ChkMinuteWarning
        '
        Me.ChkMinuteWarning.AutoSize = True
        Me.ChkMinuteWarning.Location = New System.Drawing.Point(0, 17)
        Me.ChkMinuteWarning.Margin = New System.Windows.Forms.Padding(0)
        Me.ChkMinuteWarning.Name = "ChkMinuteWarning"
        Me.ChkMinuteWarning.Size = New System.Drawing.Size(136, 17)
        Me.ChkMinuteWarning.TabIndex = 2
        Me.ChkMinuteWarning.Text = "Show 1 minute warning"
        Me.ChkMinuteWarning.UseVisualStyleBackColor = True
        '
        'ChkRepeatMode
        '
        Me.ChkRepeatMode.AutoSize = True
        Me.ChkRepeatMode.Location = New System.Drawing.Point(0, 34)
        Me.ChkRepeatMode.Margin = New System.Windows.Forms.Padding(0)
        Me.ChkRepeatMode.Name = "ChkRepeatMode"
        Me.ChkRepeatMode.Size = New System.Drawing.Size(90, 17)
        Me.ChkRepeatMode.TabIndex = 5
        Me.ChkRepeatMode.Text = "Repeat mode"
        Me.ChkRepeatMode.UseVisualStyleBackColor = True
        '
        'ChkMemoryPrompt
        '
        Me.ChkMemoryPrompt.AutoSize = True
        Me.ChkMemoryPrompt.Location = New System.Drawing.Point(0, 51)
        Me.ChkMemoryPrompt.Margin = New System.Windows.Forms.Padding(0)
        Me.ChkMemoryPrompt.Name = "ChkMemoryPrompt"
        Me.ChkMemoryPrompt.Size = New System.Drawing.Size(159, 17)
        Me.ChkMemoryPrompt.TabIndex = 7
        Me.ChkMemoryPrompt.Text = "Show Memory Verse Prompt"
        Me.ChkMemoryPrompt.UseVisualStyleBackColor = True
        '
        'ChkQuoteBeeMode
        '
        Me.ChkQuoteBeeMode.AutoSize = True
        Me.ChkQuoteBeeMode.Location = New System.Drawing.Point(0, 68)
        Me.ChkQuoteBeeMode.Margin = New System.Windows.Forms.Padding(0)
        Me.ChkQuoteBeeMode.Name = "ChkQuoteBeeMode"
        Me.ChkQuoteBeeMode.Size = New System.Drawing.Size(106, 17)
        Me.ChkQuoteBeeMode.TabIndex = 6
        Me.ChkQuoteBeeMode.Text = "Quote Bee mode"
        Me.ChkQuoteBeeMode.UseVisualStyleBackColor = True
        Me.ChkQuoteBeeMode.Visible = False
        '
        'ChkSuppressPopups
        '
        Me.ChkSuppressPopups.AutoSize = True
        Me.ChkSuppressPopups.Location = New System.Drawing.Point(159, 0)
        Me.ChkSuppressPopups.Margin = New System.Windows.Forms.Padding(0)
        Me.ChkSuppressPopups.Name = "ChkSuppressPopups"
        Me.ChkSuppressPopups.Size = New System.Drawing.Size(108, 17)
        Me.ChkSuppressPopups.TabIndex = 9
        Me.ChkSuppressPopups.Text = "Suppress popups"
        Me.ChkSuppressPopups.UseVisualStyleBackColor = True
        '
        'ChkTypewriter
        '
        Me.ChkTypewriter.AutoSize = True
        Me.ChkTypewriter.Location = New System.Drawing.Point(25, 73)
        Me.ChkTypewriter.Margin = New System.Windows.Forms.Padding(0)
        Me.ChkTypewriter.Name = "ChkTypewriter"
        Me.ChkTypewriter.Size = New System.Drawing.Size(135, 17)
        Me.ChkTypewriter.TabIndex = 0
        Me.ChkTypewriter.Text = "Press first letter of word"
        Me.ChkTypewriter.UseVisualStyleBackColor = True
        '
        'GbxAnswerStyle
        '
        Me.GbxAnswerStyle.Controls.Add(Me.ChkTypewriter)
        Me.GbxAnswerStyle.Controls.Add(Me.RadAnswerStyleWordBank)
        Me.GbxAnswerStyle.Controls.Add(Me.RadAnswerStyleQuadWords)
        Me.GbxAnswerStyle.Controls.Add(Me.ChkAnswerStyleWordBankHide)
        Me.GbxAnswerStyle.Location = New System.Drawing.Point(408, 10)
        Me.GbxAnswerStyle.Margin = New System.Windows.Forms.Padding(1, 1, 1, 5)
        Me.GbxAnswerStyle.Name = "GbxAnswerStyle"
        Me.GbxAnswerStyle.Size = New System.Drawing.Size(174, 95)
        Me.GbxAnswerStyle.TabIndex = 13
        Me.GbxAnswerStyle.TabStop = False
        Me.GbxAnswerStyle.Text = "Answer style"
        '
        'RadAnswerStyleWordBank
        '
        Me.RadAnswerStyleWordBank.AutoSize = True
        Me.RadAnswerStyleWordBank.Location = New System.Drawing.Point(6, 36)
        Me.RadAnswerStyleWordBank.Name = "RadAnswerStyleWordBank"
        Me.RadAnswerStyleWordBank.Size = New System.Drawing.Size(79, 17)
        Me.RadAnswerStyleWordBank.TabIndex = 1
        Me.RadAnswerStyleWordBank.TabStop = True
        Me.RadAnswerStyleWordBank.Tag = "1"
        Me.RadAnswerStyleWordBank.Text = "Word Bank"
        Me.RadAnswerStyleWordBank.UseVisualStyleBackColor = True
        '
        'RadAnswerStyleQuadWords
        '
        Me.RadAnswerStyleQuadWords.AutoSize = True
        Me.RadAnswerStyleQuadWords.Location = New System.Drawing.Point(6, 17)
        Me.RadAnswerStyleQuadWords.Name = "RadAnswerStyleQuadWords"
        Me.RadAnswerStyleQuadWords.Size = New System.Drawing.Size(58, 17)
        Me.RadAnswerStyleQuadWords.TabIndex = 0
        Me.RadAnswerStyleQuadWords.TabStop = True
        Me.RadAnswerStyleQuadWords.Tag = "0"
        Me.RadAnswerStyleQuadWords.Text = "Normal"
        Me.RadAnswerStyleQuadWords.UseVisualStyleBackColor = True
        '
        'ChkAnswerStyleWordBankHide
        '
        Me.ChkAnswerStyleWordBankHide.AutoSize = True
        Me.ChkAnswerStyleWordBankHide.Location = New System.Drawing.Point(25, 56)
        Me.ChkAnswerStyleWordBankHide.Margin = New System.Windows.Forms.Padding(0)
        Me.ChkAnswerStyleWordBankHide.Name = "ChkAnswerStyleWordBankHide"
        Me.ChkAnswerStyleWordBankHide.Size = New System.Drawing.Size(48, 17)
        Me.ChkAnswerStyleWordBankHide.TabIndex = 7
        Me.ChkAnswerStyleWordBankHide.Text = "Hide"
        Me.ChkAnswerStyleWordBankHide.UseVisualStyleBackColor = True
        Me.ChkAnswerStyleWordBankHide.Visible = False
        '
        'LabOptionsTimer
        '
        Me.LabOptionsTimer.AutoSize = True
        Me.LabOptionsTimer.Location = New System.Drawing.Point(10, 18)
        Me.LabOptionsTimer.Margin = New System.Windows.Forms.Padding(0)
        Me.LabOptionsTimer.Name = "LabOptionsTimer"
        Me.LabOptionsTimer.Size = New System.Drawing.Size(47, 13)
        Me.LabOptionsTimer.TabIndex = 28
        Me.LabOptionsTimer.Text = "Minutes:"
        '
        'UpdOptionsTimerMinutes
        '
        Me.UpdOptionsTimerMinutes.BackColor = System.Drawing.SystemColors.Window
        Me.UpdOptionsTimerMinutes.Location = New System.Drawing.Point(113, 16)
        Me.UpdOptionsTimerMinutes.Margin = New System.Windows.Forms.Padding(0)
        Me.UpdOptionsTimerMinutes.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.UpdOptionsTimerMinutes.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.UpdOptionsTimerMinutes.Name = "UpdOptionsTimerMinutes"
        Me.UpdOptionsTimerMinutes.ReadOnly = True
        Me.UpdOptionsTimerMinutes.Size = New System.Drawing.Size(43, 20)
        Me.UpdOptionsTimerMinutes.TabIndex = 27
        Me.UpdOptionsTimerMinutes.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'GbxRange
        '
        Me.GbxRange.Controls.Add(Me.CboExRanges)
        Me.GbxRange.Controls.Add(Me.Range1)
        Me.GbxRange.Location = New System.Drawing.Point(185, 10)
        Me.GbxRange.Name = "GbxRange"
        Me.GbxRange.Size = New System.Drawing.Size(217, 202)
        Me.GbxRange.TabIndex = 1
        Me.GbxRange.TabStop = False
        Me.GbxRange.Text = "Range"
        '
        'CboExRanges
        '
        Me.CboExRanges.CboText = ""
        Me.CboExRanges.CboWidth = 203
        Me.CboExRanges.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.CboExRanges.LabBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CboExRanges.LabText = "Range:"
        Me.CboExRanges.LabWidth = 0
        Me.CboExRanges.Location = New System.Drawing.Point(7, 16)
        Me.CboExRanges.Name = "CboExRanges"
        Me.CboExRanges.Size = New System.Drawing.Size(204, 23)
        Me.CboExRanges.TabIndex = 8
        Me.CboExRanges.Visible = False
        '
        'Range1
        '
        Me.Range1.EnableBreakdown = True
        Me.Range1.EnableChapters = True
        Me.Range1.EnableCustom = True
        Me.Range1.EnableRangeFilter = True
        Me.Range1.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.Range1.Location = New System.Drawing.Point(6, 16)
        Me.Range1.Name = "Range1"
        Me.Range1.RangeFilter = QuizPro.ModSt.EnumRangeFilter.All
        Me.Range1.ShowBreakdown = True
        Me.Range1.ShowBreakdownChapters = False
        Me.Range1.ShowBreakdownFromTo = False
        Me.Range1.ShowBreakdownUnits = False
        Me.Range1.ShowChapters = True
        Me.Range1.ShowChaptersMulti = False
        Me.Range1.ShowCustom = True
        Me.Range1.ShowCustomVerses = False
        Me.Range1.ShowLocator = False
        Me.Range1.ShowRangeFilter = True
        Me.Range1.ShowXP5 = False
        Me.Range1.Size = New System.Drawing.Size(205, 180)
        Me.Range1.TabIndex = 0
        Me.Range1.Visible = False
        '
        'GbxStyle
        '
        Me.GbxStyle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GbxStyle.Controls.Add(Me.LsvExStyle)
        Me.GbxStyle.Location = New System.Drawing.Point(6, 99)
        Me.GbxStyle.Margin = New System.Windows.Forms.Padding(1)
        Me.GbxStyle.Name = "GbxStyle"
        Me.GbxStyle.Size = New System.Drawing.Size(173, 113)
        Me.GbxStyle.TabIndex = 1
        Me.GbxStyle.TabStop = False
        Me.GbxStyle.Text = "Style"
        '
        'LsvExStyle
        '
        Me.LsvExStyle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LsvExStyle.CheckBoxes = True
        Me.LsvExStyle.CheckboxFromSelected = True
        Me.LsvExStyle.CheckboxStyle = QuizPro.ListViewEx.EnumCheckboxStyle.Radio
        Me.LsvExStyle.FullRowSelect = True
        Me.LsvExStyle.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.LsvExStyle.HideSelection = False
        Me.LsvExStyle.ImageLists = Nothing
        Me.LsvExStyle.Initialized = False
        Me.LsvExStyle.LabelWrap = False
        Me.LsvExStyle.Location = New System.Drawing.Point(6, 19)
        Me.LsvExStyle.MultiSelect = False
        Me.LsvExStyle.Name = "LsvExStyle"
        Me.LsvExStyle.ReportEndOfPage = False
        Me.LsvExStyle.ReportFromContent = False
        Me.LsvExStyle.Size = New System.Drawing.Size(161, 88)
        Me.LsvExStyle.TabIndex = 2
        Me.LsvExStyle.Text = "ListViewEx"
        Me.LsvExStyle.UseCompatibleStateImageBehavior = False
        Me.LsvExStyle.View = System.Windows.Forms.View.Details
        '
        'GbxQuesFilter
        '
        Me.GbxQuesFilter.Controls.Add(Me.LsvExQuesFilter0)
        Me.GbxQuesFilter.Controls.Add(Me.LsvExQuesFilter1)
        Me.GbxQuesFilter.Location = New System.Drawing.Point(6, 216)
        Me.GbxQuesFilter.Name = "GbxQuesFilter"
        Me.GbxQuesFilter.Size = New System.Drawing.Size(396, 147)
        Me.GbxQuesFilter.TabIndex = 3
        Me.GbxQuesFilter.TabStop = False
        Me.GbxQuesFilter.Text = "Question Filter"
        Me.GbxQuesFilter.Visible = False
        '
        'LsvExQuesFilter0
        '
        Me.LsvExQuesFilter0.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LsvExQuesFilter0.CheckboxFromSelected = True
        Me.LsvExQuesFilter0.CheckboxStyle = QuizPro.ListViewEx.EnumCheckboxStyle.AllClears
        Me.LsvExQuesFilter0.FullRowSelect = True
        Me.LsvExQuesFilter0.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.LsvExQuesFilter0.HideSelection = False
        Me.LsvExQuesFilter0.ImageLists = Nothing
        Me.LsvExQuesFilter0.Initialized = False
        Me.LsvExQuesFilter0.LabelWrap = False
        Me.LsvExQuesFilter0.Location = New System.Drawing.Point(6, 16)
        Me.LsvExQuesFilter0.MultiSelect = False
        Me.LsvExQuesFilter0.Name = "LsvExQuesFilter0"
        Me.LsvExQuesFilter0.ReportEndOfPage = False
        Me.LsvExQuesFilter0.ReportFromContent = False
        Me.LsvExQuesFilter0.Size = New System.Drawing.Size(175, 125)
        Me.LsvExQuesFilter0.TabIndex = 0
        Me.LsvExQuesFilter0.Text = "ListViewEx"
        Me.LsvExQuesFilter0.UseCompatibleStateImageBehavior = False
        Me.LsvExQuesFilter0.View = System.Windows.Forms.View.Details
        '
        'LsvExQuesFilter1
        '
        Me.LsvExQuesFilter1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LsvExQuesFilter1.CheckboxFromSelected = True
        Me.LsvExQuesFilter1.CheckboxStyle = QuizPro.ListViewEx.EnumCheckboxStyle.AllClears
        Me.LsvExQuesFilter1.FullRowSelect = True
        Me.LsvExQuesFilter1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.LsvExQuesFilter1.HideSelection = False
        Me.LsvExQuesFilter1.ImageLists = Nothing
        Me.LsvExQuesFilter1.Initialized = False
        Me.LsvExQuesFilter1.LabelWrap = False
        Me.LsvExQuesFilter1.Location = New System.Drawing.Point(186, 16)
        Me.LsvExQuesFilter1.MultiSelect = False
        Me.LsvExQuesFilter1.Name = "LsvExQuesFilter1"
        Me.LsvExQuesFilter1.ReportEndOfPage = False
        Me.LsvExQuesFilter1.ReportFromContent = False
        Me.LsvExQuesFilter1.Size = New System.Drawing.Size(204, 125)
        Me.LsvExQuesFilter1.TabIndex = 1
        Me.LsvExQuesFilter1.Text = "ListViewEx"
        Me.LsvExQuesFilter1.UseCompatibleStateImageBehavior = False
        Me.LsvExQuesFilter1.View = System.Windows.Forms.View.Details
        '
        'PanBottom
        '
        Me.PanBottom.Controls.Add(Me.ButExRules)
        Me.PanBottom.Controls.Add(Me.TableLayoutPanel1)
        Me.PanBottom.Controls.Add(Me.PanBar)
        Me.PanBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanBottom.Location = New System.Drawing.Point(0, 377)
        Me.PanBottom.Name = "PanBottom"
        Me.PanBottom.Size = New System.Drawing.Size(588, 40)
        Me.PanBottom.TabIndex = 23
        '
        'ButExRules
        '
        Me.ButExRules.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ButExRules.Location = New System.Drawing.Point(6, 7)
        Me.ButExRules.Name = "ButExRules"
        Me.ButExRules.Size = New System.Drawing.Size(75, 27)
        Me.ButExRules.TabIndex = 11
        Me.ButExRules.Text = "Game Rules"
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
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(423, 4)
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
        'GbxTimer
        '
        Me.GbxTimer.BackColor = System.Drawing.SystemColors.Control
        Me.GbxTimer.Controls.Add(Me.LabOptionsTimer)
        Me.GbxTimer.Controls.Add(Me.UpdOptionsTimerMinutes)
        Me.GbxTimer.Location = New System.Drawing.Point(409, 295)
        Me.GbxTimer.Name = "GbxTimer"
        Me.GbxTimer.Size = New System.Drawing.Size(173, 47)
        Me.GbxTimer.TabIndex = 6
        Me.GbxTimer.TabStop = False
        Me.GbxTimer.Text = "Length of Session"
        Me.GbxTimer.Visible = False
        '
        'FrmStart
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(588, 417)
        Me.Controls.Add(Me.GbxAnswerStyle)
        Me.Controls.Add(Me.GbxTarget)
        Me.Controls.Add(Me.GbxStyle)
        Me.Controls.Add(Me.GbxTimer)
        Me.Controls.Add(Me.GbxOptions)
        Me.Controls.Add(Me.GbxQuesFilter)
        Me.Controls.Add(Me.PanBottom)
        Me.Controls.Add(Me.GbxRange)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmStart"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Start"
        Me.GbxTarget.ResumeLayout(False)
        Me.GbxOptions.ResumeLayout(False)
        Me.GbxOptions.PerformLayout()
        Me.FlwOptions.ResumeLayout(False)
        Me.FlwOptions.PerformLayout()
        Me.GbxAnswerStyle.ResumeLayout(False)
        Me.GbxAnswerStyle.PerformLayout()
        CType(Me.UpdOptionsTimerMinutes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GbxRange.ResumeLayout(False)
        Me.GbxStyle.ResumeLayout(False)
        Me.GbxQuesFilter.ResumeLayout(False)
        Me.PanBottom.ResumeLayout(False)
        Me.PanBottom.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.GbxTimer.ResumeLayout(False)
        Me.GbxTimer.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GbxTarget As GroupBox
    Friend WithEvents GbxOptions As GroupBox
    Friend WithEvents ChkMinuteWarning As CheckBox
    Friend WithEvents ChkPredictedScore As CheckBox
    Friend WithEvents ChkTypewriter As CheckBox
    Friend WithEvents GbxRange As GroupBox
    Friend WithEvents GbxStyle As GroupBox
    Friend WithEvents GbxQuesFilter As GroupBox
    Friend WithEvents LsvExQuesFilter0 As ListViewEx
    Friend WithEvents LsvExQuesFilter1 As ListViewEx
    Friend WithEvents PanBottom As Panel
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents ButExOk As ButtonEx
    Friend WithEvents ButExCancel As ButtonEx
    Friend WithEvents PanBar As Panel
    Friend WithEvents FlwOptions As FlowLayoutPanel
    Friend WithEvents LabOptionsTimer As Label
    Friend WithEvents UpdOptionsTimerMinutes As NumericUpDown
    Friend WithEvents ChkRepeatMode As CheckBox
    Friend WithEvents Range1 As Range
    Friend WithEvents ChkQuoteBeeMode As CheckBox
    Friend WithEvents ChkAnswerStyleWordBankHide As CheckBox
    Friend WithEvents GbxTimer As GroupBox
    Friend WithEvents LsvExStyle As ListViewEx
    Friend WithEvents GbxAnswerStyle As GroupBox
    Friend WithEvents RadAnswerStyleWordBank As RadioButton
    Friend WithEvents RadAnswerStyleQuadWords As RadioButton
    Friend WithEvents LsvExTarget As ListViewEx
    Friend WithEvents ChkMemoryPrompt As CheckBox
    Friend WithEvents ButExRules As ButtonEx
    Friend WithEvents CboExRanges As ComboBoxEx
    Friend WithEvents ChkSuppressPopups As CheckBox
End Class
