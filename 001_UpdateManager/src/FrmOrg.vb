' Lists the season and organization folders found on disk, lets the user check one, and passes the
' choice on when the form closes. Load scans a directory for folders named "<season> <orgcode>
' [theme words]", keeps only recognized orgcodes, and adds a coloured row for each. It pre-checks
' the row matching the saved start selection and sorts the rows by a hidden key. Checking a row,
' or pressing Enter, copies that row into the Public fields, saves them as the next start
' selection and closes the form. FormClosing then copies those fields into Season, SeasonSub,
' OrgCodex and Theme.
Imports System.IO
Imports System.Windows

Friend Class FrmOrg
	''' <summary>
	''' These fields hold the pending selection. If the form closes with nothing checked, they keep
	''' their defaults (0 and empty), and FormClosing copies those defaults anyway.
	''' </summary>
	Public PublicSelectedSeason As Integer
	Public PublicSelectedSeasonSub As String = String.Empty
	Public PublicSelectedOrgcode As String = String.Empty
	Public PublicSelectedTheme As String = String.Empty
	
    Private Sub FrmOrg_Closed(sender As Object, e As EventArgs) Handles Me.Closed

        ' Closed runs after FormClosing. It flags that modes come from this form and takes admin
        ' mode from the checkbox.
        UseOrgForModes = True
        AdminModeFromOrg = ChkAdminMode.Checked

    End Sub

	Private Sub FrmOrg_FormClosing(sender As Object, e As Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' This copy runs on every close, whether or not a row was checked.
        Season = PublicSelectedSeason
        SeasonSub = PublicSelectedSeasonSub
        OrgCodex = OrgcodeOrgcodex(PublicSelectedOrgcode)
		Theme = PublicSelectedTheme
		
	End Sub
	
	Private Sub FrmOrg_KeyPress(sender As Object, e As Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress

		Select Case e.KeyChar
		Case ControlChars.Cr  ' User pressed the "Enter" key.
			
			' Enter calls the handler with Nothing for both arguments. That is harmless because
			' the handler reads neither, so Enter only acts when a row is already checked.
			LsvExOrg_ItemChecked(Nothing, Nothing)
			
		End Select

	End Sub
	
	Private Sub FrmOrg_Load(sender As object, e As EventArgs) Handles Me.Load

		Dim myicon As Icon = Icon.ExtractAssociatedIcon(System.Reflection.Assembly.GetExecutingAssembly.Location)

        PicProg.Image = myicon.ToBitmap
        LabProg.Text = EnumProgId.UpdateManager.ToString

        Me.Height = 600
        ' The list fills the client area below its top edge, leaving a 7-pixel margin at the
        ' bottom.
        lsvExOrg.Height = Me.ClientSize.Height - LsvExOrg.Top - 7

        CenterToScreen()

        lsvExOrg.SmallImageList = FrmBitmaps.ImlOrg

		' The Orgcode, Theme and Sort columns get width 0. They carry data for the selection and
		' for sorting rather than for display.
		LsvColAdd(LsvExOrg, "Checkbox", "", IndexColWidthCheckbox, HorizontalAlignment.Left, "", False)
        LsvColAdd(LsvExOrg, "Orgcodex", "", IndexColWidthOrgImage, HorizontalAlignment.Left, "", True)
        LsvColAdd(LsvExOrg, "Orgcode", "", 0, HorizontalAlignment.Left, "", False)
        LsvColAdd(LsvExOrg, "Season", "", 75, HorizontalAlignment.Left, "", False)
        LsvColAdd(LsvExOrg, "Theme", "", 0, HorizontalAlignment.Left, "", False)
        LsvColAdd(LsvExOrg, "Sort", "", 0, HorizontalAlignment.Left, "", False)
		
        LsvColWidth(LsvExOrg, "Theme", True)

		Dim orgdirectory As String = String.Empty
		Dim find As String = String.Empty
		
		'////////////////////////////////////////////////////////////////////////////////////////////////////////
		'   Case match 
		'////////////////////////////////////////////////////////////////////////////////////////////////////////
		Select Case True
		' The first true flag wins; debug mode and a normal run look in the program files folder.
		Case DevelopmentMode
			orgdirectory = "C:\Users\DevUser\Documents\Sample Projects\Development"
			find = "2*"
		Case Else
            orgdirectory = SystemProgramFilesDirectory
			' With a major version of 24 and an empty SeasonSub, the pattern is "24 *", which
			' matches folders such as "24 BBT". SeasonSub is read here, before FormClosing
			' overwrites it.
			find = CStr(My.Application.Info.Version.Major) & SeasonSub & " *"
		End Select


		Dim di As DirectoryInfo = New DirectoryInfo(orgdirectory)

		For Each dx As DirectoryInfo In di.GetDirectories(find)
			
			' Folders whose names contain " COPY", in any letter case, are skipped.
			If Not dx.Name.ToUpper.Contains(" COPY") Then
				
				' For example, "24 BBT Blue Sky" splits into four parts, giving season 24, orgcode
				' "BBT" and theme "Blue Sky".
				Dim parts() As String = dx.Name.Split(CChar(" "))	
					
				' Val reads only the leading digits of the first part. The suffix comes from the
				' same part through SeasonSubFromSeason.
				Dim seasonNum As Integer = CInt(Val(parts(0)))
				Dim seasonSuffix As String = SeasonSubFromSeason(parts(0))
				Dim orgcode As String = parts(1)
				Dim themeName As String = String.Empty
				
				If parts.Length > 2 Then
					For i = 2 To parts.GetUpperBound(0)
						themeName &= parts(i) & " "
					Next
				End If
				themeName = themeName.Trim
				
				' The orgcode must match one of these entries exactly. Wrapping both sides in
				' slashes means "BB" will not match inside "/BBT/" or "/BBB/".
				If ("" &
				"/BBT" & 
				"/BBB" & 
				"/AG"& 
				"/PH"& 
				"/UPCJR"& 
				"/UPCSR"& 
				"/AACS"& 
				"/MACSA"& 
				"/OVBQ"& 
				"/FM"& 
				"/BQF"& 
				"/MLQ"& 
				"/CMA"&
				"/NAZ/") _
				.Contains("/" & orgcode & "/") Then
					
                    Dim lsvitem As ListViewItem = LsvItemAdd(LsvExOrg, False, "")

                    For Each col As ColumnHeader In LsvExOrg.Columns
                        Select Case col.Name
                            Case "Orgcodex"
                                Dim key As String = "Orgcodex" & orgcode
                                LsvSubitem(lsvitem, "Orgcodex", "", key)
                            Case "Orgcode"
                                lsvitem.SubItems("Orgcode").Text = orgcode
                            Case "Season"
                                lsvitem.SubItems("Season").Text = seasonNum.ToString & seasonSuffix
                            Case "Theme"
                                lsvitem.SubItems("Theme").Text = themeName
                            Case "Sort"
                                ' For example, an orgcodex value of 3 and season 24 give "03-24".
                                ' The zero padding keeps the orgs in numeric order when the key is
                                ' compared as text.
                                lsvitem.SubItems("Sort").Text = CInt(OrgcodeOrgcodex(orgcode)).ToString("00") & "-" & seasonNum.ToString
                        End Select
                    Next

                    ' Each org gets its own background colour, with black for any org not listed,
                    ' and all rows use white text.
                    Select Case OrgcodeOrgcodex(orgcode)
                        Case EnumOrgcodex.BBT
                            lsvitem.BackColor = Color.SteelBlue
                        Case EnumOrgcodex.BBB
                            lsvitem.BackColor = Color.LightSteelBlue
                        Case EnumOrgcodex.AG
                            lsvitem.BackColor = Color.Teal
                        Case EnumOrgcodex.PH
                            lsvitem.BackColor = Color.FromArgb(0, 175, 175)
                        Case EnumOrgcodex.UPCSR
                            lsvitem.BackColor = Color.Indigo
                        Case EnumOrgcodex.UPCJR
                            lsvitem.BackColor = Color.MediumPurple
                        Case EnumOrgcodex.AACS
                            lsvitem.BackColor = Color.DarkBlue
                        Case EnumOrgcodex.MACSA
                            lsvitem.BackColor = Color.Blue
                        Case EnumOrgcodex.OVBQ
                            lsvitem.BackColor = Color.FromArgb(0, 135, 255)
                        Case EnumOrgcodex.BQF
                            lsvitem.BackColor = Color.Green
                        Case EnumOrgcodex.MLQ
                            lsvitem.BackColor = Color.LightGreen
                        Case EnumOrgcodex.FM
                            lsvitem.BackColor = Color.Purple
                        Case EnumOrgcodex.CMA
                            lsvitem.BackColor = Color.SaddleBrown
                        Case EnumOrgcodex.NAZ
                            lsvitem.BackColor = Color.Olive

                        Case EnumOrgcodex.SA
                            lsvitem.BackColor = Color.FromArgb(180, 180, 0)
                        Case EnumOrgcodex.WBB
                            lsvitem.BackColor = Color.FromArgb(205, 205, 0)
                        Case EnumOrgcodex.JBQ
                            lsvitem.BackColor = Color.Orange
                        Case EnumOrgcodex.GO
                            lsvitem.BackColor = Color.Salmon

                        Case Else
                            lsvitem.BackColor = Color.Black
                    End Select

                    lsvitem.ForeColor = Color.White

					' Only the first row matching the saved season, suffix and orgcode is
					' pre-checked. The ItemChecked handler acts only once Initialized is True, and
					' that is set after this loop.
					If seasonNum = My.Settings.StartSeason And _
					seasonSuffix = My.Settings.StartSeasonSub And _
					orgcode = My.Settings.StartOrgcode Then
						If LsvExOrg.CheckedItems.Count = 0 Then
							lsvitem.Checked = True
						End If
					End If
				
				End If

			End If
		Next

        ' Rows are ordered by the hidden Sort column.
        LsvExOrg.ListViewItemSorter = New ListViewItemComparer(LsvExOrg.Columns("Sort").Index)
		LsvExOrg.Sort()

        LsvExOrg.Initialized = True

        ' Scrolls the pre-checked row into view.
        If Me.LsvExOrg.CheckedItems.Count > 0 Then LsvExOrg.EnsureVisible(LsvExOrg.CheckedItems(0).Index)

    End Sub

    ''' <summary>
    ''' Reads the first checked row, saves it to My.Settings so the next load pre-checks it, then
    ''' closes the form, which triggers FormClosing.
    ''' </summary>
    Private Sub LsvExOrg_ItemChecked(sender As Object, e As ItemCheckedEventArgs) Handles LsvExOrg.ItemChecked

        If lsvExOrg.Initialized Then
            If LsvExOrg.CheckedItems.Count > 0 Then
                ' Val turns the Season text "24" into 24, while SeasonSubFromSeason takes the
                ' suffix from that same text.
                PublicSelectedSeason = CInt(Val(LsvExOrg.CheckedItems(0).SubItems("Season").Text))
                PublicSelectedSeasonSub = SeasonSubFromSeason(LsvExOrg.CheckedItems(0).SubItems("Season").Text)
                PublicSelectedOrgcode = LsvExOrg.CheckedItems(0).SubItems("Orgcode").Text
                PublicSelectedTheme = LsvExOrg.CheckedItems(0).SubItems("Theme").Text

                My.Settings.StartSeason = PublicSelectedSeason
                My.Settings.StartSeasonSub = PublicSelectedSeasonSub
                My.Settings.StartOrgcode = PublicSelectedOrgcode
                My.Settings.Save()
                Me.Close()
            End If
        End If

    End Sub

End Class
