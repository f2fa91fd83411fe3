''' <summary>
''' A typed list of Image objects that adds nothing to List(Of Image).
''' </summary>
Friend Class PageImageList
    Inherits List(Of Image)

End Class
