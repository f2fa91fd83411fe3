Partial Module ModMain

#Region " === Start-up === "

   Private Splash As Form

   ''' <summary>
   ''' Shows the organization's splash picture from FrmBitmaps.ImlSplash while the program loads:
   ''' the first key naming the org code (e.g. "splash_2024_bqf.png"), else "Splash.jpg".
   ''' </summary>
   Public Sub SplashShow()
      Dim Iml As ImageList = FrmBitmaps.ImlSplash
      Dim Index As Integer = Iml.Images.IndexOfKey("Splash.jpg")
      For I As Integer = 0 To Iml.Images.Count - 1
         If Array.IndexOf(Iml.Images.Keys(I).ToLower.Split("_"c, "."c), ModInfo.Orgcodex.ToString.ToLower) >= 0 Then
            Index = I
            Exit For
         End If
      Next
      Splash = New Form With {.FormBorderStyle = FormBorderStyle.None, .StartPosition = FormStartPosition.CenterScreen,
                              .ShowInTaskbar = False, .Text = ProgTitle(), .ClientSize = Iml.ImageSize,
                              .BackgroundImageLayout = ImageLayout.Stretch}
      If Index >= 0 Then Splash.BackgroundImage = Iml.Images(Index)
      Splash.Show()
      Splash.Refresh()
   End Sub

   Public Sub SplashClose()
      If Splash IsNot Nothing Then
         Splash.Close()
         Splash.Dispose()
         Splash = Nothing
      End If
   End Sub

   ''' <summary>
   ''' Finds this computer account's entry "account/code" in setting UserIds (entries between "~").
   ''' Without one, or with ShowAlways, Frm asks for the user's code; a blank code is replaced by
   ''' UserValcodeGen of the account, and the entry is saved. The code then sets who the user is.
   ''' </summary>
   Public Sub UserCheck(Frm As FrmUser, ShowAlways As Boolean)
      Dim Account As String = ModCommon.GetUserName()
      Dim Entries As New List(Of String)(SettingsLocal(0, EnumSettingsLocal.UserIds).Str.Split(New Char() {"~"c}, StringSplitOptions.RemoveEmptyEntries))
      Dim Index As Integer = Entries.FindIndex(Function(Entry) Entry.StartsWith(Account & "/"))
      If Index < 0 Or ShowAlways Then
         Frm.PublicAccount = Account
         If Index >= 0 Then Frm.PublicCode = Entries(Index).Substring(Account.Length + 1)
         If Frm.ShowDialog() = DialogResult.OK Then
            Dim Code As String = Frm.PublicCode.Trim.ToUpper
            If Code = "" Then Code = UserValcodeGen(Account)
            If Index < 0 Then
               Entries.Add("")
               Index = Entries.Count - 1
            End If
            Entries(Index) = Account & "/" & Code
            SettingsLocal(0, EnumSettingsLocal.UserIds).Str = "~" & Join(Entries.ToArray, "~") & "~"
            SettingsSave(0, SettingsLocalFile, SettingsLocal)
         End If
         Frm.Dispose()
      End If
      If Index >= 0 Then UserIsWho(Entries(Index).Substring(Account.Length + 1))
   End Sub

#End Region

End Module
