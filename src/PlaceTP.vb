Public Class PlaceTP
    Inherits System.Windows.Forms.Form
End Class
