Public Class CombineBar
    Inherits System.Windows.Forms.Form
End Class
