' Finds images in an ImageList by a key whose extension may be left off, and applies an image,
' caption and tooltip to a paired menu item and toolbar button.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

Partial Module ModCommon
    ''' <summary>
    ''' Either item may be Nothing. The tooltip comes from the menu item's caption before Text
    ''' replaces it, with "..." and "&amp;" removed, so "&amp;Open..." becomes "Open".
    ''' </summary>
    Public Sub StripImage(ByRef Tsm As ToolStripItem, ByRef Tsb As ToolStripItem, ByRef Iml As ImageList, Key As String, Optional Text As String = "")
        Dim Idx As Integer
        Dim TipText As String
        'get tooltip text
        If Iml IsNot Nothing Then
            Idx = ImageListGetIndex(Iml, Key)
            If Idx >= 0 Then
                If Tsm IsNot Nothing Then Tsm.Image = Iml.Images(Idx)
                If Tsb IsNot Nothing Then Tsb.Image = Iml.Images(Idx)
            End If
        End If
        TipText = String.Empty
        If Tsm IsNot Nothing Then
            TipText = Tsm.Text.Replace("...", "")
            TipText = TipText.Replace("&", "")
            If Text <> "" Then Tsm.Text = Text
        End If
        'Skip menu if not provided
        If Tsb IsNot Nothing Then
            Tsb.ToolTipText = TipText
            If Text <> "" Then Tsb.Text = Text
        End If
    End Sub
    Public Function ImageListGetKey(Iml As ImageList, Key As String) As String
        Dim mRet As String = String.Empty
        Dim idx As Integer
        ' Truncate with "." is applied first. Then Key.png, Key.bmp and the bare key are tried in
        ' that order, the first key present wins, and "" means that none was found.
        Key = Truncate(Key, ".", "")
        Dim exts As EnumExt() = {EnumExt.png, EnumExt.bmp, EnumExt.None}
        For Each Ext As EnumExt In exts
            Dim KeyWithExt As String = Key
            If Ext <> EnumExt.None Then KeyWithExt &= ExtWithDot(Ext)
            idx = Iml.Images.IndexOfKey(KeyWithExt)
            If idx >= 0 Then
                mRet = KeyWithExt
                Exit For
            End If
        Next
        Return mRet
    End Function
    ''' <summary>
    ''' Uses the same search order as ImageListGetKey but returns the index, or -1 when no form of
    ''' the key exists.
    ''' </summary>
    Public Function ImageListGetIndex(Iml As ImageList, Key As String) As Integer
        Dim idx As Integer = -1
        Dim KeyWithExt As String
        Key = Truncate(Key, ".", "")
        Dim exts As EnumExt() = {EnumExt.png, EnumExt.bmp, EnumExt.None}
        For Each Ext As EnumExt In exts
            KeyWithExt = Key
            If Ext <> EnumExt.None Then KeyWithExt &= ExtWithDot(Ext)
            Dim idxKey As Integer = Iml.Images.IndexOfKey(KeyWithExt)
            If idxKey >= 0 Then
                idx = idxKey
                Exit For
            End If
        Next
        Return idx
    End Function
    ''' <summary>
    ''' Returns Nothing when no form of the key is found.
    ''' </summary>
    Public Function ImageListGetImage(Iml As ImageList, Key As String) As Image
        Dim mRet As Image = Nothing
        Dim Idx As Integer = ImageListGetIndex(Iml, Key)
        If Idx >= 0 Then mRet = Iml.Images(Idx)
        Return mRet
    End Function
End Module
