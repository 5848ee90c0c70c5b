''' <summary>
''' Progress window shown while the assembly design check runs.
''' </summary>
Public Class WaitForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents ProgressBar1 As ProgressBar

    Public Sub New()
        ProgressBar1 = New ProgressBar()
        ProgressBar1.Dock = DockStyle.Fill
        Controls.Add(ProgressBar1)
        ClientSize = New Size(400, 30)
    End Sub
End Class
