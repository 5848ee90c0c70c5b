Public Class PlaceBreak
    Inherits System.Windows.Forms.Form
End Class
