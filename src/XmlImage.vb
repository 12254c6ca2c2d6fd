''' <summary>
''' An element of Information.Images.
''' </summary>
Public Class XmlImage
End Class
