''' <summary>
''' Holds one named theme as a flat set of read-write String properties, grouped by the section
''' comments into palette, background, border, accent, text, semantic, code, shadow, button, navbar
''' and component values. The class has no constructor, methods or validation, so it never checks
''' that a value is well formed and never derives one value from another. Related entries such as
''' AccentGradientStart and AccentGradientEnd stay consistent only if the code that assigns them
''' keeps them so. Every property is auto-implemented with no initializer, so any member left
''' unassigned reads as Nothing, and instances share no state.
''' </summary>
Public Class ThemeOption

    Public Property Name As String
    Public Property BaseStyles As String
    Public Property AccentColor As String
    Public Property CurrentTheme As String
    Public Property BgColor As String
    Public Property Quote As String
    Public Property QuoteAccent As String

    ' ── Core Palette (existing) ──────────────────────────────────────
    Public Property CardHover As String
    Public Property BorderDefault As String
    Public Property TextPrimary As String
    Public Property TextSecondary As String
    Public Property Radius As String
    Public Property FontFamily As String
    Public Property LabelLetter As String

    ' ── Backgrounds ──────────────────────────────────────────────────
    Public Property BgSecondary As String
    Public Property BgTertiary As String
    Public Property BgModal As String
    Public Property BgInput As String
    Public Property BgProgressBar As String

    ' ── Borders ──────────────────────────────────────────────────────
    Public Property BorderSubtle As String
    Public Property BorderStrong As String
    Public Property BorderAccent As String

    ' ── Accent ───────────────────────────────────────────────────────
    Public Property AccentDark As String
    Public Property AccentGlow As String
    Public Property AccentGradientStart As String
    Public Property AccentGradientEnd As String

    ' ── Text ─────────────────────────────────────────────────────────
    Public Property TextMuted As String
    Public Property TextDisabled As String
    Public Property TextAccent As String

    ' ── Semantic ─────────────────────────────────────────────────────
    Public Property Success As String
    Public Property SuccessBg As String
    Public Property SuccessBorder As String

    Public Property Danger As String
    Public Property DangerRed As String
    Public Property DangerBg As String
    Public Property DangerBorder As String

    Public Property Warning As String
    Public Property WarningBg As String
    Public Property WarningBorder As String

    Public Property Info As String
    Public Property InfoBg As String
    Public Property InfoBorder As String

    ' ── Code / Explanation ───────────────────────────────────────────
    Public Property ExplainBg As String
    Public Property ExplainAccent As String
    Public Property CodeBg As String
    Public Property CodeText As String
    Public Property CodeBorder As String

    ' ── Shadows ──────────────────────────────────────────────────────
    Public Property ShadowSm As String
    Public Property ShadowMd As String
    Public Property ShadowLg As String
    Public Property ShadowInput As String
    Public Property ShadowInputFocus As String
    Public Property ShadowAccent As String

    ' ── Buttons ──────────────────────────────────────────────────────
    Public Property BtnEditBg As String
    Public Property BtnEditHover As String
    Public Property BtnEditBorder As String

    ' ── Navbar ───────────────────────────────────────────────────────
    Public Property NavbarBorder As String
    Public Property NavbarShadow As String

    ' ── Component-Level ──────────────────────────────────────────────
    Public Property OptionPillSelected As String
    Public Property OptionPillFeedback As String
    Public Property QuoteBg As String
    Public Property QuoteBorder As String
    Public Property QuoteCiteEm As String

End Class
