''' <summary>
''' Profile dialog that edits the user's name, state or province code and, when its combo is
''' visible, a person type, all read from and written back to SettingsLocal. Load runs FrmInit, then
''' InitWho sizes the form around the name/state panel and fills the controls from the saved
''' settings. OK uppercases and stores the values and calls SettingsSave, but in ID mode with no
''' checked entry it sets DialogResult to Abort, which FormClosing turns into a cancelled close so
''' the dialog stays open. A second set of controls keeps a list of initials/ID pairs whose buttons
''' UpdateEnabled keeps in step with the radio choice and the checked items.
''' </summary>
Public Class FrmProfile

    Private Sub FrmProfile_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Abort is the marker ButExOk_Click uses to reject the input; cancelling here keeps the
        ' form open so the user can correct the choice.
        If DialogResult = Windows.Forms.DialogResult.Abort Then
            e.Cancel = True
        End If
    End Sub

    Private Sub FrmProfile_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        FrmInit(Me, ImageListGetImage(FrmBitmaps.Iml16x16, "QuizProProfile"), "", PanBar, New System.Windows.Forms.Button() {ButExOk, ButExCancel})
        ' InitWho changes the form's size, so it runs before centering, which then centers the
        ' final size.
        Call InitWho()
        Me.CenterToScreen()
    End Sub

    Private Sub TxtIdsInitials_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtIdsInitials.KeyPress
        ' Each keystroke goes through ControlKeypressAlpha, which gets the event args and so can
        ' handle or change the key before the box takes it.
        Call ControlKeypressAlpha(e)
    End Sub

    Private Sub RadIds_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadIdsUseInitials.CheckedChanged, RadIdsUseId.CheckedChanged
        ' Both radios share this handler, and CheckedChanged fires for the one being cleared as
        ' well as the one being set, so only the newly checked one refreshes the buttons.
        Dim Radio As System.Windows.Forms.RadioButton = sender
        If Radio.Checked Then Call UpdateEnabled()
    End Sub

    Private Sub ButIdsNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButIdsNew.Click
        Dim Item As System.Windows.Forms.ListViewItem
        ' A new entry takes its initials from the text box, so a blank box stops here before any
        ' item is added.
        If TxtIdsInitials.Text = "" Then
            MessageBox.Show("Enter your initials first.", ProgTitle(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        Item = LsvItemAdd(LsvExIds, False, "")
        With Item
            ' The eight zeros are a placeholder; BeginEdit below opens in-place editing at once,
            ' and AfterLabelEdit checks whatever the user types.
            .SubItems("ColId").Text = "00000000"
            .SubItems("ColInitials").Text = TxtIdsInitials.Text
            Call UpdateEnabled()
            .BeginEdit()
        End With
    End Sub

    Private Sub ButIdsEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButIdsEdit.Click
        ' Only the first checked item is edited; UpdateEnabled enables this button only when
        ' exactly one item is checked.
        If LsvExIds.CheckedItems.Count > 0 Then LsvExIds.CheckedItems(0).BeginEdit()
    End Sub

    Private Sub ButIdsDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButIdsDelete.Click
        Dim Prompt As String
        If LsvExIds.CheckedItems.Count <> 1 Then Exit Sub
        ' The prompt shows the entry as "initials/id", the same form the ProfileIds setting
        ' stores.
        Prompt = LsvExIds.CheckedItems(0).SubItems("ColInitials").Text & "/" & LsvExIds.CheckedItems(0).SubItems("ColId").Text
        If MessageBox.Show("Delete this entry:" & vbCrLf & vbCrLf & Prompt, ProgTitle(), MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
            LsvExIds.Items.RemoveAt(LsvExIds.CheckedItems(0).Index)
            ' Checking the first remaining item keeps one entry selected after a delete, so Edit
            ' and Delete stay usable.
            If LsvExIds.Items.Count > 0 Then LsvExIds.Items(0).Checked = True
            Call UpdateEnabled()
        End If
    End Sub

    Private Sub LsvExIds_AfterLabelEdit(sender As Object, e As System.Windows.Forms.LabelEditEventArgs) Handles LsvExIds.AfterLabelEdit
        Dim A As Integer
        Dim Message As String
        ' An empty label, which includes an edit cancelled with no text, is accepted without
        ' checks.
        If e.Label = "" Then Exit Sub
        Message = String.Empty
        For A = 0 To e.Label.Length - 1
            Select Case A
                Case 0
                    ' Position 1 must be a letter; the first failing position sets Message and
                    ' ends the loop.
                    If Not IsAlpha(e.Label.Substring(A, 1), "") Then Message = "a letter."
                Case 1, 2
                    Dim VersionMajor As String = My.Application.Info.Version.Major.ToString
                    ' Positions 2 and 3 must equal the characters at index 2 and 3 of the
                    ' application's major version number as a string, so valid IDs follow the
                    ' running version.
                    If e.Label.Substring(A, 1) <> VersionMajor.Substring(A + 1, 1) Then Message = "a " & VersionMajor.Substring(A + 1, 1)
                Case Else
                    If Not IsNumeric(e.Label.Substring(A, 1)) Then Message = "a number."
            End Select
            If Message <> "" Then
                Message = "Invalid character in position " & (A + 1).ToString & ". This character must be " & Message
                Exit For
            End If
        Next A
        ' The length test runs after the loop and replaces any character message, so any length
        ' other than 9 is reported as a length error.
        If e.Label.Length <> 9 Then Message = "ID too short. Must be 9 characters long."
        If Message <> "" Then
            MessageBox.Show(Message, ProgTitle(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ' Cancelling restores the old label, and BeginEdit reopens the same item so the user
            ' stays in the edit until the ID is valid.
            e.CancelEdit = True
            LsvExIds.Items(e.Item).BeginEdit()
            Exit Sub
        End If
    End Sub

    Private Sub LsvExIds_ItemChecked(sender As Object, e As System.Windows.Forms.ItemCheckedEventArgs) Handles LsvExIds.ItemChecked
        Call UpdateEnabled()
    End Sub

    Private Sub ButExOk_Click(sender As System.Object, e As System.EventArgs) Handles ButExOk.Click
        Dim Temp As String
        ' ID mode needs a checked entry; otherwise the beep and Abort keep the dialog open through
        ' FormClosing.
        If RadIdsUseId.Checked And LsvExIds.CheckedItems.Count = 0 Then
            Beep()
            DialogResult = Windows.Forms.DialogResult.Abort
        Else
            Temp = TxtExName.Txt.Text.ToUpper
            ' A blank name falls back to ModMain.ProfileDefaultName, and names are always stored
            ' uppercase.
            If Temp = "" Then Temp = ModMain.ProfileDefaultName
            ' A change to the name or state resets ScoresSynch; an unchanged value leaves it as it
            ' was.
            If Temp <> SettingsLocal(0, EnumSettingsLocal.ProfileName).Str Then
                SettingsLocal(0, EnumSettingsLocal.ProfileName).Str = Temp
                SettingsLocal(0, EnumSettingsLocal.ScoresSynch).Bool = False
            End If
            ' Each state entry reads as the two-letter code followed by a space and the bracketed
            ' name built in InitWho, so the first two characters are the bare code, e.g. "CA".
            Temp = CboExState.Cbo.Text.Substring(0, 2)
            If Temp <> SettingsLocal(0, EnumSettingsLocal.ProfileState).Str Then
                SettingsLocal(0, EnumSettingsLocal.ProfileState).Str = Temp
                SettingsLocal(0, EnumSettingsLocal.ScoresSynch).Bool = False
            End If
            ' The person index is saved only when its combo is visible, matching InitWho, which
            ' fills the combo only then.
            If CboExWhat.Visible Then SettingsLocal(0, EnumSettingsLocal.ProfilePerson).Int = CboExWhat.Cbo.SelectedIndex
            SettingsSave(0, SettingsLocalFile, SettingsLocal)
        End If
    End Sub

    Private Sub InitWho()
        'call this routine once at load, because layout control objects are not visible by default
        'show my control
        Me.FlowLayoutPanelWho.Visible = True
        'resize parent panels
        FlowLayoutPanelMain.Width = FlowLayoutPanelWho.Width
        ' Width minus ClientSize.Width is the border width; adding the panel's Left and Width
        ' makes the client area end at the panel's right edge. E.g. width 300, client 284, panel
        ' Left 6 and Width 400 gives 16 + 406 = 422.
        Me.Width = Me.Width - Me.ClientSize.Width + FlowLayoutPanelMain.Left + FlowLayoutPanelMain.Width
        FlowLayoutPanelMain.Height = FlowLayoutPanelWho.Height + 5
        ' Same sum for height: border, main panel, bottom panel and a 5-pixel margin.
        Me.Height = Me.Height - Me.ClientSize.Height + FlowLayoutPanelMain.Height + PanBottom.Height + 5

        'initialize my control choices and set to current saved settings value on form
        Dim I As Integer, WhoStateIndex As Integer
        Me.TxtExName.Txt.Text = SettingsLocal(0, EnumSettingsLocal.ProfileName).Str
        If CboExWhat.Visible Then
            For I = 0 To 1
                CboExWhat.Cbo.Items.Add(ModCommon.PersonDescrip(I))
            Next I
            ' Only indexes 0 and 1 exist, so the saved ProfilePerson value must be one of them or
            ' setting SelectedIndex throws.
            CboExWhat.Cbo.SelectedIndex = SettingsLocal(0, EnumSettingsLocal.ProfilePerson).Int
        End If
        With CboExState.Cbo.Items
            .Add("ZZ") 'sort to the bottom of the list
            .Add("AL")
            .Add("AK")
            .Add("AZ")
            .Add("AR")
            .Add("CA")
            .Add("CO")
            .Add("CT")
            .Add("DE")
            .Add("DC")
            .Add("FL")
            .Add("GA")
            .Add("HI")
            .Add("ID")
            .Add("IL")
            .Add("IN")
            .Add("IA")
            .Add("KS")
            .Add("KY")
            .Add("LA")
            .Add("ME")
            .Add("MD")
            .Add("MA")
            .Add("MI")
            .Add("MN")
            .Add("MS")
            .Add("MO")
            .Add("MT")
            .Add("NE")
            .Add("NV")
            .Add("NH")
            .Add("NJ")
            .Add("NM")
            .Add("NY")
            .Add("NC")
            .Add("ND")
            .Add("OH")
            .Add("OK")
            .Add("OR")
            .Add("PA")
            .Add("RI")
            .Add("SC")
            .Add("SD")
            .Add("TN")
            .Add("TX")
            .Add("UT")
            .Add("VT")
            .Add("VA")
            .Add("WA")
            .Add("WV")
            .Add("WI")
            .Add("WY")
            .Add("AB")
            .Add("BC")
            .Add("MB")
            .Add("NB")
            .Add("AB")
            .Add("NL")
            .Add("NS")
            .Add("NT")
            .Add("NU")
            .Add("ON")
            .Add("PE")
            .Add("QC")
            .Add("SK")
            .Add("YT")
            .Add("IT")
        End With
        ' Each item is matched against the saved code while it is still a bare code, then
        ' rewritten with its bracketed name; the last match wins, and with no match the index
        ' stays 0, the "ZZ" entry.
        For I = 0 To Me.CboExState.Cbo.Items.Count - 1
            If CboExState.Cbo.Items(I) = SettingsLocal(0, EnumSettingsLocal.ProfileState).Str Then WhoStateIndex = I
            CboExState.Cbo.Items(I) = CboExState.Cbo.Items(I) & " " & Brackets(State(CStr(Me.CboExState.Cbo.Items(I))))
        Next I
        Me.CboExState.Cbo.Text = SettingsLocal(0, EnumSettingsLocal.ProfileState).Str
        ' SelectedIndex is set last and wins over the Text assignment, so the combo shows the
        ' decorated entry.
        Me.CboExState.Cbo.SelectedIndex = WhoStateIndex

    End Sub

    Private Sub InitId()
        ' Sizes the form around the contestant panel with the same border-plus-panel sums used in
        ' InitWho.
        Me.PanContestant.Visible = True
        Me.Width = Me.Width - Me.ClientSize.Width + FlowLayoutPanelMain.Left + FlowLayoutPanelMain.Width
        FlowLayoutPanelMain.Height = PanContestant.Height + 5
        Me.Height = Me.Height - Me.ClientSize.Height + FlowLayoutPanelMain.Height + PanBottom.Height + 5

        Me.TxtIdsInitials.Text = SettingsLocal(0, EnumSettingsLocal.ProfileName).Str

        Dim Index As Integer

        LsvColAdd(LsvExIds, "ColId", "Id", 0, HorizontalAlignment.Left, CStr(-1), False)
        LsvColAdd(LsvExIds, "ColInitials", "Initials", 50, HorizontalAlignment.Left, CStr(-1), False)
        LsvColWidth(LsvExIds, "ColId", True)

        If SettingsLocal(0, EnumSettingsLocal.ProfileIds).Str <> "" Then
            'I have some existing contestant numbers I can use
            Dim Entries() As String
            Dim Parts() As String

            ' ProfileIds holds entries as "initials/id" joined by "~"; Index stays 0 when no entry
            ' matches the current ID in ProfileLast.
            Entries = SettingsLocal(0, EnumSettingsLocal.ProfileIds).Str.Split("~"c)
            For Each Value As String In Entries
                Parts = Value.Split("/"c)
                With LsvItemAdd(LsvExIds, False, "")
                    .SubItems("ColId").Text = Parts(1)
                    .SubItems("ColInitials").Text = Parts(0)
                    ' Index records the entry whose ID equals ProfileLast and is checked below;
                    ' with no match the first entry is checked.
                    If Parts(1) = SettingsLocal(0, EnumSettingsLocal.ProfileLast).Str Then Index = .Index
                End With
            Next Value
            If LsvExIds.Items.Count > 0 Then LsvExIds.Items(Index).Checked = True
        End If
        LsvExIds.Initialized = True

        ' ID mode is chosen when the last value used differs from the profile name and at least
        ' one entry exists; otherwise initials mode.
        If SettingsLocal(0, EnumSettingsLocal.ProfileLast).Str <> SettingsLocal(0, EnumSettingsLocal.ProfileName).Str AndAlso LsvExIds.Items.Count > 0 Then
            Me.RadIdsUseId.Checked = True
        Else
            Me.RadIdsUseInitials.Checked = True
        End If
        Call UpdateEnabled()
    End Sub

    Private Sub UpdateEnabled()
        ' The list is usable only in ID mode with entries, New only in ID mode, and Edit and
        ' Delete only with exactly one entry checked.
        Me.LsvExIds.Enabled = Me.RadIdsUseId.Checked And LsvExIds.Items.Count > 0
        Me.ButIdsNew.Enabled = Me.RadIdsUseId.Checked
        Me.ButIdsEdit.Enabled = Me.RadIdsUseId.Checked And LsvExIds.CheckedItems.Count = 1
        Me.ButIdsDelete.Enabled = Me.RadIdsUseId.Checked And LsvExIds.CheckedItems.Count = 1
    End Sub

End Class
