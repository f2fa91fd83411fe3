Public Class GameTests
    <Fact>
    Public Sub Explore()
        QpEnv.Init()
        Dim Mdi As New FrmMdi
        Mdi.Show()
        Dim Msgs = Drive(Sub() Mdi.MnuStudy.PerformClick(), Sub(F)
                                                                If TypeOf F Is FrmStart Then
                                                                    Dim S = DirectCast(F, FrmStart)
                                                                    Console.WriteLine("start " & S.PublicTarget.ToString & " " & S.PublicStyle.ToString)
                                                                    S.BeginInvoke(New Action(AddressOf S.ButExOk.PerformClick))
                                                                End If
                                                            End Sub)
        Console.WriteLine(String.Join("|", Msgs))
        Dim G = Mdi.MdiChildren.OfType(Of FrmGame).Single
        Console.WriteLine(G.Text)
    End Sub
End Class
