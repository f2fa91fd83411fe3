<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Range
    Inherits System.Windows.Forms.UserControl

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.RadBreakdown = New System.Windows.Forms.RadioButton()
        Me.CboBreakdown = New System.Windows.Forms.ComboBox()
        Me.RadChapters = New System.Windows.Forms.RadioButton()
        Me.ClbChapters = New System.Windows.Forms.CheckedListBox()
        Me.RadCustom = New System.Windows.Forms.RadioButton()
        Me.CboCustomFrom = New System.Windows.Forms.ComboBox()
        Me.CboCustomTo = New System.Windows.Forms.ComboBox()
        Me.LnkLabFilter = New System.Windows.Forms.LinkLabel()
        Me.CbiFilter = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'RadBreakdown
        '
        Me.RadBreakdown.AutoSize = False
        Me.RadBreakdown.Location = New System.Drawing.Point(0, 2)
        Me.RadBreakdown.Name = "RadBreakdown"
        Me.RadBreakdown.Size = New System.Drawing.Size(86, 17)
        Me.RadBreakdown.TabIndex = 0
        Me.RadBreakdown.Text = "Breakdown"
        '
        'CboBreakdown
        '
        Me.CboBreakdown.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboBreakdown.Location = New System.Drawing.Point(88, 0)
        Me.CboBreakdown.Name = "CboBreakdown"
        Me.CboBreakdown.Size = New System.Drawing.Size(115, 21)
        Me.CboBreakdown.TabIndex = 1
        '
        'RadChapters
        '
        Me.RadChapters.AutoSize = True
        Me.RadChapters.Location = New System.Drawing.Point(0, 28)
        Me.RadChapters.Name = "RadChapters"
        Me.RadChapters.Size = New System.Drawing.Size(67, 17)
        Me.RadChapters.TabIndex = 2
        Me.RadChapters.Text = "Chapters"
        '
        'ClbChapters
        '
        Me.ClbChapters.CheckOnClick = True
        Me.ClbChapters.IntegralHeight = False
        Me.ClbChapters.Location = New System.Drawing.Point(88, 26)
        Me.ClbChapters.Name = "ClbChapters"
        Me.ClbChapters.Size = New System.Drawing.Size(115, 64)
        Me.ClbChapters.TabIndex = 3
        '
        'RadCustom
        '
        Me.RadCustom.AutoSize = True
        Me.RadCustom.Location = New System.Drawing.Point(0, 98)
        Me.RadCustom.Name = "RadCustom"
        Me.RadCustom.Size = New System.Drawing.Size(60, 17)
        Me.RadCustom.TabIndex = 4
        Me.RadCustom.Text = "Custom"
        '
        'CboCustomFrom
        '
        Me.CboCustomFrom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboCustomFrom.Location = New System.Drawing.Point(88, 96)
        Me.CboCustomFrom.Name = "CboCustomFrom"
        Me.CboCustomFrom.Size = New System.Drawing.Size(115, 21)
        Me.CboCustomFrom.TabIndex = 5
        '
        'CboCustomTo
        '
        Me.CboCustomTo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboCustomTo.Location = New System.Drawing.Point(88, 122)
        Me.CboCustomTo.Name = "CboCustomTo"
        Me.CboCustomTo.Size = New System.Drawing.Size(115, 21)
        Me.CboCustomTo.TabIndex = 6
        '
        'LnkLabFilter
        '
        Me.LnkLabFilter.AutoSize = True
        Me.LnkLabFilter.Location = New System.Drawing.Point(2, 155)
        Me.LnkLabFilter.Name = "LnkLabFilter"
        Me.LnkLabFilter.Size = New System.Drawing.Size(29, 13)
        Me.LnkLabFilter.TabIndex = 7
        Me.LnkLabFilter.TabStop = True
        Me.LnkLabFilter.Text = "Filter"
        '
        'CbiFilter
        '
        Me.CbiFilter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CbiFilter.Location = New System.Drawing.Point(88, 152)
        Me.CbiFilter.Name = "CbiFilter"
        Me.CbiFilter.Size = New System.Drawing.Size(115, 21)
        Me.CbiFilter.TabIndex = 8
        '
        'Range
        '
        Me.Controls.Add(Me.RadBreakdown)
        Me.Controls.Add(Me.CboBreakdown)
        Me.Controls.Add(Me.RadChapters)
        Me.Controls.Add(Me.ClbChapters)
        Me.Controls.Add(Me.RadCustom)
        Me.Controls.Add(Me.CboCustomFrom)
        Me.Controls.Add(Me.CboCustomTo)
        Me.Controls.Add(Me.LnkLabFilter)
        Me.Controls.Add(Me.CbiFilter)
        Me.Name = "Range"
        Me.Size = New System.Drawing.Size(205, 180)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents RadBreakdown As System.Windows.Forms.RadioButton
    Friend WithEvents CboBreakdown As System.Windows.Forms.ComboBox
    Friend WithEvents RadChapters As System.Windows.Forms.RadioButton
    Friend WithEvents ClbChapters As System.Windows.Forms.CheckedListBox
    Friend WithEvents RadCustom As System.Windows.Forms.RadioButton
    Friend WithEvents CboCustomFrom As System.Windows.Forms.ComboBox
    Friend WithEvents CboCustomTo As System.Windows.Forms.ComboBox
    Friend WithEvents LnkLabFilter As System.Windows.Forms.LinkLabel
    Friend WithEvents CbiFilter As System.Windows.Forms.ComboBox

End Class
