''' <summary>
''' Windows form whose Load handler is empty, so loading runs no setup.
''' </summary>
Public Class ProgressForm

    Private Sub ProgressForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

End Class
