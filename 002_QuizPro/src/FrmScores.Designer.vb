<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmScores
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
        Me.ButPrint = New System.Windows.Forms.Button()
        Me.ButDelete = New System.Windows.Forms.Button()
        Me.ChkSynch = New System.Windows.Forms.CheckBox()
        Me.CboExRanges = New QuizPro.ComboBoxEx()
        Me.CboExWhos = New QuizPro.ComboBoxEx()
        Me.LsvExScores = New QuizPro.ListViewEx()
        Me.SuspendLayout()
        '
        'ButPrint
        '
        Me.ButPrint.Location = New System.Drawing.Point(819, 2)
        Me.ButPrint.Margin = New System.Windows.Forms.Padding(1)
        Me.ButPrint.Name = "ButPrint"
        Me.ButPrint.Size = New System.Drawing.Size(25, 25)
        Me.ButPrint.TabIndex = 1
        Me.ButPrint.UseVisualStyleBackColor = True
        '
        'ButDelete
        '
        Me.ButDelete.Location = New System.Drawing.Point(792, 2)
        Me.ButDelete.Margin = New System.Windows.Forms.Padding(1)
        Me.ButDelete.Name = "ButDelete"
        Me.ButDelete.Size = New System.Drawing.Size(25, 25)
        Me.ButDelete.TabIndex = 2
        Me.ButDelete.UseVisualStyleBackColor = True
        '
        'ChkSynch
        '
        Me.ChkSynch.Image = My.Resources.Resources.InternetScores_16
        Me.ChkSynch.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ChkSynch.Location = New System.Drawing.Point(535, -1)
        Me.ChkSynch.Name = "ChkSynch"
        Me.ChkSynch.Size = New System.Drawing.Size(169, 32)
        Me.ChkSynch.TabIndex = 5
        Me.ChkSynch.Text = "Synch with internet scores"
        Me.ChkSynch.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ChkSynch.UseVisualStyleBackColor = True
        '
        'CboExRanges
        '
        Me.CboExRanges.CboText = ""
        Me.CboExRanges.CboWidth = 152
        Me.CboExRanges.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.CboExRanges.LabBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CboExRanges.LabText = "Range:"
        Me.CboExRanges.LabWidth = 45
        Me.CboExRanges.Location = New System.Drawing.Point(5, 5)
        Me.CboExRanges.Name = "CboExRanges"
        Me.CboExRanges.Size = New System.Drawing.Size(198, 23)
        Me.CboExRanges.TabIndex = 7
        '
        'CboExWhos
        '
        Me.CboExWhos.CboText = ""
        Me.CboExWhos.CboWidth = 182
        Me.CboExWhos.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.CboExWhos.LabBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CboExWhos.LabText = "For ID:"
        Me.CboExWhos.LabWidth = 40
        Me.CboExWhos.Location = New System.Drawing.Point(219, 5)
        Me.CboExWhos.Name = "CboExWhos"
        Me.CboExWhos.Size = New System.Drawing.Size(223, 23)
        Me.CboExWhos.TabIndex = 6
        '
        'LsvExScores
        '
        Me.LsvExScores.CheckboxFromSelected = False
        Me.LsvExScores.CheckboxStyle = QuizPro.ListViewEx.EnumCheckboxStyle.None
        Me.LsvExScores.FullRowSelect = True
        Me.LsvExScores.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.LsvExScores.HideSelection = False
        Me.LsvExScores.Initialized = False
        Me.LsvExScores.LabelWrap = False
        Me.LsvExScores.Location = New System.Drawing.Point(5, 31)
        Me.LsvExScores.MultiSelect = False
        Me.LsvExScores.Name = "LsvExScores"
        Me.LsvExScores.ReportEndOfPage = False
        Me.LsvExScores.ReportFromContent = False
        Me.LsvExScores.Size = New System.Drawing.Size(839, 412)
        Me.LsvExScores.TabIndex = 0
        Me.LsvExScores.Text = "ListViewEx"
        Me.LsvExScores.UseCompatibleStateImageBehavior = False
        Me.LsvExScores.View = System.Windows.Forms.View.Details
        '
        'FrmScores
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(850, 449)
        Me.Controls.Add(Me.CboExRanges)
        Me.Controls.Add(Me.CboExWhos)
        Me.Controls.Add(Me.ChkSynch)
        Me.Controls.Add(Me.ButDelete)
        Me.Controls.Add(Me.ButPrint)
        Me.Controls.Add(Me.LsvExScores)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmScores"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents LsvExScores As ListViewEx
    Friend WithEvents ButPrint As Button
    Friend WithEvents ButDelete As Button
    Friend WithEvents ChkSynch As CheckBox
    Friend WithEvents CboExWhos As ComboBoxEx
    Friend WithEvents CboExRanges As ComboBoxEx
End Class
