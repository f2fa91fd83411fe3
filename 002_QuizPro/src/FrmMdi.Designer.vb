<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMdi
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
        Me.MnsMain = New System.Windows.Forms.MenuStrip()
        Me.MnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuFileExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuQuiz = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuStudy = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuPractice = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuCompete = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuTest = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.MnuBlitz = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuScores = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuMyScores = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuInternetScores = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuUser = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuProfile = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuWindow = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuWindowCascade = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuWindowTileHorizontal = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuWindowTileVertical = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuHelpContents = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuHelpSupport = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuHelpResources = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuHelpAnnouncements = New System.Windows.Forms.ToolStripMenuItem()
        Me.TlsMain = New System.Windows.Forms.ToolStrip()
        Me.TsbStudy = New System.Windows.Forms.ToolStripButton()
        Me.TsbPractice = New System.Windows.Forms.ToolStripButton()
        Me.TsbCompete = New System.Windows.Forms.ToolStripButton()
        Me.TsbTest = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.TsbBlitz = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.TsbMyScores = New System.Windows.Forms.ToolStripButton()
        Me.TsbInternetScores = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.TsbProfile = New System.Windows.Forms.ToolStripButton()
        Me.SsrMain = New System.Windows.Forms.StatusStrip()
        Me.TssbCheck = New System.Windows.Forms.ToolStripSplitButton()
        Me.TsslMessage = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TspbProgress = New System.Windows.Forms.ToolStripProgressBar()
        Me.TsslProgress = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LabQuesVersionCheck = New System.Windows.Forms.Label()
        Me.MnsMain.SuspendLayout()
        Me.TlsMain.SuspendLayout()
        Me.SsrMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'MnsMain
        '
        Me.MnsMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuFile, Me.MnuQuiz, Me.MnuScores, Me.MnuUser, Me.MnuWindow, Me.MnuHelp})
        Me.MnsMain.Location = New System.Drawing.Point(0, 0)
        Me.MnsMain.MdiWindowListItem = Me.MnuWindow
        Me.MnsMain.Name = "MnsMain"
        Me.MnsMain.Size = New System.Drawing.Size(1000, 24)
        Me.MnsMain.TabIndex = 0
        '
        'MnuFileExit
        '
        Me.MnuFileExit.Image = Global.QuizPro.My.Resources.Resources.Exit_32
        Me.MnuFileExit.Name = "MnuFileExit"
        Me.MnuFileExit.Text = "E&xit"
        '
        'MnuFile
        '
        Me.MnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuFileExit})
        Me.MnuFile.Name = "MnuFile"
        Me.MnuFile.Text = "&File"
        '
        'MnuStudy
        '
        Me.MnuStudy.Image = Global.QuizPro.My.Resources.Resources.Study_16
        Me.MnuStudy.Name = "MnuStudy"
        Me.MnuStudy.Text = "&Study"
        '
        'MnuPractice
        '
        Me.MnuPractice.Image = Global.QuizPro.My.Resources.Resources.Practice_16
        Me.MnuPractice.Name = "MnuPractice"
        Me.MnuPractice.Text = "&Practice"
        '
        'MnuCompete
        '
        Me.MnuCompete.Image = Global.QuizPro.My.Resources.Resources.Compete_16
        Me.MnuCompete.Name = "MnuCompete"
        Me.MnuCompete.Text = "&Compete"
        '
        'MnuTest
        '
        Me.MnuTest.Image = Global.QuizPro.My.Resources.Resources.Test_16
        Me.MnuTest.Name = "MnuTest"
        Me.MnuTest.Text = "&Test"
        '
        'MnuBlitz
        '
        Me.MnuBlitz.Image = Global.QuizPro.My.Resources.Resources.Blitz_16
        Me.MnuBlitz.Name = "MnuBlitz"
        Me.MnuBlitz.Text = "&Blitz"
        '
        'MnuQuiz
        '
        Me.MnuQuiz.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuStudy, Me.MnuPractice, Me.MnuCompete, Me.MnuTest, Me.ToolStripSeparator1, Me.MnuBlitz})
        Me.MnuQuiz.Name = "MnuQuiz"
        Me.MnuQuiz.Text = "&Quiz"
        '
        'MnuMyScores
        '
        Me.MnuMyScores.Image = Global.QuizPro.My.Resources.Resources.MyScores_16
        Me.MnuMyScores.Name = "MnuMyScores"
        Me.MnuMyScores.Text = "&My Scores"
        '
        'MnuInternetScores
        '
        Me.MnuInternetScores.Image = Global.QuizPro.My.Resources.Resources.InternetScores_16
        Me.MnuInternetScores.Name = "MnuInternetScores"
        Me.MnuInternetScores.Text = "&Internet Scores"
        '
        'MnuScores
        '
        Me.MnuScores.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuMyScores, Me.MnuInternetScores})
        Me.MnuScores.Name = "MnuScores"
        Me.MnuScores.Text = "&Scores"
        '
        'MnuProfile
        '
        Me.MnuProfile.Image = Global.QuizPro.My.Resources.Resources.User_16
        Me.MnuProfile.Name = "MnuProfile"
        Me.MnuProfile.Text = "&Profile"
        '
        'MnuUser
        '
        Me.MnuUser.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuProfile})
        Me.MnuUser.Name = "MnuUser"
        Me.MnuUser.Text = "&User"
        '
        'MnuWindowCascade
        '
        Me.MnuWindowCascade.Image = Global.QuizPro.My.Resources.Resources.WindowCascade_32
        Me.MnuWindowCascade.Name = "MnuWindowCascade"
        Me.MnuWindowCascade.Text = "&Cascade"
        '
        'MnuWindowTileHorizontal
        '
        Me.MnuWindowTileHorizontal.Image = Global.QuizPro.My.Resources.Resources.WindowTileHorizontal_32
        Me.MnuWindowTileHorizontal.Name = "MnuWindowTileHorizontal"
        Me.MnuWindowTileHorizontal.Text = "Tile &Horizontal"
        '
        'MnuWindowTileVertical
        '
        Me.MnuWindowTileVertical.Image = Global.QuizPro.My.Resources.Resources.WindowTileVertical_32
        Me.MnuWindowTileVertical.Name = "MnuWindowTileVertical"
        Me.MnuWindowTileVertical.Text = "Tile &Vertical"
        '
        'MnuWindow
        '
        Me.MnuWindow.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuWindowCascade, Me.MnuWindowTileHorizontal, Me.MnuWindowTileVertical})
        Me.MnuWindow.Name = "MnuWindow"
        Me.MnuWindow.Text = "&Window"
        '
        'MnuHelpContents
        '
        Me.MnuHelpContents.Image = Global.QuizPro.My.Resources.Resources.HelpContents_32
        Me.MnuHelpContents.Name = "MnuHelpContents"
        Me.MnuHelpContents.Text = "&Contents"
        '
        'MnuHelpSupport
        '
        Me.MnuHelpSupport.Image = Global.QuizPro.My.Resources.Resources.HelpSupport_16
        Me.MnuHelpSupport.Name = "MnuHelpSupport"
        Me.MnuHelpSupport.Text = "&Support"
        '
        'MnuHelpResources
        '
        Me.MnuHelpResources.Image = Global.QuizPro.My.Resources.Resources.InfoResources_32
        Me.MnuHelpResources.Name = "MnuHelpResources"
        Me.MnuHelpResources.Text = "More &Resources"
        '
        'MnuHelpAnnouncements
        '
        Me.MnuHelpAnnouncements.Image = Global.QuizPro.My.Resources.Resources.InfoAbout_32
        Me.MnuHelpAnnouncements.Name = "MnuHelpAnnouncements"
        Me.MnuHelpAnnouncements.Text = "&Announcements"
        '
        'MnuHelp
        '
        Me.MnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuHelpContents, Me.MnuHelpSupport, Me.MnuHelpResources, Me.MnuHelpAnnouncements})
        Me.MnuHelp.Name = "MnuHelp"
        Me.MnuHelp.Text = "&Help"
        '
        'TsbStudy
        '
        Me.TsbStudy.Image = Global.QuizPro.My.Resources.Resources.Study_64
        Me.TsbStudy.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TsbStudy.Name = "TsbStudy"
        Me.TsbStudy.Text = "Study"
        Me.TsbStudy.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TsbPractice
        '
        Me.TsbPractice.Image = Global.QuizPro.My.Resources.Resources.Practice_64
        Me.TsbPractice.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TsbPractice.Name = "TsbPractice"
        Me.TsbPractice.Text = "Practice"
        Me.TsbPractice.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TsbCompete
        '
        Me.TsbCompete.Image = Global.QuizPro.My.Resources.Resources.Compete_64
        Me.TsbCompete.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TsbCompete.Name = "TsbCompete"
        Me.TsbCompete.Text = "Compete"
        Me.TsbCompete.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TsbTest
        '
        Me.TsbTest.Image = Global.QuizPro.My.Resources.Resources.Test_64
        Me.TsbTest.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TsbTest.Name = "TsbTest"
        Me.TsbTest.Text = "Test"
        Me.TsbTest.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TsbBlitz
        '
        Me.TsbBlitz.Image = Global.QuizPro.My.Resources.Resources.Blitz_64
        Me.TsbBlitz.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TsbBlitz.Name = "TsbBlitz"
        Me.TsbBlitz.Text = "Blitz"
        Me.TsbBlitz.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TsbMyScores
        '
        Me.TsbMyScores.Image = Global.QuizPro.My.Resources.Resources.MyScores_64
        Me.TsbMyScores.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TsbMyScores.Name = "TsbMyScores"
        Me.TsbMyScores.Text = "My Scores"
        Me.TsbMyScores.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TsbInternetScores
        '
        Me.TsbInternetScores.Image = Global.QuizPro.My.Resources.Resources.InternetScores_64
        Me.TsbInternetScores.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TsbInternetScores.Name = "TsbInternetScores"
        Me.TsbInternetScores.Text = "Internet Scores"
        Me.TsbInternetScores.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TsbProfile
        '
        Me.TsbProfile.Image = Global.QuizPro.My.Resources.Resources.User_32
        Me.TsbProfile.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TsbProfile.Name = "TsbProfile"
        Me.TsbProfile.Text = "Profile"
        Me.TsbProfile.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'TlsMain
        '
        Me.TlsMain.ImageScalingSize = New System.Drawing.Size(64, 64)
        Me.TlsMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TsbStudy, Me.TsbPractice, Me.TsbCompete, Me.TsbTest, Me.ToolStripSeparator2, Me.TsbBlitz, Me.ToolStripSeparator3, Me.TsbMyScores, Me.TsbInternetScores, Me.ToolStripSeparator4, Me.TsbProfile})
        Me.TlsMain.Location = New System.Drawing.Point(0, 24)
        Me.TlsMain.Name = "TlsMain"
        Me.TlsMain.Size = New System.Drawing.Size(1000, 87)
        Me.TlsMain.TabIndex = 1
        '
        'SsrMain
        '
        Me.SsrMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TssbCheck, Me.TsslMessage, Me.TspbProgress, Me.TsslProgress})
        Me.SsrMain.Location = New System.Drawing.Point(0, 696)
        Me.SsrMain.Name = "SsrMain"
        Me.SsrMain.Size = New System.Drawing.Size(1000, 24)
        Me.SsrMain.TabIndex = 2
        '
        'TssbCheck
        '
        Me.TssbCheck.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TssbCheck.Image = Global.QuizPro.My.Resources.Resources.UpdateChecking
        Me.TssbCheck.Name = "TssbCheck"
        Me.TssbCheck.Text = "Update status"
        '
        'TsslMessage
        '
        Me.TsslMessage.Name = "TsslMessage"
        Me.TsslMessage.Spring = True
        Me.TsslMessage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TspbProgress
        '
        Me.TspbProgress.Name = "TspbProgress"
        Me.TspbProgress.Size = New System.Drawing.Size(100, 18)
        Me.TspbProgress.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        '
        'TsslProgress
        '
        Me.TsslProgress.Name = "TsslProgress"
        '
        'LabQuesVersionCheck
        '
        Me.LabQuesVersionCheck.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabQuesVersionCheck.AutoSize = True
        Me.LabQuesVersionCheck.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LabQuesVersionCheck.Location = New System.Drawing.Point(900, 30)
        Me.LabQuesVersionCheck.Name = "LabQuesVersionCheck"
        Me.LabQuesVersionCheck.TabIndex = 3
        Me.LabQuesVersionCheck.Visible = False
        '
        'FrmMdi
        '
        Me.ClientSize = New System.Drawing.Size(1000, 720)
        Me.Controls.Add(Me.LabQuesVersionCheck)
        Me.Controls.Add(Me.SsrMain)
        Me.Controls.Add(Me.TlsMain)
        Me.Controls.Add(Me.MnsMain)
        Me.IsMdiContainer = True
        Me.MainMenuStrip = Me.MnsMain
        Me.Name = "FrmMdi"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Quiz Pro"
        Me.MnsMain.ResumeLayout(False)
        Me.MnsMain.PerformLayout()
        Me.TlsMain.ResumeLayout(False)
        Me.TlsMain.PerformLayout()
        Me.SsrMain.ResumeLayout(False)
        Me.SsrMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MnsMain As MenuStrip
    Friend WithEvents MnuFile As ToolStripMenuItem
    Friend WithEvents MnuFileExit As ToolStripMenuItem
    Friend WithEvents MnuQuiz As ToolStripMenuItem
    Friend WithEvents MnuStudy As ToolStripMenuItem
    Friend WithEvents MnuPractice As ToolStripMenuItem
    Friend WithEvents MnuCompete As ToolStripMenuItem
    Friend WithEvents MnuTest As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents MnuBlitz As ToolStripMenuItem
    Friend WithEvents MnuScores As ToolStripMenuItem
    Friend WithEvents MnuMyScores As ToolStripMenuItem
    Friend WithEvents MnuInternetScores As ToolStripMenuItem
    Friend WithEvents MnuUser As ToolStripMenuItem
    Friend WithEvents MnuProfile As ToolStripMenuItem
    Friend WithEvents MnuWindow As ToolStripMenuItem
    Friend WithEvents MnuWindowCascade As ToolStripMenuItem
    Friend WithEvents MnuWindowTileHorizontal As ToolStripMenuItem
    Friend WithEvents MnuWindowTileVertical As ToolStripMenuItem
    Friend WithEvents MnuHelp As ToolStripMenuItem
    Friend WithEvents MnuHelpContents As ToolStripMenuItem
    Friend WithEvents MnuHelpSupport As ToolStripMenuItem
    Friend WithEvents MnuHelpResources As ToolStripMenuItem
    Friend WithEvents MnuHelpAnnouncements As ToolStripMenuItem
    Friend WithEvents TlsMain As ToolStrip
    Friend WithEvents TsbStudy As ToolStripButton
    Friend WithEvents TsbPractice As ToolStripButton
    Friend WithEvents TsbCompete As ToolStripButton
    Friend WithEvents TsbTest As ToolStripButton
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents TsbBlitz As ToolStripButton
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents TsbMyScores As ToolStripButton
    Friend WithEvents TsbInternetScores As ToolStripButton
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents TsbProfile As ToolStripButton
    Friend WithEvents SsrMain As StatusStrip
    Friend WithEvents TssbCheck As ToolStripSplitButton
    Friend WithEvents TsslMessage As ToolStripStatusLabel
    Friend WithEvents TspbProgress As ToolStripProgressBar
    Friend WithEvents TsslProgress As ToolStripStatusLabel
    Friend WithEvents LabQuesVersionCheck As Label
End Class
