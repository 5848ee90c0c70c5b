' Places busbar clamp parts into an Inventor assembly with flush constraints, picks an extrusion
' direction from two faces, reads busbar settings from an Excel sheet, and renumbers busbar part
' files on disk. PlaceMXJ expects lisAll shaped the way ReadExcelValue builds it: a list of
' ArrayLists whose even indexes hold column-1 labels and whose odd indexes hold sheet values
' divided by 10. RenameFile first collects the distinct part documents, then works out a number
' for each through HasSN, HasErpNum and HasExistingFileNum. It moves the file through
' ChangeDiskFileName, swaps the occurrences over, and saves the assembly last.
Imports Inventor
Imports System.IO
Imports System.Reflection

Partial Module Util

    ''' <summary>
    '''  排Z或J型铜排(type:1、3)           
    ''' </summary>
    ''' <param name="lisAll">类型（夹具）排数（厚度）</param>
    ''' <remarks></remarks>
    Public Function PlaceMXJ(ByVal oDef As AssemblyComponentDefinition, ByVal newName As String, ByVal newNameNp As String, ByVal lisAll As ArrayList) As Boolean

        ' These proxies are shared by both passes and both occurrences; each CreateGeometryProxy
        ' call overwrites one as an out argument, so every AddConstraint uses the proxy made just
        ' before it.
        Dim wp_top As WorkPlaneProxy
        Dim wp_bottom As WorkPlaneProxy
        Dim wp_leftRight As WorkPlaneProxy
        Dim cabinetWidth As Double = 0 '柜宽
        Dim cabinetHeight As Double = 0 '柜高

        ' tpLis needs at least 8 entries. Only odd indexes are read: 1 is the top offset, 3 is
        ' subtracted from the cabinet height, 5 is the side inset and 7 is the spacing parameter.
        Dim tpLis As ArrayList = CType(lisAll(0), ArrayList)

        ' An exception in either pass returns False, but occurrences and constraints added before
        ' the failure stay in the assembly.
        Try
            '先排第一行Z
            For i As Integer = 1 To 2
                ' The loop runs exactly twice, once per side. Each pass places a new copy of
                ' newName at the origin and lets the constraints below move it into position.
                Dim copyOccurrence As ComponentOccurrence = AddComponentPos(newName, 0, g_inventorApplication.TransientGeometry.CreatePoint(0, 0, 0))

                Dim pt As PartComponentDefinition = copyOccurrence.Definition

                ' Only this first part gets its spacing parameter set; the optional second part
                ' below is placed without it.
                pt.Parameters.Item("铜排相距").Value = tpLis(7)

                cabinetWidth = CDbl(oDef.Parameters.Item("柜宽").Value) '柜宽
                cabinetHeight = CDbl(oDef.Parameters.Item("柜高").Value) '柜高

                '上边重合
                Dim zoDefWorkPlanesTop As WorkPlane = oDef.WorkPlanes(2)
                ' The assembly planes are taken by index (2 top, 3 bottom, 1 left-right), while
                ' the part's bottom and left-right planes are looked up by name.
                Dim ptDefWorkPlanesTop As WorkPlane = copyOccurrence.Definition.WorkPlanes(1)     '上边
                copyOccurrence.CreateGeometryProxy(ptDefWorkPlanesTop, wp_top)
                AddConstraint(zoDefWorkPlanesTop, wp_top, "Flush", tpLis(1))

                '下边重合
                Dim zoDefWorkPlanesBottom As WorkPlane = oDef.WorkPlanes(3)
                Dim ptDefWorkPlanesBottom As WorkPlane = copyOccurrence.Definition.WorkPlanes("WP_Bottom")     '下边
                copyOccurrence.CreateGeometryProxy(ptDefWorkPlanesBottom, wp_bottom)
                ' The bottom offset is measured from the cabinet height. For example, a height of
                ' 200 and tpLis(3) = 15 give a flush offset of 185.
                AddConstraint(zoDefWorkPlanesBottom, wp_bottom, "Flush", cabinetHeight - tpLis(3))

                '左右
                Dim zoDefWorkPlanesLeftRight As WorkPlane = oDef.WorkPlanes(1)
                Dim ptDefWorkPlanesLeftRight As WorkPlane = copyOccurrence.Definition.WorkPlanes("WP_Left_Right")     '左右
                copyOccurrence.CreateGeometryProxy(ptDefWorkPlanesLeftRight, wp_leftRight)
                If i = 1 Then
                    ' Worked example: cabinet width 80, tpLis(5) = 5 and clamp thickness 2 give 40
                    ' − 5 − 1 = 34 on the first pass and −34 on the second, so the two copies
                    ' mirror each other about the left-right plane.
                    AddConstraint(zoDefWorkPlanesLeftRight, wp_leftRight, "Flush", cabinetWidth / 2 - tpLis(5) - copyOccurrence.Definition.parameters("母线夹厚度").value / 2)
                Else
                    AddConstraint(zoDefWorkPlanesLeftRight, wp_leftRight, "Flush", -(cabinetWidth / 2 - tpLis(5) - copyOccurrence.Definition.parameters("母线夹厚度").value / 2))
                End If

                ' A second list in lisAll adds one newNameNp part per pass. It is constrained to
                ' the same assembly planes, but its offsets come from tpLis2's odd indexes 1, 3
                ' and 5.
                If (lisAll.Count > 1) Then
                    Dim tpLis2 As ArrayList = CType(lisAll(1), ArrayList)

                    Dim copyOccurrence2 As ComponentOccurrence = AddComponentPos(newNameNp, 0, g_inventorApplication.TransientGeometry.CreatePoint(0, 0, 0))

                    '上边重合
                    ptDefWorkPlanesTop = copyOccurrence2.Definition.WorkPlanes(1)
                    copyOccurrence2.CreateGeometryProxy(ptDefWorkPlanesTop, wp_top)
                    AddConstraint(zoDefWorkPlanesTop, wp_top, "Flush", tpLis2(1))

                    '下边重合
                    ptDefWorkPlanesBottom = copyOccurrence2.Definition.WorkPlanes("WP_Bottom")
                    copyOccurrence2.CreateGeometryProxy(ptDefWorkPlanesBottom, wp_bottom)
                    AddConstraint(zoDefWorkPlanesBottom, wp_bottom, "Flush", cabinetHeight - tpLis2(3))

                    '左右
                    ptDefWorkPlanesLeftRight = copyOccurrence2.Definition.WorkPlanes("WP_Left_Right")
                    copyOccurrence2.CreateGeometryProxy(ptDefWorkPlanesLeftRight, wp_leftRight)
                    If i = 1 Then
                        AddConstraint(zoDefWorkPlanesLeftRight, wp_leftRight, "Flush", cabinetWidth / 2 - tpLis2(5) - copyOccurrence2.Definition.parameters("母线夹厚度").value / 2)
                    Else
                        AddConstraint(zoDefWorkPlanesLeftRight, wp_leftRight, "Flush", -(cabinetWidth / 2 - tpLis2(5) - copyOccurrence2.Definition.parameters("母线夹厚度").value / 2))
                    End If
                End If
            Next
        Catch ex As Exception
            ' The exception is swallowed; callers only learn of the failure through False.
            Return False
        End Try

        ' True is reached only after both passes finish without an exception.
        Return True
    End Function

    ''' <summary>
    '''  获取烧制的长度挤出方向
    '''  12，-12，13，-13左右放置
    '''  23，-23，21，-21上下放置
    '''  31，-31，32，-32前后放置
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetShaoZiDirection(ByVal midFace As FaceProxy, ByVal endFace As FaceProxy, ByVal endOffset As Double, ByVal midOffset As Double) As Integer
        ' Stays 0 when the mid-face normal code is none of ±1, ±2, ±3, so unknown orientations
        ' report 0.
        Dim ndirection As Integer = 0

        Dim nMidNormal As Integer = GetFaceNormalAlignedToAxis(midFace)
        Dim nEndNormal As Integer = GetFaceNormalAligned(midFace, endFace)
        ' Only the coordinate along the normal's axis is compared below; any point on a face
        ' perpendicular to that axis has the same value there.
        Dim pMidFace As Inventor.Point = midFace.PointOnFace
        Dim pEndFace As Inventor.Point = endFace.PointOnFace

        ' For a positive normal, the mid face is pushed out by midOffset and compared with the end
        ' face. The end face is shifted by −endOffset when nEndNormal is 0 and by +endOffset
        ' otherwise. Example: mid X 10, midOffset 2, end X 15, endOffset 1, nEndNormal 0 gives 12
        ' > 14, which is false, so the result is 1.
        If nMidNormal = 1 Then
            If nEndNormal = 0 Then
                If pMidFace.X + midOffset > pEndFace.X - endOffset Then
                    ndirection = 0
                Else
                    ndirection = 1
                End If
            Else
                If pMidFace.X + midOffset > pEndFace.X + endOffset Then
                    ndirection = 0
                Else
                    ndirection = 1
                End If
            End If
        ElseIf nMidNormal = -1 Then
            ' For a negative normal, both the mid-offset sign and the result are flipped. Example:
            ' mid X 10, midOffset 2, end X 5, endOffset 1, nEndNormal nonzero gives 8 > 4, so the
            ' result is 1.
            If nEndNormal = 0 Then
                If pMidFace.X - midOffset > pEndFace.X + endOffset Then
                    ndirection = 1
                Else
                    ndirection = 0
                End If
            Else
                If pMidFace.X - midOffset > pEndFace.X - endOffset Then
                    ndirection = 1
                Else
                    ndirection = 0
                End If
            End If
        ElseIf nMidNormal = 2 Then
            ' The Y and Z branches repeat the X logic on their own coordinate.
            If nEndNormal = 0 Then
                If pMidFace.Y + midOffset > pEndFace.Y - endOffset Then
                    ndirection = 0
                Else
                    ndirection = 1
                End If
            Else
                If pMidFace.Y + midOffset > pEndFace.Y + endOffset Then
                    ndirection = 0
                Else
                    ndirection = 1
                End If
            End If
        ElseIf nMidNormal = -2 Then
            If nEndNormal = 0 Then
                If pMidFace.Y - midOffset > pEndFace.Y + endOffset Then
                    ndirection = 1
                Else
                    ndirection = 0
                End If
            Else
                If pMidFace.Y - midOffset > pEndFace.Y - endOffset Then
                    ndirection = 1
                Else
                    ndirection = 0
                End If
            End If
        ElseIf nMidNormal = 3 Then
            If nEndNormal = 0 Then
                If pMidFace.Z + midOffset > pEndFace.Z - endOffset Then
                    ndirection = 0
                Else
                    ndirection = 1
                End If
            Else
                If pMidFace.Z + midOffset > pEndFace.Z + endOffset Then
                    ndirection = 0
                Else
                    ndirection = 1
                End If
            End If
        ElseIf nMidNormal = -3 Then
            If nEndNormal = 0 Then
                If pMidFace.Z - midOffset > pEndFace.Z + endOffset Then
                    ndirection = 1
                Else
                    ndirection = 0
                End If
            Else
                If pMidFace.Z - midOffset > pEndFace.Z - endOffset Then
                    ndirection = 1
                Else
                    ndirection = 0
                End If
            End If
        End If

        Return ndirection
    End Function

    '读取铜排配置
    Public Function ReadExcelValue(ByVal sPath As String, ByVal sPtType As String, Optional ByVal sAdditional As String = "", Optional ByVal np As Boolean = False) As ArrayList
        ' Attaches to a running Excel if there is one and otherwise starts a new instance. If
        ' opening the workbook fails again inside the Catch, the exception leaves this function.
        Dim xlApp As Microsoft.Office.Interop.Excel.Application = Nothing
        Dim xlBook As Microsoft.Office.Interop.Excel.Workbook = Nothing

        Try
            xlApp = GetObject(, "Excel.Application")
            xlBook = xlApp.Workbooks.Open(sPath)
        Catch ex As Exception
            xlApp = CreateObject("Excel.Application")
            xlBook = xlApp.Workbooks.Open(sPath)
        End Try

        Dim workList As New ArrayList()
        If Not xlApp Is Nothing Then
            Dim xlsheet As Microsoft.Office.Interop.Excel.Worksheet = CType(xlBook.Worksheets(1), Microsoft.Office.Interop.Excel.Worksheet)
            ' Row 1 is skipped, and both scans stop at the first empty cell in column 1. Only the
            ' first worksheet is read.
            Dim i As Integer = 2
            While xlsheet.Cells(i, 1).Value <> ""
                ' When sPtType is not "母线夹", or the header is never found, this loop runs to the
                ' empty row. The N-row loop below then starts on that empty row and never runs. So
                ' the N row is read only if it sits at or below the clamp header.
                If sPtType = "母线夹" Then '查找母线夹配置
                    If Trim(xlsheet.Cells(i, 1).Value) = "水平排母线夹" Then
                        ' The header row is scanned from column 2 for a cell equal to sAdditional
                        ' after trimming.
                        Dim j As Integer = 2
                        ' If no header matches sAdditional, j stops at the first empty header
                        ' column, and the values below are then read from that empty column.
                        While xlsheet.Cells(i, j).Value <> ""
                            If Trim(xlsheet.Cells(i, j).Value) = sAdditional Then '去掉空格
                                Exit While
                            End If
                            j = j + 1
                        End While

                        '铜排
                        Dim workOne As New ArrayList()
                        ' Rows i+2 to i+5 give four label/value pairs, eight entries in all.
                        ' Values are divided by 10, so a cell holding 150 is stored as 15.
                        workOne.Add(xlsheet.Cells(i + 2, 1).Value) '类型
                        workOne.Add(xlsheet.Cells(i + 2, j).Value / 10) '排数
                        workOne.Add(xlsheet.Cells(i + 3, 1).Value) '类型
                        workOne.Add(xlsheet.Cells(i + 3, j).Value / 10) '厚度
                        workOne.Add(xlsheet.Cells(i + 4, 1).Value) '类型
                        workOne.Add(xlsheet.Cells(i + 4, j).Value / 10) '类型
                        workOne.Add(xlsheet.Cells(i + 5, 1).Value) '类型
                        workOne.Add(xlsheet.Cells(i + 5, j).Value / 10) '类型

                        workList.Add(workOne)

                        ' Leaving the loop here keeps i on the header row, which is where the
                        ' N-row search begins.
                        Exit While
                    End If
                End If
                i = i + 1
            End While

            While xlsheet.Cells(i, 1).Value <> ""
                If np Then '带有N排
                    If Trim(xlsheet.Cells(i, 1).Value) = "N排" Then '去掉空格
                        ' For the N row, the column is matched on the row below the "N排" label,
                        ' and the values come from rows i+3 to i+5, giving six entries.
                        Dim j As Integer = 2
                        While xlsheet.Cells(i + 1, j).Value <> ""
                            If Trim(xlsheet.Cells(i + 1, j).Value) = sAdditional Then '去掉空格
                                Exit While
                            End If
                            j = j + 1
                        End While

                        '铜排
                        Dim workOne As New ArrayList()
                        workOne.Add(xlsheet.Cells(i + 3, 1).Value) '类型
                        workOne.Add(xlsheet.Cells(i + 3, j).Value / 10) '排数
                        workOne.Add(xlsheet.Cells(i + 4, 1).Value) '类型
                        workOne.Add(xlsheet.Cells(i + 4, j).Value / 10) '厚度
                        workOne.Add(xlsheet.Cells(i + 5, 1).Value) '类型
                        workOne.Add(xlsheet.Cells(i + 5, j).Value / 10) '类型

                        workList.Add(workOne)

                        Exit While
                    End If
                End If
                i = i + 1
            End While

            ' The workbook is closed and Excel is quit in both cases, including when GetObject
            ' attached to an instance that was already open.
            xlBook.Close()
            xlApp.Quit()
            If System.Runtime.InteropServices.Marshal.IsComObject(xlApp) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(xlApp)
            GC.Collect() '手动执行垃圾回收
        End If

        ' The result holds zero, one or two lists, in the order clamp then N row. It is empty when
        ' nothing matched.
        Return workList
    End Function

    '''<summary>
    '''重命名组成该零件的所有零件(type:0-3)
    '''</summary>
    '''<param name="oDoc">铜排组合件</param>
    '''<remarks>零件命名规则: 前缀+数字；编号前缀（可在选择文件夹的时候获取pc_GetFileListOfTypePath）</remarks>
    Public Sub RenameFile(ByVal oDoc As AssemblyDocument, ByVal sPrefix As String, ByVal sNum As String, ByVal tpFileType As String)

        ' Dialogs are suppressed while files are moved and saved. The Finally block restores this,
        ' also when the rename stops early or fails.
        g_inventorApplication.SilentOperation = True
        Try
            Dim sNumLen As Integer = HandleNum(sNum)
            Dim iCount As Long = 0
            ' The starting sequence number is sNum without its first character; for example,
            ' "A012" gives 12. It throws if the rest is not numeric.
            iCount = CLng(sNum.Substring(iCount + 1))
            Dim oDef As AssemblyComponentDefinition = oDoc.ComponentDefinition

            Dim tpCol As ObjectCollection = g_inventorApplication.TransientObjects.CreateObjectCollection
            For Each oComp As ComponentOccurrence In oDoc.ComponentDefinition.Occurrences
                Try
                    ' Reference parts are skipped, and a part placed more than once is taken once. An
                    ' occurrence that throws here is silently left out of the rename.
                    If oComp.BOMStructure <> BOMStructureEnum.kReferenceBOMStructure AndAlso Not tpCol.Cast(Of Object).Contains(oComp.Definition.Document) Then
                        '判断是否为铜排组件（即自制件）
                        tpCol.Add(oComp.Definition.Document)
                    End If
                Catch ex As Exception

                End Try
            Next

            For Each oRefDoc As Document In tpCol

                ' Only documents that IsTpPartC accepts are renamed; all others keep their names.
                If IsTpPartC(oRefDoc, "铜排") Then
                    Dim oRefPartDoc As PartDocument = oRefDoc
                    ' Takes the file name after the last backslash, then drops its last four
                    ' characters. For example, "D:\w\old.ipt" gives "old".
                    Dim tmpName1 As String = Right(oRefPartDoc.FullFileName, Len(oRefPartDoc.FullFileName) - InStrRev(oRefPartDoc.FullFileName, "\"))
                    Dim tmpName As String = Left(tmpName1, Len(tmpName1) - 4)
                    Dim tmpNewName As String

                    ' The candidate is zero-padded to three digits, so prefix "P" with 7 gives
                    ' "P007" and with 123 gives "P123". The number keeps going up while HasSN
                    ' reports the candidate as taken.
                    Do '是否存在编号
                        '生成新零件编号
                        If iCount < 10 Then
                            tmpNewName = sPrefix & "00" & CStr(iCount)
                        ElseIf iCount < 100 Then
                            tmpNewName = sPrefix & "0" & CStr(iCount)
                        Else
                            tmpNewName = sPrefix & CStr(iCount)
                        End If

                        If (HasSN(tmpNewName)) Then '是否缓存了
                            iCount = iCount + 1
                        Else
                            Exit Do
                        End If

                    Loop
                    ' The HasErpNum result picks one of these cases: empty shows a message and
                    ' skips the part; the connection message stops the rename; the candidate means
                    ' the new number is used; the current file name means no change; any other
                    ' value is reused as the new name.
                    Dim erpNum As String = HasErpNum(oRefPartDoc, tmpNewName) '是否存在物料号（可复用）
                    If erpNum = "" Then
                        MsgBox(oRefPartDoc.FullFileName & "数据查询错误")
                    ElseIf erpNum = "无法连接到数据库获取信息" Then
                        MsgBox("无法连接到数据库获取信息")
                        ' This returns before oDoc.Save (the Finally block still sets SilentOperation
                        ' back to False), so parts renamed earlier in this run are already saved on
                        ' their own.
                        Exit Sub
                    ElseIf erpNum = tmpNewName Then
                        ' The file is renamed only when HasExistingFileNum hands back the same
                        ' name.
                        Dim strCheck As String = HasExistingFileNum(oRefPartDoc, tmpNewName)
                        If strCheck = tmpNewName Then
                            Dim strFullFileName As String = ChangeDiskFileName(oRefPartDoc.FullFileName, tmpNewName)
                            ' Replace is called with True, so every occurrence of the document
                            ' switches to the moved file, and Exit For stops after the first
                            ' match. The part number and category are then written to the new
                            ' document, which is saved.
                            For Each oRefOcc As ComponentOccurrence In oDoc.ComponentDefinition.Occurrences.AllReferencedOccurrences(oRefDoc)
                                If oRefOcc.Definition.Document Is oRefDoc Then
                                    oRefOcc.Replace(strFullFileName, True)
                                    Dim oPd As Document = oRefOcc.Definition.Document
                                    Dim oPst As PropertySet = oPd.PropertySets.Item("Design Tracking Properties")
                                    oPst.Item("Part Number").Value = tmpNewName

                                    '修改分类
                                    Dim oPst1 As PropertySet = oPd.PropertySets.Item("Inventor Document Summary Information")
                                    oPst1.Item("Category").Value = tpFileType

                                    oPd.Save()
                                    Exit For
                                End If
                            Next

                            ' The sequence number moves forward only after the candidate has been
                            ' used. Parts that keep or reuse a looked-up number do not use up a
                            ' sequence number.
                            iCount = iCount + 1
                        End If
                    ElseIf erpNum = tmpName Then '不改
                    Else
                        Dim strCheck As String = HasExistingFileNum(oRefPartDoc, erpNum)
                        If strCheck = erpNum Then
                            Dim strFullFileName As String = ChangeDiskFileName(oRefPartDoc.FullFileName, erpNum)
                            For Each oRefOcc As ComponentOccurrence In oDoc.ComponentDefinition.Occurrences.AllReferencedOccurrences(oRefDoc)
                                If oRefOcc.Definition.Document Is oRefDoc Then
                                    oRefOcc.Replace(strFullFileName, True)
                                    Dim oPd As Document = oRefOcc.Definition.Document
                                    Dim oPst As PropertySet = oPd.PropertySets.Item("Design Tracking Properties")
                                    oPst.Item("Part Number").Value = erpNum

                                    '修改分类
                                    Dim oPst1 As PropertySet = oPd.PropertySets.Item("Inventor Document Summary Information")
                                    oPst1.Item("Category").Value = tpFileType

                                    oPd.Save()
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                End If
            Next
            ' The assembly is saved once at the end, so its stored references point to the renamed
            ' files.
            oDoc.Save()
        Finally
            g_inventorApplication.SilentOperation = False
        End Try

    End Sub

    ''' <summary>
    ''' DirectoryInfo is applied to a file path only to reach its parent folder. The new name always
    ''' gets ".ipt". If a file with that name already exists, nothing is moved and the existing path
    ''' is returned. For example, "D:\w\old.ipt" with "P007" gives "D:\w\P007.ipt".
    ''' </summary>
    Public Function ChangeDiskFileName(ByVal sPath As String, ByVal newName As String) As String '修改磁盘的零部件名称
        Dim di As DirectoryInfo = New DirectoryInfo(sPath)
        Dim strDirectory As String = di.Parent.FullName


        Dim strFullFileName As String = strDirectory & "\" & newName & ".ipt"
        If (IO.File.Exists(strFullFileName) = False) Then
            IO.File.Move(sPath, strFullFileName)
        End If

        Return strFullFileName

    End Function


End Module
