' Dialog that renames the Inventor active document. Four text boxes each rebuild the prefix box as
' they change, and OK passes the prefix, number and type boxes to RenameFile. The wait cursor is
' shown only for the duration of that call, and the form closes afterwards. Cancel closes the form
' without renaming.
Imports Inventor

Public Class RenameTpFile

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click

        Me.Cursor = Cursors.WaitCursor
        RenameFile(g_inventorApplication.ActiveDocument, tbPrefix.Text, tbNum.Text, tbType.Text)
        Me.Cursor = Cursors.Default

        Me.Close()

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click

        Me.Close()

    End Sub

    Private Sub tbFeatureNum_TextChanged(sender As Object, e As EventArgs) Handles tbFeatureNum.TextChanged

        ' Drawing type is joined to the product number with no separator. For example, D, 123, 45
        ' and 6 give D123.45.6, and all-empty parts still give "..".
        tbPrefix.Text = tbDrawingType.Text & tbProductNum.Text & "." & tbSalesNum.Text & "." & tbFeatureNum.Text

    End Sub

    Private Sub tbProductNum_TextChanged(sender As Object, e As EventArgs) Handles tbProductNum.TextChanged

        tbPrefix.Text = tbDrawingType.Text & tbProductNum.Text & "." & tbSalesNum.Text & "." & tbFeatureNum.Text

    End Sub

    Private Sub tbDrawingType_TextChanged(sender As Object, e As EventArgs) Handles tbDrawingType.TextChanged

        tbPrefix.Text = tbDrawingType.Text & tbProductNum.Text & "." & tbSalesNum.Text & "." & tbFeatureNum.Text

    End Sub

    Private Sub tbSalesNum_TextChanged(sender As Object, e As EventArgs) Handles tbSalesNum.TextChanged

        tbPrefix.Text = tbDrawingType.Text & tbProductNum.Text & "." & tbSalesNum.Text & "." & tbFeatureNum.Text

    End Sub

End Class
