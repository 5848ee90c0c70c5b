Public Class frmEditTP
    Inherits System.Windows.Forms.Form
End Class
