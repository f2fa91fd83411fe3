''' <summary>
''' Rtz is the program's markup of question and answer text. A tag stands between ├ and ┤ (in the
''' data also between »\ and «). Format tags are RTF control words (├\b1┤ … ├\b0┤, \i, \ul).
''' Layout tags are ├Li n┤ (indent wrapped lines n pixels from the left margin), ├ZTab n┤ and
''' ├X n┤ (go on at column n), ├Halfline┤ (half a line of space). ├C n┤ takes colour n of
''' SettingsColors, ├F fontx,size,b,i,u┤ a font of SettingsFonts, and ├BarHighON style,colour┤ …
''' ├BarHighOFF┤ draws a bar under the text. Any other text goes through unchanged.
''' </summary>
Module ModRtz

    Public Enum EnumMarkupScheme
        Rtz
        Rtf
        Html
    End Enum

    Public Enum EnumBarStyle
        None
        Thick
    End Enum

    Public Enum EnumHiliteMode
        None
        KeywordsVerse
        Keywords
    End Enum

    Public Enum EnumHiliteStyle
        None
        Bold
        KeywordsRoundInverse
    End Enum

    ' Drawing position on a page or picture: PrintX/PrintY are the place of the next text,
    ' PrintMarginLeft is where each line starts.
    Public PrintFont As Font = SystemFonts.DefaultFont
    Public PrintX As Single
    Public PrintY As Single
    Public PrintMarginLeft As Single

    Private Const RtzBeg As String = "├"

    Private Structure StructRtzStyle
        Dim FontName As String
        Dim Size As Single
        Dim Bold, Italic, Underline, Bar As Boolean
        Dim Color, BarColor As Color
    End Structure

    ''' <summary>
    ''' Starts drawing with Font at the top-left margin. On paper (ToPrinter) the margins are the
    ''' stock margins of ModPrint for the paper size, moved by the two adjustments; on screen they
    ''' are 5 pixels. The callers draw one column.
    ''' </summary>
    Public Sub PrintStart(ToPrinter As Boolean, PaperSize As ModPrint.EnumPaperSize, Font As Font, Columns As Integer, MarginLeftAdjust As Integer, MarginTopAdjust As Integer, Landscape As Boolean)
        Dim MarginLeft As Integer = 5
        Dim MarginTop As Integer = 5
        If ToPrinter Then
            PdocBeginPrint(PdocGlobal, Printing.PrintAction.PrintToPrinter, PaperSize, Landscape, MarginLeftAdjust, MarginTopAdjust, MarginLeft, MarginTop, False)
        End If
        PrintFont = Font
        PrintMarginLeft = MarginLeft
        PrintX = MarginLeft
        PrintY = MarginTop
    End Sub

    ''' <summary>The colour tag of a SettingsColors entry; without ColorFlag everything is black.</summary>
    Public Function RtzColorx(Color As ModSettings.EnumSettingsColors, ColorFlag As Boolean) As String
        Return RtzBeg & "C" & RtzColorGet(Color, ColorFlag) & RtzEnd
    End Function

    ''' <summary>The SettingsColors index that a colour tag or RtzBarHighONx takes.</summary>
    Public Function RtzColorGet(Color As ModSettings.EnumSettingsColors, ColorFlag As Boolean) As String
        If Not ColorFlag Then Color = ModSettings.EnumSettingsColors.Black
        Return CInt(Color).ToString
    End Function

    ''' <summary>Starts a bar of Color (from RtzColorGet) under the text, up to ├BarHighOFF┤. The callers pass Inverse False; no other form is drawn.</summary>
    Public Function RtzBarHighONx(Style As EnumBarStyle, Color As String, Inverse As Boolean) As String
        Return RtzBeg & "BarHighON" & CInt(Style).ToString & "," & Color & RtzEnd
    End Function

    ''' <summary>The font tag: a SettingsFonts entry at Size points; Bold, Italic and Underline are on when not 0.</summary>
    Public Function RtzFontx(Fontx As ModSettings.EnumSettingsFonts, Size As Single, Bold As Integer, Italic As Integer, Underline As Integer) As String
        Return RtzBeg & "F" & CInt(Fontx).ToString & "," & Size.ToString(Globalization.CultureInfo.InvariantCulture) & "," &
            If(Bold <> 0, "1", "0") & "," & If(Italic <> 0, "1", "0") & "," & If(Underline <> 0, "1", "0") & RtzEnd
    End Function

    ''' <summary>
    ''' Puts Text at the column that aligns it within Width pixels from X, measured with g in
    ''' PrintFont (after the font tag Fontx when one is given).
    ''' </summary>
    Public Function RtzJustify(g As Graphics, Align As HorizontalAlignment, Text As String, X As Integer, Width As Integer, Fontx As String) As String
        Dim TextWidth As Single
        RtzLayout(g, False, Fontx & Text, 0, 0, 0, False, False, TextWidth)
        Dim Column As Single = X
        Select Case Align
            Case HorizontalAlignment.Right : Column = X + Width - TextWidth
            Case HorizontalAlignment.Center : Column = X + (Width - TextWidth) / 2
        End Select
        Return Fontx & RtzBeg & "X" & CInt(Column).ToString & RtzEnd & Text
    End Function

    ''' <summary>
    ''' Lays out Rtz text Width pixels wide (Wrap breaks lines at spaces) from X pixels right of
    ''' PrintMarginLeft and Y pixels below PrintY, and returns its lines with their tags. Draw also
    ''' draws it on g; Advance leaves PrintX/PrintY after the text, else they stay where they were.
    ''' </summary>
    Public Function RtzParse(g As Graphics, Wrap As Boolean, Text As String, Width As Integer, X As Integer, Y As Integer, Draw As Boolean, Advance As Boolean) As String()
        Return RtzLayout(g, Wrap, Text, Width, X, Y, Draw, Advance, 0).ToArray
    End Function

    Private Function RtzLayout(g As Graphics, Wrap As Boolean, Arg As String, Width As Integer, X As Integer, Y As Integer, Draw As Boolean, Advance As Boolean, ByRef TextWidth As Single) As List(Of String)
        Dim SaveX As Single = PrintX
        Dim SaveY As Single = PrintY
        Dim Lines As New List(Of String)
        Dim Line As New Text.StringBuilder
        Dim Style As New StructRtzStyle
        Style.FontName = PrintFont.Name
        Style.Size = PrintFont.Size
        Style.Bold = PrintFont.Bold
        Style.Italic = PrintFont.Italic
        Style.Underline = PrintFont.Underline
        Style.Color = Color.Black
        Dim Fnt As Font = PrintFont
        Dim Left As Single = PrintMarginLeft + X
        Dim Indent, LineHeight As Single
        Dim LineWords As Integer
        Dim Wrapped As Boolean
        TextWidth = 0
        PrintX = Left
        PrintY += Y

        For Each Token As String In RtzTokens(Arg)
            If Token = vbLf Then
                Lines.Add(Line.ToString)
                Line.Clear()
                PrintY += If(LineHeight = 0, Fnt.GetHeight(g), LineHeight)
                PrintX = Left
                Indent = 0 : LineHeight = 0 : LineWords = 0 : Wrapped = False
            ElseIf Token.StartsWith(RtzBeg) Then
                Line.Append(Token & RtzEnd)
                Dim Tag As String = Token.Substring(1)
                Dim Nbr As Integer = CInt(Val(New String(Tag.SkipWhile(Function(C) Char.IsLetter(C)).ToArray)))
                Select Case True
                    Case Tag.StartsWith("\b") : Style.Bold = Not Tag.EndsWith("0")
                    Case Tag.StartsWith("\i") : Style.Italic = Not Tag.EndsWith("0")
                    Case Tag.StartsWith("\ul") : Style.Underline = Not (Tag.EndsWith("0") Or Tag = "\ulnone")
                    Case Tag.StartsWith("Li")
                        Indent = Nbr
                        PrintX = Math.Max(PrintX, Left + Nbr)
                    Case Tag.StartsWith("ZTab"), Tag.StartsWith("X")
                        PrintX = Left + Nbr
                    Case Tag = "Halfline"
                        PrintY += Fnt.GetHeight(g) / 2
                    Case Tag = "BarHighOFF"
                        Style.Bar = False
                    Case Tag.StartsWith("BarHighON")
                        Style.Bar = True
                        Style.BarColor = SettingsColors(0, CInt(Val(Tag.Split(","c)(1)))).Color
                    Case Tag.StartsWith("C")
                        Style.Color = SettingsColors(0, Nbr).Color
                    Case Tag.StartsWith("F")
                        Dim Parts() As String = Tag.Substring(1).Split(","c)
                        Style.FontName = SettingsFonts(0, CInt(Val(Parts(0)))).Font.Name
                        Style.Size = Single.Parse(Parts(1), Globalization.CultureInfo.InvariantCulture)
                        Style.Bold = Parts(2) = "1"
                        Style.Italic = Parts(3) = "1"
                        Style.Underline = Parts(4) = "1"
                End Select
                Fnt = FontSet(Style.FontName, Style.Size, Style.Bold, Style.Italic, Style.Underline)
            Else
                If Token = " " And Wrapped And LineWords = 0 Then Continue For
                Dim W As Single = MeasureTextWidth(g, Token, Fnt)
                If Wrap And Token <> " " And LineWords > 0 And PrintX + W > Left + Width Then
                    Lines.Add(Line.ToString.TrimEnd)
                    Line.Clear()
                    PrintY += LineHeight
                    PrintX = Left + Indent
                    LineHeight = 0 : LineWords = 0 : Wrapped = True
                End If
                If Draw Then
                    g.DrawString(Token, Fnt, New SolidBrush(Style.Color), PrintX, PrintY, StringFormat.GenericTypographic)
                    If Style.Bar Then g.FillRectangle(New SolidBrush(Style.BarColor), PrintX, PrintY + Fnt.GetHeight(g), W, Fnt.GetHeight(g) / 8)
                End If
                PrintX += W
                TextWidth = Math.Max(TextWidth, PrintX - Left)
                LineHeight = Math.Max(LineHeight, Fnt.GetHeight(g))
                If Token <> " " Then LineWords += 1
                Line.Append(Token)
            End If
        Next
        Lines.Add(Line.ToString)
        PrintY += LineHeight

        If Not Advance Then
            PrintX = SaveX
            PrintY = SaveY
        End If
        Return Lines
    End Function

    ''' <summary>
    ''' Splits Rtz text into tags (├ and the tag, without ┤), line feeds, single spaces and words.
    ''' Carriage returns are dropped. A tag that meets the next ├ before its ┤ ends there.
    ''' </summary>
    Private Function RtzTokens(Arg As String) As List(Of String)
        Dim Tokens As New List(Of String)
        Dim I As Integer
        Do While I < Len(Arg)
            Dim C As Char = Arg(I)
            Dim J As Integer
            If C = RtzBeg Or (C = "»"c AndAlso I + 1 < Arg.Length AndAlso Arg(I + 1) = "\"c) Then
                Dim EndChar As String = If(C = "»"c, "«", RtzEnd)
                J = Arg.IndexOf(EndChar, I + 1)
                Dim NextBeg As Integer = Arg.IndexOf(RtzBeg, I + 1)
                If J < 0 Then J = Arg.Length
                If NextBeg >= 0 And NextBeg < J Then
                    Tokens.Add(RtzBeg & Arg.Substring(I + 1, NextBeg - I - 1))
                    I = NextBeg
                Else
                    Tokens.Add(RtzBeg & Arg.Substring(I + 1, J - I - 1))
                    I = J + 1
                End If
            ElseIf C = vbCr Then
                I += 1
            ElseIf C = vbLf Or C = " "c Then
                Tokens.Add(C)
                I += 1
            Else
                J = I
                Do While J < Arg.Length AndAlso Not (Arg(J) = " "c Or Arg(J) = vbLf Or Arg(J) = vbCr Or Arg(J) = RtzBeg Or (Arg(J) = "»"c AndAlso J + 1 < Arg.Length AndAlso Arg(J + 1) = "\"c))
                    J += 1
                Loop
                Tokens.Add(Arg.Substring(I, J - I))
                I = J
            End If
        Loop
        Return Tokens
    End Function

    ''' <summary>The text without any tag.</summary>
    Public Function RtzFormatStrip(Arg As String) As String
        Return String.Concat(RtzTokens(Arg).Where(Function(T) Not T.StartsWith(RtzBeg)))
    End Function

    ''' <summary>Plain text: a move to a column or indent becomes a tab, every other tag goes.</summary>
    Public Function RtzToPlain(Arg As String) As String
        Dim Result As New Text.StringBuilder
        For Each Token As String In RtzTokens(Arg)
            If Not Token.StartsWith(RtzBeg) Then
                Result.Append(Token)
            ElseIf (Token.StartsWith("├Li") Or Token.StartsWith("├ZTab") Or Token.StartsWith("├X")) And Val(Token.TrimStart("├LiZTabX".ToCharArray)) > 0 Then
                Result.Append(vbTab)
            End If
        Next
        Return Result.ToString
    End Function

    ''' <summary>
    ''' The RTF body of Rtz text, for a document headed by RtfFontTable and RtfColorTable. RTF
    ''' control words already in the text stay; braces and other than ASCII characters are escaped.
    ''' Indents are in twips (15 a pixel) and hang, so the text after ├Li n┤ starts at a tab.
    ''' </summary>
    Public Function RtzToRtf(Arg As String) As String
        Dim Result As New Text.StringBuilder
        Dim HalfPoints As Integer = 24
        For Each Token As String In RtzTokens(Arg)
            If Token = vbLf Then
                Result.Append("\par ")
            ElseIf Token.StartsWith(RtzBeg) Then
                Dim Tag As String = Token.Substring(1)
                Dim Nbr As Integer = CInt(Val(New String(Tag.SkipWhile(Function(C) Char.IsLetter(C)).ToArray)))
                Select Case True
                    Case Tag.StartsWith("\") : Result.Append(Tag & " ")
                    Case Tag.StartsWith("Li") : Result.Append("\fi-" & (Nbr * 15).ToString & "\li" & (Nbr * 15).ToString & "\tab ")
                    Case Tag.StartsWith("ZTab"), Tag.StartsWith("X") : If Nbr > 0 Then Result.Append("\tab ")
                    Case Tag = "Halfline" : Result.Append("{\fs" & (HalfPoints \ 2).ToString & "\par}")
                    Case Tag = "BarHighOFF" : Result.Append("\ulnone ")
                    Case Tag.StartsWith("BarHighON") : Result.Append("\ulth ")
                    Case Tag.StartsWith("C") : Result.Append("\cf" & (Nbr + 1).ToString & " ")
                    Case Tag.StartsWith("F")
                        Dim Parts() As String = Tag.Substring(1).Split(","c)
                        HalfPoints = CInt(Single.Parse(Parts(1), Globalization.CultureInfo.InvariantCulture) * 2)
                        Result.Append("\f" & Parts(0) & "\fs" & HalfPoints.ToString & "\b" & Parts(2) & "\i" & Parts(3) & "\ul" & Parts(4) & " ")
                End Select
            Else
                For Each C As Char In Token
                    Select Case True
                        Case C = "{"c Or C = "}"c : Result.Append("\" & C)
                        Case AscW(C) > 127 : Result.Append("\u" & CShort(AscW(C) - If(AscW(C) > 32767, 65536, 0)).ToString & "?")
                        Case Else : Result.Append(C)
                    End Select
                Next
            End If
        Next
        Return Result.ToString
    End Function

    ''' <summary>The RTF font table: \f n is SettingsFonts entry n, as in the font tags.</summary>
    Public Function RtfFontTable(Charset As Boolean) As String
        Dim Result As String = "{\fonttbl"
        For I As Integer = 0 To SettingsFonts.GetUpperBound(1)
            Result &= "{\f" & I.ToString & "\fnil" & If(Charset, "\fcharset0", "") & " " & SettingsFonts(0, I).Font.Name & ";}"
        Next
        Return Result & "}"
    End Function

    ''' <summary>The RTF colour table: \cf n+1 is SettingsColors entry n, as in the colour tags.</summary>
    Public Function RtfColorTable() As String
        Dim Result As String = "{\colortbl ;"
        For I As Integer = 0 To SettingsColors.GetUpperBound(1)
            With SettingsColors(0, I).Color
                Result &= "\red" & .R.ToString & "\green" & .G.ToString & "\blue" & .B.ToString & ";"
            End With
        Next
        Return Result & "}"
    End Function

End Module
