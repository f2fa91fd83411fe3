' Wraps a caption control (Lab) and a text input (Txt) as one control, so that a host can set the
' caption, the input and how typing is filtered through a single set of properties. Most
' properties forward straight to Lab or Txt, while the filter flags are held in fields and only
' read inside Txt_KeyPress. That handler checks and rewrites each typed character in a fixed
' order, and Txt's focus and text events are raised again to the host under the TxtLostFocus and
' TxtTextChanged names.
Imports System.Windows.Forms

Public Class TextBoxEx

    Public Event TxtLostFocus(ByVal sender As Object, ByVal e As EventArgs)
    Public Event TxtTextChanged(ByVal sender As Object, ByVal e As EventArgs)
    Public Event ReturnPressed(ByVal sender As Object)

    Private HoldMultiline As Boolean
    Private HoldUpperCase As Boolean
    Private HoldNoPunct As Boolean
    Private HoldNumericOnly As Boolean
    Private HoldTags As Boolean

    ''' <summary>File: only characters that a Windows file name allows can be typed.</summary>
    Public Enum EnumTextBoxExFilter
        None
        File
    End Enum

    Public Enum EnumTextBoxExCase
        None
        Upper
        Lower
    End Enum

    Public Property TxtFilter As EnumTextBoxExFilter
    Public Property TxtFilterCase As EnumTextBoxExCase

    Public Property LabText() As String
        Get
            Return Lab.Text
        End Get
        Set(ByVal value As String)
            Lab.Text = value
        End Set
    End Property

    Public Property LabWidth() As Integer
        Get
            Return Lab.Width
        End Get
        Set(ByVal value As Integer)
            Lab.Width = value
            Txt.Left = Lab.Left + Lab.Width + 1
            Txt.Width = Me.ClientSize.Width - Lab.Width - 1
        End Set
    End Property

    Public Property LabHeight() As Integer
        Get
            Return Lab.Height
        End Get
        Set(ByVal value As Integer)
            Lab.Height = value
        End Set
    End Property

    Public Property LabTextAlign() As System.Drawing.ContentAlignment
        Get
            Return Lab.TextAlign
        End Get
        Set(ByVal value As System.Drawing.ContentAlignment)
            Lab.TextAlign = value
        End Set
    End Property

    Public Property LabBorderStyle() As System.Windows.Forms.BorderStyle
        Get
            Return Lab.BorderStyle
        End Get
        Set(ByVal value As System.Windows.Forms.BorderStyle)
            Lab.BorderStyle = value
        End Set
    End Property

    Public Property TxtText() As String
        Get
            Return Txt.Text
        End Get
        Set(ByVal value As String)
            Txt.Text = value
        End Set
    End Property

    Public Property TxtForecolor() As Color
        Get
            Return Txt.ForeColor
        End Get
        Set(ByVal value As Color)
            Txt.ForeColor = value
        End Set
    End Property

    Public Property TxtWidth() As Integer
        Get
            Return Txt.Width
        End Get
        Set(ByVal value As Integer)
            Txt.Width = value
        End Set
    End Property
    Public Property TxtHeight() As Integer
        Get
            Return Txt.Height
        End Get
        Set(ByVal value As Integer)
            Txt.Height = value
        End Set
    End Property

    Public Property TxtMaxLength() As Integer
        Get
            Return Txt.MaxLength
        End Get
        Set(ByVal value As Integer)
            Txt.MaxLength = value
        End Set
    End Property

    Public Property TxtMultiline() As Boolean
        Get
            Return Txt.Multiline
        End Get
        Set(ByVal value As Boolean)
            Txt.Multiline = value
            If Txt.Multiline = True Then
                Txt.Height = 50
            Else
                Txt.Height = 20
            End If
            Me.Height = Txt.Height + 1
        End Set
    End Property

    Public Property TxtScrollbars() As System.Windows.Forms.ScrollBars
        Get
            Return Txt.ScrollBars
        End Get
        Set(ByVal value As System.Windows.Forms.ScrollBars)

            Txt.ScrollBars = value
        End Set
    End Property

    Public Property TxtUpperCase() As Boolean
        Get
            Return HoldUpperCase
        End Get
        Set(ByVal value As Boolean)
            HoldUpperCase = value
        End Set
    End Property

    Public Property TxtNoPunct() As Boolean
        Get
            Return HoldNoPunct
        End Get
        Set(ByVal value As Boolean)
            HoldNoPunct = value
        End Set
    End Property

    Public Property TxtNumericOnly() As Boolean
        Get
            Return HoldNumericOnly
        End Get
        Set(ByVal value As Boolean)
            HoldNumericOnly = value
        End Set
    End Property

    Public Property TxtTags() As Boolean
        Get
            Return HoldTags
        End Get
        Set(ByVal value As Boolean)
            HoldTags = value
        End Set
    End Property

    ''' <summary>
    ''' Runs on every character typed into Txt. A carriage return is consumed and raised as
    ''' ReturnPressed with this control as sender, and the rest of the handler is skipped. Setting
    ''' e.Handled rejects the key, but the later steps still rewrite e.KeyChar.
    ''' </summary>
    Private Sub Txt_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Txt.KeyPress
        Dim Letr As Char = e.KeyChar
        Select Case e.KeyChar
            Case ControlChars.Cr
                e.Handled = True
                RaiseEvent ReturnPressed(Me)
                Return
        End Select
        Letr = e.KeyChar
        ' NoPunct takes precedence over Tags, so Tags filtering and lowercasing happen only when
        ' NoPunct is off. Backspace is allowed so that the user can still delete text.
        If HoldNoPunct = True Then
            Select Case True
                Case Char.IsDigit(Letr)
                Case Char.IsLetter(Letr)
                Case Letr = ChrW(Keys.Back)
                Case Letr = ChrW(Keys.Space)
                Case Letr = "-"
                Case Else
                    e.Handled = True
            End Select
        ElseIf HoldTags = True Then
            Select Case True
                Case Letr = "#"
                Case Char.IsDigit(Letr)
                Case Char.IsLetter(Letr)
                Case Letr = ChrW(Keys.Back)
                Case Letr = ChrW(Keys.Space)
                Case Letr = "-"
                Case Else
                    e.Handled = True
            End Select
            ' Tags mode lowercases the character even when it was rejected above. For example, "A"
            ' is allowed as a letter and becomes "a".
            e.KeyChar = e.KeyChar.ToString.ToLower
        End If
        If HoldNumericOnly = True Then
        End If
        ' Rejects the characters \ / : * ? " < > |. This check sees the character after any Tags
        ' lowercasing.
        If TxtFilter = EnumTextBoxExFilter.File AndAlso "\/:*?""<>|".Contains(e.KeyChar) Then e.Handled = True
        Select Case TxtFilterCase
            Case EnumTextBoxExCase.Upper : e.KeyChar = Char.ToUpper(e.KeyChar)
            Case EnumTextBoxExCase.Lower : e.KeyChar = Char.ToLower(e.KeyChar)
        End Select
        ' This step runs last and so overrides a Lower setting in TxtFilterCase and the Tags
        ' lowercasing. For example, with Tags and TxtUpperCase both on, "A" becomes "a" and then
        ' ends up as "A".
        If HoldUpperCase = True Then e.KeyChar = e.KeyChar.ToString.ToUpper
    End Sub

    ''' <summary>
    ''' The sender passed on is Txt, not this control, unlike ReturnPressed.
    ''' </summary>
    Private Sub Txt_LostFocus(sender As Object, e As EventArgs) Handles Txt.LostFocus
        RaiseEvent TxtLostFocus(sender, e)
    End Sub

    Private Sub Txt_TextChanged(sender As Object, e As EventArgs) Handles Txt.TextChanged
        RaiseEvent TxtTextChanged(sender, e)
    End Sub


End Class
