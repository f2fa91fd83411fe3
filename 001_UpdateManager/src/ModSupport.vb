' Support helpers: find and open the compiled help file, show the support dialog modally, and work
' out the date support ends from Season, SeasonSub and OrgCodex. FrmSupport shows that date to the
' user.
Imports System.Environment
Imports System.IO
Imports System.Net.Dns

Public Module ModSupport

    Public Sub HelpShow(Frm As Form)

        Dim FileHelp As String = PathProgFilesCommonHelp & "\" & My.Application.Info.AssemblyName
        ' These replacements map several program names onto a shared help file base name.
        FileHelp = FileHelp.Replace("Learn-Pro", "Quiz-Pro")
        FileHelp = FileHelp.Replace("Sword-Drill", "Quiz-Pro")
        FileHelp = FileHelp.Replace("SwordDrill", "Quiz-Pro")
        FileHelp = FileHelp.Replace("Xtras", "Study-Pro")
        ' The candidates are tried in order: the plain name, then the name with the OrgCodex
        ' suffix, then the name with _ZZ; the first .chm that exists opens, and if none exists
        ' nothing happens.
        Dim FileNames() As String = {FileHelp, _
                                     FileHelp & "_" & OrgCodex.ToString, _
                                     FileHelp & "_" & "ZZ"}

        For Each FileName In FileNames
            Dim FiHelp As New FileInfo(FileName & ".chm")
            If FiHelp.Exists Then
                Err.HelpFile = FiHelp.FullName
                Help.ShowHelp(Frm, Err.HelpFile)
                Exit Sub
            End If
        Next

    End Sub

    Public Sub HelpSupport()

        ' Disposing the default FrmSupport instance makes the next call build a new form and run
        ' its Load handler again.
        With FrmSupport
            .ShowDialog()
            .Dispose()
        End With

    End Sub

    Public Function HelpEnds() As Date

        Dim StrHelpEnds As String = String.Empty
        ' Any non-empty SeasonSub gives the 11/30 date, whatever OrgCodex is.
        If SeasonSub <> "" Then
            ' The string is Season, then month and day, enclosed in # signs, and it is converted
            ' by CDate at the end.
            StrHelpEnds = "#" & Season.ToString & "/11/30#"
        Else
            Select Case OrgCodex
                Case EnumOrgcodex.IVLF, EnumOrgcodex.NSBA
                    StrHelpEnds = "#" & Season.ToString & "/8/31#"
                Case EnumOrgcodex.AACS, EnumOrgcodex.WELS, EnumOrgcodex.LCMS
                    StrHelpEnds = "#" & Season.ToString & "/4/30#"
                ' Any organisation not listed above gets the 5/30 date.
                Case Else
                    StrHelpEnds = "#" & Season.ToString & "/5/30#"
            End Select
        End If

        Return CDate(StrHelpEnds)

    End Function

End Module
