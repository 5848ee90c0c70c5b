''' <summary>
''' 编辑铜排: the parameters of the busbar occurrence selOcc, one labelled box per name in
''' lisParamName holding the millimetre value at the same index of lisParamValue (both filled by the
''' marking menu). OK writes them back to the part in centimetres, in one transaction; for type 7 the
''' last box is Height2 - Height, so Height2 gets Height plus that value.
''' </summary>
Public Class frmEditTP
    Inherits System.Windows.Forms.Form

    Private ReadOnly boxes As New List(Of TextBox)
    Private WithEvents btnOK As Button
    Private WithEvents btnCancel As Button

    Public Sub New()
        Text = "编辑铜排"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        Dim y As Integer = 12
        For i As Integer = 0 To lisParamName.Count - 1
            Controls.Add(New Label With {.Text = lisParamName(i), .Location = New Point(12, y + 3), .AutoSize = True})
            Dim tb As New TextBox With {.Name = lisParamName(i), .Text = lisParamValue(i), .Location = New Point(100, y), .Width = 120}
            Controls.Add(tb)
            boxes.Add(tb)
            y = y + 30
        Next
        btnOK = New Button With {.Name = "btnOK", .Text = "确定", .Location = New Point(12, y + 6)}
        btnCancel = New Button With {.Name = "btnCancel", .Text = "取消", .Location = New Point(145, y + 6)}
        Controls.Add(btnOK)
        Controls.Add(btnCancel)
        AcceptButton = btnOK
        CancelButton = btnCancel
        ClientSize = New Size(232, y + 42)
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Dim oDoc As Inventor.Document = selOcc.Definition.Document
        Dim oParams As Inventor.Parameters = selOcc.Definition.Parameters
        Dim oTrans As Inventor.Transaction = g_inventorApplication.TransactionManager.StartTransaction(g_inventorApplication.ActiveDocument, "编辑铜排")
        For i As Integer = 0 To boxes.Count - 1
            If tpXingHao = 7 And i = boxes.Count - 1 Then
                oParams(lisParamName(i)).Value = (CDbl(boxes(0).Text) + CDbl(boxes(i).Text)) / 10
            Else
                oParams(lisParamName(i)).Value = CDbl(boxes(i).Text) / 10
            End If
        Next
        oDoc.Update()
        g_inventorApplication.ActiveDocument.Update()
        oTrans.End()
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class
