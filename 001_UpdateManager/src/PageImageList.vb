''' <summary>
''' A list of images with no members beyond those of List(Of Image).
''' </summary>
Friend Class PageImageList
	Inherits List(Of Image)
End Class
