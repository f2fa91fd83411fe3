Imports System.Runtime.InteropServices

' A class to simplify creating and customizing Tooltips
Public Class CustomTip

   ''' <summary>An enumerated list of ToolTipStyles.</summary>
   Private Enum EnumToolTipStyle
      ''' <summary>A Balloon style tooltip.</summary>
      TTS_BALLOON = &H40
      ''' <summary>A border style tooltip.</summary>
      WS_BORDER = &H800000
      ''' <summary>
      ''' If the TTS_NOPREFIX value is set, GetWindowsLong preserves the ampersand
      ''' character (&) in the tooltip text and does not convert the two characters into an optional
      ''' accelerator for display, but displays them both.
      ''' </summary>
      ''' <remarks>
      ''' The TTS_NOPREFIX value can be used to prevent GetWindowsLong
      ''' from stripping ampersand characters from a string thats used as tooltip text.
      ''' </remarks>
      TTS_NOPREFIX = &H2
      ''' <summary>Set a Tooltip windows Caption.</summary>
      TTM_SETTITLE = &H420
      ''' <summary>Used to update the tooltip text for a tool..</summary>
      TTM_UPDATETIPTEXT = &H40C
      ''' <summary>Sets the background color in a ToolTip control.</summary>
      TTM_SETTIPBKCOLOR = &H413
      ''' <summary>Sets the text color in a ToolTip control.</summary>
      TTM_SETTIPTEXTCOLOR = &H414
   End Enum

   ''' <summary>An Enumerated list of Icons available to the balloon ToolTip</summary>
   Private Enum EnumToolTipIcon
      TTI_INFO = 1
      TTI_WARNING
      TTI_ERROR
   End Enum

   Public Sub CustomBalloon(Tip As System.Windows.Forms.ToolTip, _
     forecolor As Color, backcolor As Color, _
     Optional style As Integer = 0)

      ' First, access the tooltips underlying window

      Dim win As NativeWindow = _
       CType(GetType(System.Windows.Forms.ToolTip).GetField("window", _
       Reflection.BindingFlags.Instance Or _
       Reflection.BindingFlags.NonPublic).GetValue(Tip), NativeWindow)

      ' Add the current window style and the no-prefix style to the style passed
      style = style Or Win32.GetWindowLong(win.Handle, Win32.GWL_STYLE)
      style = style Or EnumToolTipStyle.TTS_NOPREFIX

      ' Add the new style
      Win32.SetWindowLong(win.Handle, Win32.GWL_STYLE, style)

      ' Set the tooltip colors
      SetToolTipBackColor(win, backcolor)
      SetToolTipForeColor(win, forecolor)

   End Sub

   ''' <summary>Sets the ToolTip's caption.</summary>
   ''' <param name="Tip">A tooltip object.</param>
   ''' <param name="Caption">The tooltips caption.</param>
   Private Sub SetToolTipCaption(Tip As NativeWindow, Caption As String)
      Win32.SendMessage(Tip.Handle, EnumToolTipStyle.TTM_SETTITLE, _
       EnumToolTipIcon.TTI_WARNING, Caption)
   End Sub
   Private Sub SetToolTipBackColor(Tip As NativeWindow, c As Color)
      Dim backc As Integer = _
       System.Drawing.ColorTranslator.ToWin32(Color.FromArgb( _
       Convert.ToInt32(c.R), Convert.ToInt32(c.G), Convert.ToInt32(c.B)))

      Win32.SetToolColors(Tip.Handle, EnumToolTipStyle.TTM_SETTIPBKCOLOR, backc, 0)

   End Sub
   Private Sub SetToolTipForeColor(Tip As NativeWindow, c As Color)
      Dim forec As Integer = _
       System.Drawing.ColorTranslator.ToWin32(Color.FromArgb( _
       Convert.ToInt32(c.R), Convert.ToInt32(c.G), Convert.ToInt32(c.B)))

      Win32.SetToolColors(Tip.Handle, EnumToolTipStyle.TTM_SETTIPTEXTCOLOR, forec, 0)

   End Sub


End Class
