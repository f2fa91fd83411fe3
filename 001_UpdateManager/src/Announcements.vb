Partial Public Class Announcements

    ''' <summary>
    ''' The load handler is attached here rather than with Handles.
    ''' </summary>
    Public Sub New()

        InitializeComponent()
        AddHandler Me.Load, AddressOf Announcements_Load

    End Sub

    Private Sub axBrowser_NavigateError(ByVal pDisp As Object, ByRef URL As Object, ByRef Frame As Object, ByRef StatusCode As Object, ByRef Cancel As Boolean)

        ' A fixed notice is shown in place of the page that failed to load.
        WebBroAnnouncement.DocumentText = "" & _
 "<div style='font-name: arial; 
  Font-Size:  40px;
  Text-align: center;
  border: 0; 
  width: 100%; 
  margin: 0 0 0 0; 
  padding: 0 0 0 0;
  color: #3EC5D5;'>	
No announcements at this time<br>
</div>"

    End Sub

    ''' <summary>
    ''' The page shown; UpdateAnnouncements sets it. Empty shows nothing.
    ''' </summary>
    Public Property Url As String = ""

    Private Sub Announcements_Load(sender As Object, e As EventArgs)

        If Url <> "" Then WebBroAnnouncement.Navigate(Url)

    End Sub

    ''' <summary>
    ''' Shows the announcements at PathOrUrl, a page address (which is given the program and the
    ''' organization as query values) or a local file.
    ''' </summary>
    Public Sub UpdateAnnouncements(PathOrUrl As String, ProgId As String, Orgcode As String)

        Url = PathOrUrl
        If Url.StartsWith("http", StringComparison.OrdinalIgnoreCase) Then Url &= If(Url.Contains("?"), "&", "?") & "ProgId=" & ProgId & "&Orgcode=" & Orgcode
        Announcements_Load(Me, EventArgs.Empty)

    End Sub

    ''' <summary>
    ''' Clicking the group box reloads the announcement.
    ''' </summary>
    Private Sub GbxAnnouncements_Click(ByVal sender As Object, ByVal e As EventArgs) Handles GbxAnnouncements.Click

        WebBroAnnouncement.Refresh()

    End Sub

End Class
