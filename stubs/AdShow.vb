' Stand-in for the ad service, which is not rebuilt: AdShow, called at the end of QuizPro's start,
' shows nothing.
Partial Module ModMain

   ''' <summary>
   ''' Shows nothing: there is no ad service here.
   ''' </summary>
   Public Sub AdShow()
   End Sub

End Module
