Public Class PlaceHole
    Inherits System.Windows.Forms.Form
End Class
