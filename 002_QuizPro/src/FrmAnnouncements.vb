''' <summary>
''' Shows announcements in a window sized from its owner, passing the three public fields to
''' Announcements1 on load, so they must be set beforehand; AnnouncementsShowing stays true from
''' load until close.
''' </summary>
Public Class FrmAnnouncements

  Public PublicPathOrUrl As String = String.Empty
  Public PublicProgId As String = String.Empty
  Public PublicOrgcode As String = String.Empty
  Sub New()

    ' This call is required by the designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.

  End Sub

  Private Sub FrmAnnouncement_Closed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Closed
    AnnouncementsShowing = False
  End Sub

  Private Sub FrmAnnouncement_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    ' Owner must be set before showing, since it is read here; a 1200x800 owner gives a 900x400
    ' window.
    Me.Width = CInt(Owner.Width * 0.75)
    Me.Height = CInt(Owner.Height * 0.5)
    Me.CenterToScreen()
    Announcements1.UpdateAnnouncements(PublicPathOrUrl, PublicProgId, PublicOrgcode)
    AnnouncementsShowing = True
  End Sub
End Class
