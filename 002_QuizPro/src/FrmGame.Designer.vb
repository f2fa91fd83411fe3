<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmGame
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmGame))
        Me.PanSelection = New System.Windows.Forms.Panel()
        Me.ButQuadWords3 = New System.Windows.Forms.Button()
        Me.ButQuadWords2 = New System.Windows.Forms.Button()
        Me.ButGo = New System.Windows.Forms.Button()
        Me.ButQuadWords1 = New System.Windows.Forms.Button()
        Me.ButHalt = New System.Windows.Forms.Button()
        Me.ButQuadWords0 = New System.Windows.Forms.Button()
        Me.ButPass = New System.Windows.Forms.Button()
        Me.ButHint = New System.Windows.Forms.Button()
        Me.ButCompress = New System.Windows.Forms.Button()
        Me.LstWordBank = New System.Windows.Forms.ListBox()
        Me.TrkFontsize = New System.Windows.Forms.TrackBar()
        Me.LabRepeated = New System.Windows.Forms.Label()
        Me.ImlGame = New System.Windows.Forms.ImageList(Me.components)
        Me.PanStats = New System.Windows.Forms.Panel()
        Me.LabRangeDescrip = New System.Windows.Forms.Label()
        Me.ProTime = New System.Windows.Forms.ProgressBar()
        Me.LabScore = New System.Windows.Forms.Label()
        Me.LabScoreTitle = New System.Windows.Forms.Label()
        Me.LabWrong = New System.Windows.Forms.Label()
        Me.LabRight = New System.Windows.Forms.Label()
        Me.LabWrongTitle = New System.Windows.Forms.Label()
        Me.LabRightTitle = New System.Windows.Forms.Label()
        Me.TimerGame = New System.Windows.Forms.Timer(Me.components)
        Me.ButStudy = New System.Windows.Forms.Button()
        Me.ButQuiz = New System.Windows.Forms.Button()
        Me.PanStudy = New System.Windows.Forms.Panel()
        Me.ButTestComplete = New System.Windows.Forms.Button()
        Me.ChkStudyAutoNext = New System.Windows.Forms.CheckBox()
        Me.LabMode = New System.Windows.Forms.Label()
        Me.LabTime = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.LabQuoteRef = New System.Windows.Forms.Label()
        Me.ButTestNext = New System.Windows.Forms.Button()
        Me.PictureBoxHiliteStudy = New QuizPro.PictureBoxHilite()
        Me.PictureBoxHiliteGame = New QuizPro.PictureBoxHilite()
        Me.LsvExIndex = New QuizPro.ListViewEx()
        Me.PanSelection.SuspendLayout()
        CType(Me.TrkFontsize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanStats.SuspendLayout()
        Me.PanStudy.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanSelection
        '
        Me.PanSelection.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanSelection.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.PanSelection.Controls.Add(Me.ButQuadWords3)
        Me.PanSelection.Controls.Add(Me.ButQuadWords2)
        Me.PanSelection.Controls.Add(Me.ButGo)
        Me.PanSelection.Controls.Add(Me.ButQuadWords1)
        Me.PanSelection.Controls.Add(Me.ButHalt)
        Me.PanSelection.Controls.Add(Me.ButQuadWords0)
        Me.PanSelection.Controls.Add(Me.ButPass)
        Me.PanSelection.Controls.Add(Me.ButHint)
        Me.PanSelection.Controls.Add(Me.ButCompress)
        Me.PanSelection.Controls.Add(Me.LstWordBank)
        Me.PanSelection.Controls.Add(Me.TrkFontsize)
        Me.PanSelection.Location = New System.Drawing.Point(127, 335)
        Me.PanSelection.Name = "PanSelection"
        Me.PanSelection.Size = New System.Drawing.Size(912, 185)
        Me.PanSelection.TabIndex = 2
        '
        'ButQuadWords3
        '
        Me.ButQuadWords3.Location = New System.Drawing.Point(275, 32)
        Me.ButQuadWords3.Name = "ButQuadWords3"
        Me.ButQuadWords3.Size = New System.Drawing.Size(75, 23)
        Me.ButQuadWords3.TabIndex = 3
        Me.ButQuadWords3.Text = "Quad3"
        Me.ButQuadWords3.UseVisualStyleBackColor = True
        Me.ButQuadWords3.Visible = False
        '
        'ButQuadWords2
        '
        Me.ButQuadWords2.Location = New System.Drawing.Point(275, 3)
        Me.ButQuadWords2.Name = "ButQuadWords2"
        Me.ButQuadWords2.Size = New System.Drawing.Size(75, 23)
        Me.ButQuadWords2.TabIndex = 2
        Me.ButQuadWords2.Text = "Quad2"
        Me.ButQuadWords2.UseVisualStyleBackColor = True
        Me.ButQuadWords2.Visible = False
        '
        'ButGo
        '
        Me.ButGo.Location = New System.Drawing.Point(127, 3)
        Me.ButGo.Margin = New System.Windows.Forms.Padding(1)
        Me.ButGo.Name = "ButGo"
        Me.ButGo.Size = New System.Drawing.Size(40, 40)
        Me.ButGo.TabIndex = 6
        Me.ToolTip1.SetToolTip(Me.ButGo, "Start")
        Me.ButGo.UseVisualStyleBackColor = True
        '
        'ButQuadWords1
        '
        Me.ButQuadWords1.Location = New System.Drawing.Point(194, 32)
        Me.ButQuadWords1.Name = "ButQuadWords1"
        Me.ButQuadWords1.Size = New System.Drawing.Size(75, 23)
        Me.ButQuadWords1.TabIndex = 1
        Me.ButQuadWords1.Text = "Quad1"
        Me.ButQuadWords1.UseVisualStyleBackColor = True
        Me.ButQuadWords1.Visible = False
        '
        'ButHalt
        '
        Me.ButHalt.Location = New System.Drawing.Point(127, 3)
        Me.ButHalt.Margin = New System.Windows.Forms.Padding(1)
        Me.ButHalt.Name = "ButHalt"
        Me.ButHalt.Size = New System.Drawing.Size(40, 40)
        Me.ButHalt.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.ButHalt, "Stop")
        Me.ButHalt.UseVisualStyleBackColor = True
        '
        'ButQuadWords0
        '
        Me.ButQuadWords0.Location = New System.Drawing.Point(194, 3)
        Me.ButQuadWords0.Name = "ButQuadWords0"
        Me.ButQuadWords0.Size = New System.Drawing.Size(75, 23)
        Me.ButQuadWords0.TabIndex = 0
        Me.ButQuadWords0.Text = "Quad0"
        Me.ButQuadWords0.UseVisualStyleBackColor = True
        Me.ButQuadWords0.Visible = False
        '
        'ButPass
        '
        Me.ButPass.Location = New System.Drawing.Point(43, 3)
        Me.ButPass.Margin = New System.Windows.Forms.Padding(1)
        Me.ButPass.Name = "ButPass"
        Me.ButPass.Size = New System.Drawing.Size(40, 40)
        Me.ButPass.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.ButPass, "Pass")
        Me.ButPass.UseVisualStyleBackColor = True
        '
        'ButHint
        '
        Me.ButHint.Location = New System.Drawing.Point(1, 3)
        Me.ButHint.Margin = New System.Windows.Forms.Padding(1)
        Me.ButHint.Name = "ButHint"
        Me.ButHint.Size = New System.Drawing.Size(40, 40)
        Me.ButHint.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.ButHint, "Hint")
        Me.ButHint.UseVisualStyleBackColor = True
        '
        'ButCompress
        '
        Me.ButCompress.Location = New System.Drawing.Point(85, 3)
        Me.ButCompress.Margin = New System.Windows.Forms.Padding(1)
        Me.ButCompress.Name = "ButCompress"
        Me.ButCompress.Size = New System.Drawing.Size(40, 40)
        Me.ButCompress.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.ButCompress, "Compress")
        Me.ButCompress.UseVisualStyleBackColor = True
        '
        'LstWordBank
        '
        Me.LstWordBank.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LstWordBank.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LstWordBank.FormattingEnabled = True
        Me.LstWordBank.IntegralHeight = False
        Me.LstWordBank.Location = New System.Drawing.Point(0, 44)
        Me.LstWordBank.MultiColumn = True
        Me.LstWordBank.Name = "LstWordBank"
        Me.LstWordBank.Size = New System.Drawing.Size(912, 138)
        Me.LstWordBank.Sorted = True
        Me.LstWordBank.TabIndex = 0
        '
        'TrkFontsize
        '
        Me.TrkFontsize.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TrkFontsize.LargeChange = 1
        Me.TrkFontsize.Location = New System.Drawing.Point(847, 0)
        Me.TrkFontsize.Maximum = 2
        Me.TrkFontsize.Name = "TrkFontsize"
        Me.TrkFontsize.Size = New System.Drawing.Size(65, 45)
        Me.TrkFontsize.TabIndex = 5
        Me.TrkFontsize.TickStyle = System.Windows.Forms.TickStyle.Both
        '
        'LabRepeated
        '
        Me.LabRepeated.AutoSize = True
        Me.LabRepeated.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabRepeated.Location = New System.Drawing.Point(900, 23)
        Me.LabRepeated.Name = "LabRepeated"
        Me.LabRepeated.Size = New System.Drawing.Size(62, 13)
        Me.LabRepeated.TabIndex = 1
        Me.LabRepeated.Text = "Repeated"
        '
        'ImlGame
        '
        Me.ImlGame.ImageStream = CType(resources.GetObject("ImlGame.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImlGame.TransparentColor = System.Drawing.Color.Magenta
        Me.ImlGame.Images.SetKeyName(0, "Compress.bmp")
        Me.ImlGame.Images.SetKeyName(1, "Go.bmp")
        Me.ImlGame.Images.SetKeyName(2, "Halt.bmp")
        Me.ImlGame.Images.SetKeyName(3, "Hint.bmp")
        Me.ImlGame.Images.SetKeyName(4, "Pass.bmp")
        '
        'PanStats
        '
        Me.PanStats.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanStats.Controls.Add(Me.LabRangeDescrip)
        Me.PanStats.Controls.Add(Me.ProTime)
        Me.PanStats.Controls.Add(Me.LabRepeated)
        Me.PanStats.Controls.Add(Me.LabScore)
        Me.PanStats.Controls.Add(Me.LabScoreTitle)
        Me.PanStats.Controls.Add(Me.LabWrong)
        Me.PanStats.Controls.Add(Me.LabRight)
        Me.PanStats.Controls.Add(Me.LabWrongTitle)
        Me.PanStats.Controls.Add(Me.LabRightTitle)
        Me.PanStats.Location = New System.Drawing.Point(0, 0)
        Me.PanStats.Name = "PanStats"
        Me.PanStats.Size = New System.Drawing.Size(966, 65)
        Me.PanStats.TabIndex = 16
        '
        'LabRangeDescrip
        '
        Me.LabRangeDescrip.AutoSize = True
        Me.LabRangeDescrip.Location = New System.Drawing.Point(2, 9)
        Me.LabRangeDescrip.Margin = New System.Windows.Forms.Padding(1)
        Me.LabRangeDescrip.Name = "LabRangeDescrip"
        Me.LabRangeDescrip.Size = New System.Drawing.Size(39, 13)
        Me.LabRangeDescrip.TabIndex = 50
        Me.LabRangeDescrip.Text = "Range"
        Me.LabRangeDescrip.Visible = False
        '
        'ProTime
        '
        Me.ProTime.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProTime.Location = New System.Drawing.Point(3, 41)
        Me.ProTime.Name = "ProTime"
        Me.ProTime.Size = New System.Drawing.Size(959, 23)
        Me.ProTime.TabIndex = 48
        '
        'LabScore
        '
        Me.LabScore.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabScore.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabScore.Location = New System.Drawing.Point(283, 9)
        Me.LabScore.Name = "LabScore"
        Me.LabScore.Size = New System.Drawing.Size(144, 27)
        Me.LabScore.TabIndex = 46
        Me.LabScore.Text = "9999"
        Me.LabScore.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LabScoreTitle
        '
        Me.LabScoreTitle.AutoSize = True
        Me.LabScoreTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabScoreTitle.Location = New System.Drawing.Point(233, 9)
        Me.LabScoreTitle.Name = "LabScoreTitle"
        Me.LabScoreTitle.Size = New System.Drawing.Size(44, 13)
        Me.LabScoreTitle.TabIndex = 45
        Me.LabScoreTitle.Text = "Score:"
        '
        'LabWrong
        '
        Me.LabWrong.Location = New System.Drawing.Point(169, 24)
        Me.LabWrong.Margin = New System.Windows.Forms.Padding(1)
        Me.LabWrong.Name = "LabWrong"
        Me.LabWrong.Size = New System.Drawing.Size(35, 13)
        Me.LabWrong.TabIndex = 36
        Me.LabWrong.Text = "9999"
        Me.LabWrong.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LabRight
        '
        Me.LabRight.Location = New System.Drawing.Point(169, 10)
        Me.LabRight.Margin = New System.Windows.Forms.Padding(1)
        Me.LabRight.Name = "LabRight"
        Me.LabRight.Size = New System.Drawing.Size(35, 13)
        Me.LabRight.TabIndex = 35
        Me.LabRight.Text = "9999"
        Me.LabRight.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LabWrongTitle
        '
        Me.LabWrongTitle.AutoSize = True
        Me.LabWrongTitle.Location = New System.Drawing.Point(125, 24)
        Me.LabWrongTitle.Margin = New System.Windows.Forms.Padding(1)
        Me.LabWrongTitle.Name = "LabWrongTitle"
        Me.LabWrongTitle.Size = New System.Drawing.Size(42, 13)
        Me.LabWrongTitle.TabIndex = 34
        Me.LabWrongTitle.Text = "Wrong:"
        '
        'LabRightTitle
        '
        Me.LabRightTitle.AutoSize = True
        Me.LabRightTitle.Location = New System.Drawing.Point(124, 9)
        Me.LabRightTitle.Margin = New System.Windows.Forms.Padding(1)
        Me.LabRightTitle.Name = "LabRightTitle"
        Me.LabRightTitle.Size = New System.Drawing.Size(35, 13)
        Me.LabRightTitle.TabIndex = 33
        Me.LabRightTitle.Text = "Right:"
        '
        'TimerGame
        '
        Me.TimerGame.Interval = 1000
        '
        'ButStudy
        '
        Me.ButStudy.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButStudy.Location = New System.Drawing.Point(292, 5)
        Me.ButStudy.Name = "ButStudy"
        Me.ButStudy.Size = New System.Drawing.Size(81, 25)
        Me.ButStudy.TabIndex = 51
        Me.ButStudy.Text = "Study"
        Me.ButStudy.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ButStudy.UseVisualStyleBackColor = True
        Me.ButStudy.Visible = False
        '
        'ButQuiz
        '
        Me.ButQuiz.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButQuiz.Location = New System.Drawing.Point(292, 5)
        Me.ButQuiz.Name = "ButQuiz"
        Me.ButQuiz.Size = New System.Drawing.Size(81, 25)
        Me.ButQuiz.TabIndex = 52
        Me.ButQuiz.Text = "Quiz"
        Me.ButQuiz.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ButQuiz.UseVisualStyleBackColor = True
        Me.ButQuiz.Visible = False
        '
        'PanStudy
        '
        Me.PanStudy.BackColor = System.Drawing.SystemColors.Control
        Me.PanStudy.Controls.Add(Me.ButTestComplete)
        Me.PanStudy.Controls.Add(Me.ChkStudyAutoNext)
        Me.PanStudy.Controls.Add(Me.LabMode)
        Me.PanStudy.Controls.Add(Me.ButStudy)
        Me.PanStudy.Controls.Add(Me.ButQuiz)
        Me.PanStudy.Location = New System.Drawing.Point(120, 123)
        Me.PanStudy.Name = "PanStudy"
        Me.PanStudy.Size = New System.Drawing.Size(376, 32)
        Me.PanStudy.TabIndex = 1
        Me.PanStudy.Visible = False
        '
        'ButTestComplete
        '
        Me.ButTestComplete.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButTestComplete.Location = New System.Drawing.Point(292, 5)
        Me.ButTestComplete.Name = "ButTestComplete"
        Me.ButTestComplete.Size = New System.Drawing.Size(81, 25)
        Me.ButTestComplete.TabIndex = 55
        Me.ButTestComplete.Text = "Complete"
        Me.ButTestComplete.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ButTestComplete.UseVisualStyleBackColor = True
        Me.ButTestComplete.Visible = False
        '
        'ChkStudyAutoNext
        '
        Me.ChkStudyAutoNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ChkStudyAutoNext.AutoSize = True
        Me.ChkStudyAutoNext.Location = New System.Drawing.Point(213, 10)
        Me.ChkStudyAutoNext.Name = "ChkStudyAutoNext"
        Me.ChkStudyAutoNext.Size = New System.Drawing.Size(73, 17)
        Me.ChkStudyAutoNext.TabIndex = 54
        Me.ChkStudyAutoNext.Text = "Auto Next"
        Me.ChkStudyAutoNext.UseVisualStyleBackColor = True
        Me.ChkStudyAutoNext.Visible = False
        '
        'LabMode
        '
        Me.LabMode.AutoSize = True
        Me.LabMode.Font = New System.Drawing.Font("Microsoft Sans Serif", 13.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabMode.Location = New System.Drawing.Point(0, 9)
        Me.LabMode.Name = "LabMode"
        Me.LabMode.Size = New System.Drawing.Size(46, 16)
        Me.LabMode.TabIndex = 53
        Me.LabMode.Text = "Mode"
        '
        'LabTime
        '
        Me.LabTime.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabTime.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabTime.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabTime.ForeColor = System.Drawing.Color.Red
        Me.LabTime.Location = New System.Drawing.Point(969, 41)
        Me.LabTime.Name = "LabTime"
        Me.LabTime.Size = New System.Drawing.Size(70, 23)
        Me.LabTime.TabIndex = 52
        Me.LabTime.Text = "0:00"
        Me.LabTime.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ToolTip1
        '
        '
        'LabQuoteRef
        '
        Me.LabQuoteRef.AutoSize = True
        Me.LabQuoteRef.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabQuoteRef.ForeColor = System.Drawing.Color.Black
        Me.LabQuoteRef.Location = New System.Drawing.Point(709, 15)
        Me.LabQuoteRef.Name = "LabQuoteRef"
        Me.LabQuoteRef.Size = New System.Drawing.Size(38, 20)
        Me.LabQuoteRef.TabIndex = 53
        Me.LabQuoteRef.Text = "Ref"
        Me.LabQuoteRef.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabQuoteRef.Visible = False
        '
        'ButTestNext
        '
        Me.ButTestNext.Location = New System.Drawing.Point(518, 306)
        Me.ButTestNext.Name = "ButTestNext"
        Me.ButTestNext.Size = New System.Drawing.Size(75, 23)
        Me.ButTestNext.TabIndex = 7
        Me.ButTestNext.Text = "Next"
        Me.ButTestNext.UseVisualStyleBackColor = True
        Me.ButTestNext.Visible = False
        '
        'PictureBoxHiliteStudy
        '
        Me.PictureBoxHiliteStudy.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBoxHiliteStudy.BackColor = System.Drawing.Color.White
        Me.PictureBoxHiliteStudy.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.PictureBoxHiliteStudy.Location = New System.Drawing.Point(518, 107)
        Me.PictureBoxHiliteStudy.Margin = New System.Windows.Forms.Padding(2)
        Me.PictureBoxHiliteStudy.Name = "PictureBoxHiliteStudy"
        Me.PictureBoxHiliteStudy.Size = New System.Drawing.Size(370, 76)
        Me.PictureBoxHiliteStudy.TabIndex = 54
        Me.PictureBoxHiliteStudy.Visible = False
        '
        'PictureBoxHiliteGame
        '
        Me.PictureBoxHiliteGame.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBoxHiliteGame.BackColor = System.Drawing.Color.White
        Me.PictureBoxHiliteGame.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.PictureBoxHiliteGame.Location = New System.Drawing.Point(1, 70)
        Me.PictureBoxHiliteGame.Name = "PictureBoxHiliteGame"
        Me.PictureBoxHiliteGame.Size = New System.Drawing.Size(1038, 195)
        Me.PictureBoxHiliteGame.TabIndex = 50
        '
        'LsvExIndex
        '
        Me.LsvExIndex.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LsvExIndex.CheckboxFromSelected = False
        Me.LsvExIndex.CheckboxStyle = QuizPro.ListViewEx.EnumCheckboxStyle.None
        Me.LsvExIndex.FullRowSelect = True
        Me.LsvExIndex.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.LsvExIndex.HideSelection = False
        Me.LsvExIndex.ImageLists = Nothing
        Me.LsvExIndex.Initialized = False
        Me.LsvExIndex.LabelWrap = False
        Me.LsvExIndex.Location = New System.Drawing.Point(3, 70)
        Me.LsvExIndex.MultiSelect = False
        Me.LsvExIndex.Name = "LsvExIndex"
        Me.LsvExIndex.ReportEndOfPage = False
        Me.LsvExIndex.ReportFromContent = False
        Me.LsvExIndex.ShowItemToolTips = True
        Me.LsvExIndex.Size = New System.Drawing.Size(137, 450)
        Me.LsvExIndex.TabIndex = 0
        Me.LsvExIndex.Text = "ListViewEx"
        Me.LsvExIndex.UseCompatibleStateImageBehavior = False
        Me.LsvExIndex.View = System.Windows.Forms.View.Details
        '
        'FrmGame
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1043, 522)
        Me.Controls.Add(Me.ButTestNext)
        Me.Controls.Add(Me.PictureBoxHiliteStudy)
        Me.Controls.Add(Me.LabQuoteRef)
        Me.Controls.Add(Me.LabTime)
        Me.Controls.Add(Me.PanStudy)
        Me.Controls.Add(Me.PictureBoxHiliteGame)
        Me.Controls.Add(Me.LsvExIndex)
        Me.Controls.Add(Me.PanStats)
        Me.Controls.Add(Me.PanSelection)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmGame"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Game"
        Me.PanSelection.ResumeLayout(False)
        Me.PanSelection.PerformLayout()
        CType(Me.TrkFontsize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanStats.ResumeLayout(False)
        Me.PanStats.PerformLayout()
        Me.PanStudy.ResumeLayout(False)
        Me.PanStudy.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents PanSelection As System.Windows.Forms.Panel
    Friend WithEvents ButCompress As System.Windows.Forms.Button
    Friend WithEvents LstWordBank As System.Windows.Forms.ListBox
    Friend WithEvents ButHalt As System.Windows.Forms.Button
    Friend WithEvents ButPass As System.Windows.Forms.Button
    Friend WithEvents ButHint As System.Windows.Forms.Button
    Friend WithEvents TrkFontsize As System.Windows.Forms.TrackBar
    Friend WithEvents LabRepeated As System.Windows.Forms.Label
    Friend WithEvents LsvExIndex As QuizPro.ListViewEx
    Friend WithEvents ImlGame As System.Windows.Forms.ImageList
    Friend WithEvents PanStats As System.Windows.Forms.Panel
    Friend WithEvents LabScore As System.Windows.Forms.Label
    Friend WithEvents LabScoreTitle As System.Windows.Forms.Label
    Friend WithEvents LabWrong As System.Windows.Forms.Label
    Friend WithEvents LabRight As System.Windows.Forms.Label
    Friend WithEvents LabWrongTitle As System.Windows.Forms.Label
    Friend WithEvents LabRightTitle As System.Windows.Forms.Label
    Friend WithEvents TimerGame As System.Windows.Forms.Timer
    Friend WithEvents ProTime As System.Windows.Forms.ProgressBar
    Friend WithEvents LabRangeDescrip As System.Windows.Forms.Label
    Friend WithEvents PictureBoxHiliteGame As QuizPro.PictureBoxHilite
    Friend WithEvents ButQuiz As System.Windows.Forms.Button
    Friend WithEvents ButStudy As System.Windows.Forms.Button
    Friend WithEvents PanStudy As System.Windows.Forms.Panel
    Friend WithEvents LabTime As System.Windows.Forms.Label
    Friend WithEvents LabMode As System.Windows.Forms.Label
    Friend WithEvents ChkStudyAutoNext As System.Windows.Forms.CheckBox
    Friend WithEvents PictureBoxHiliteStudy As QuizPro.PictureBoxHilite
    Friend WithEvents ButGo As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ButQuadWords3 As System.Windows.Forms.Button
    Friend WithEvents ButQuadWords2 As System.Windows.Forms.Button
    Friend WithEvents ButQuadWords1 As System.Windows.Forms.Button
    Friend WithEvents ButQuadWords0 As System.Windows.Forms.Button
    Friend WithEvents LabQuoteRef As System.Windows.Forms.Label
    Friend WithEvents ButTestComplete As System.Windows.Forms.Button
    Friend WithEvents ButTestNext As System.Windows.Forms.Button
End Class
