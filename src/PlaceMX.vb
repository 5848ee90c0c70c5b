Public Class PlaceMX
    Inherits System.Windows.Forms.Form
End Class
