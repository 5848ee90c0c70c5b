Imports Inventor

''' <summary>
''' 合并水平排: for each checked phase, the solid bodies of the active part that carry that phase's
''' appearance are joined into one body, the first of them, so that 打断母线 (SplitBars) and
''' 水平排出图 (Draw4Bars) see one bar per phase. A body's phase is read as SplitBars reads it, from
''' the appearance name of its first face. All joins form one undo step.
''' </summary>
Public Class CombineBar
    Dim oDoc As PartDocument

    Private Sub CombineBar_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        oDoc = g_inventorApplication.ActiveDocument
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Dim oTR As Transaction = g_inventorApplication.TransactionManager.StartTransaction(oDoc, "合并水平排")
        If cbXSA.Checked Then CombinePhase("221,221,13", "平滑 - 黄色")
        If cbXSB.Checked Then CombinePhase("13,157,13", "平滑 - 深海绿色")
        If cbXSC.Checked Then CombinePhase("178,0,0", "平滑 - 红色")
        If cbXSN.Checked Then CombinePhase("48,135,227", "蓝色 - 墙漆 - 有光泽")
        oTR.End()
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Joins the phase's bodies (appearance name starting with the RGB text or the library name)
    ''' into the first one. A phase with fewer than two bodies is left as it is.
    ''' </summary>
    Private Sub CombinePhase(ByVal sRGB As String, ByVal sName As String)
        Dim oBase As SurfaceBody = Nothing
        Dim oTools As ObjectCollection = g_inventorApplication.TransientObjects.CreateObjectCollection
        For Each oBD As SurfaceBody In oDoc.ComponentDefinition.SurfaceBodies
            Dim sApp As String = oBD.Faces.Item(1).Appearance.DisplayName
            If sApp.StartsWith(sRGB) Or sApp.StartsWith(sName) Then
                If oBase Is Nothing Then
                    oBase = oBD
                Else
                    oTools.Add(oBD)
                End If
            End If
        Next
        If oTools.Count > 0 Then
            oDoc.ComponentDefinition.Features.CombineFeatures.Add(oBase, oTools, PartFeatureOperationEnum.kJoinOperation)
        End If
    End Sub
End Class
