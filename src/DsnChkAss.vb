' Checks an Inventor assembly against design rules and shows the results in a grid whose values
' can be corrected and written back to the files. On load, the form switches the assembly to the
' "主要" level of detail and sets up the structured BOM. DesignRule then adds the assembly itself as
' row 0, and oDesignRuleBomIn walks the BOM recursively, adding one row per BOM row and marking
' rule breaches orange and warnings yellow. Each breach clears the "2Time" property of the active
' document. CellValueChanged tags edited cells "M" while StartC is set; YYbutton writes the tagged
' cells of row 0 to the assembly, and oBomOut writes the other rows to their own files. Other
' handlers filter or step through orange cells, or select a row's occurrences in Inventor.
Imports Inventor
Imports Color = System.Drawing.Color

Public Class DsnChkAss
    Public oZPGX As New ArrayList
    Public oMBid As String
    Public oMBlist As DataTable
    Public oXY As DataTable
    ''' <summary>
    ''' Incremented by each empty-value or illegal-character check in DesignRule and
    ''' oDesignRuleBomIn. The part-number/file-name mismatch checks flag the cell but do not add to
    ''' it.
    ''' </summary>
    Public oerrorcount As Integer = 0
    Public oerrorcankao As Integer = 0
    Private iCell As List(Of String())
    ''' <summary>
    ''' Set in Load from the active document. DesignRule reads this document's properties and
    ''' YYbutton writes to them.
    ''' </summary>
    Private ThisDoc As AssemblyDocument
    ''' <summary>
    ''' The structured view named "结构化". Load passes its rows to oDesignRuleBomIn.
    ''' </summary>
    Private oBomview As BOMView
    Dim Numi(9) As String
    Dim oResults() As Inventor.InterferenceResults
    Dim oHS1 As HighlightSet
    Dim oHS2 As HighlightSet
    Dim OutFaces As New ArrayList
    Dim InFaces As New ArrayList
    ''' <summary>
    ''' Gate for CellValueChanged: cells are tagged "M" only while this is True. YYbutton sets it
    ''' when the user answers Yes, and oBomOut or a No/Cancel answer resets it.
    ''' </summary>
    Dim StartC As Boolean
    Dim GSresult As Boolean
    Dim CPNum As String
    ''' <summary>
    ''' Replaced with a new WaitForm after each Close, because a closed form cannot be shown again.
    ''' </summary>
    Dim oWaitProcess As New WaitForm
    Dim GXCi As Integer
    Dim GXi As Integer = 0
    Dim GXAr(99) As String

    Private Sub DsnChkA_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' With StartC False, the values written into the grid during loading do not tag any cell
        ' as modified.
        StartC = False
        GSresult = False
        Try
            Me.HGRKButton.Enabled = False
        Catch ex As Exception
        End Try

        Cursor = Cursors.WaitCursor
        Me.TabControl1.TabPages.Remove(Me.CK)
        ' Only assembly and part documents are handled. For any other type, the form stays open
        ' with an empty grid.
        If g_inventorApplication.ActiveDocument.DocumentType = DocumentTypeEnum.kAssemblyDocumentObject Then

            ThisDoc = g_inventorApplication.ActiveDocument
            Dim loOld As LevelOfDetailRepresentation = Nothing
            Dim oReps As RepresentationsManager = ThisDoc.ComponentDefinition.RepresentationsManager
            loOld = oReps.ActiveLevelOfDetailRepresentation
            Try
                If ThisDoc.LevelOfDetailName <> "主要" Then
                    Dim oLOD1 As LevelOfDetailRepresentation = oReps.LevelOfDetailRepresentations("主要")
                    oLOD1.Activate(True)
                End If
            Catch ex As Exception
                loOld = Nothing
            End Try
            ' The name is checked again because a failed activation is swallowed above; all BOM
            ' work runs only under "主要".
            If ThisDoc.LevelOfDetailName = "主要" Then


                Try
                    ' The order matters. The structured view must be enabled before it is
                    ' renumbered or fetched by name. FirstLevelOnly = False fills ChildRows at
                    ' every depth for the recursion. The "." delimiter matches both the item keys
                    ' built as IT & i & "." and GetLvl's default separator.
                    ThisDoc.ComponentDefinition.BOM.StructuredViewEnabled = True
                    ThisDoc.ComponentDefinition.BOM.BOMViews.Item(2).Renumber()
                    ThisDoc.ComponentDefinition.BOM.StructuredViewFirstLevelOnly = False
                    ThisDoc.ComponentDefinition.BOM.StructuredViewDelimiter = "."
                    oBomview = ThisDoc.ComponentDefinition.BOM.BOMViews.Item("结构化")
                    ThisDoc.ComponentDefinition.BOM.SetPartNumberMergeSettings(False)

                    ' The bar stands at 2 of 3 while DesignRule runs and moves to 3 before the BOM
                    ' walk.
                    oWaitProcess.Show()
                    oWaitProcess.ProgressBar1.Minimum = 0
                    oWaitProcess.ProgressBar1.Maximum = 3
                    oWaitProcess.ProgressBar1.Value = 2
                    oWaitProcess.ProgressBar1.Step = 1
                    oWaitProcess.Text = "正在执行总图规范性核查"
                    DesignRule()
                    oWaitProcess.ProgressBar1.Value = 3
                    oWaitProcess.Text = "正在写入零件子件内容"
                    If ThisDoc.DocumentType = DocumentTypeEnum.kAssemblyDocumentObject Then
                        ' The empty prefix numbers the top-level items "1", "2", …; their children
                        ' become "1.1", "1.2", and so on.
                        oDesignRuleBomIn(oBomview.BOMRows, "")
                        Me.DataGridView2.AllowUserToAddRows = False
                        ' Every failing check sets "2Time" to "" on the active document, so the
                        ' button is enabled when any check failed or the value was already empty.
                        If g_inventorApplication.ActiveDocument.PropertySets("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}").Item("2Time").Value = "" Then
                            Me.HGRKButton.Enabled = True
                        End If
                    End If

                    Try
                        oWaitProcess.Close()
                    Catch ex As Exception
                    End Try
                    oWaitProcess = New WaitForm
                    Dim oAllcount As Integer = Me.DataGridView2.Rows.Count + 2
                    oWaitProcess.ProgressBar1.Minimum = 0
                    oWaitProcess.ProgressBar1.Maximum = oAllcount
                    oWaitProcess.Show()
                    oWaitProcess.ProgressBar1.Value = 1
                    oWaitProcess.ProgressBar1.Step = 1
                    oWaitProcess.ProgressBar1.Value = oAllcount
                    oWaitProcess.Text = "正在查询参考件和虚拟件使用情况"

                    Try
                        oWaitProcess.Close()
                    Catch ex As Exception

                    End Try

                    ThisDoc.ComponentDefinition.BOM.SetPartNumberMergeSettings(True)
                Catch ex As Exception
                    ' Any exception in the BOM block closes the wait form and turns merging back
                    ' on before the message, so the BOM is not left unmerged.
                    oWaitProcess.Close()
                    ThisDoc.ComponentDefinition.BOM.SetPartNumberMergeSettings(True)
                    MsgBox(ex.Message)

                End Try
            Else
                MsgBox("无法应用主要详细等级")

            End If
            ' The previous level of detail is reactivated only if it is known and differs from the
            ' active one.
            If loOld IsNot Nothing Then
                If oReps.ActiveLevelOfDetailRepresentation IsNot loOld Then
                    loOld.Activate(True)
                End If
            End If
        ElseIf g_inventorApplication.ActiveDocument.DocumentType = DocumentTypeEnum.kPartDocumentObject Then
            ' Part documents are not checked: the form shows a message and closes itself.
            ThisDoc = g_inventorApplication.ActiveDocument
            Try

                MsgBox("设计检查无法正常进行，请联系IT部")
            Catch ex As Exception
            End Try

            Me.Close()
        End If

        ' cunzaiCK is shown only when CanKao has rows; otherwise the CK tab is removed.
        If Me.CanKao.Rows.Count <> 0 Then
            Me.cunzaiCK.Visible = True
        Else
            Me.TabControl1.TabPages.Remove(Me.CK)
        End If
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' This adds row 0 for the top assembly itself, with level "0", item "1" and quantity "1". The
    ''' grid is empty when Load calls this, so oTopRow is 0. The checks below address Rows(0) directly,
    ''' YYbutton writes row 0 to ThisDoc, and oBomOut starts at row 1.
    ''' </summary>
    Private Sub DesignRule()

        Try
            Dim oTopRow As Integer = Me.DataGridView2.Rows.Add()
            Me.DataGridView2.Rows(oTopRow).HeaderCell.Value = "-"
            Me.DataGridView2.Rows(oTopRow).Cells(Me.Ex.Index).Value = "-"
            Me.DataGridView2.Rows(oTopRow).Cells(Me.Item.Index).Value = ""
            Me.DataGridView2.Rows(oTopRow).Cells(Me.ItemNumber.Index).Value = "1"
            Me.DataGridView2.Rows(oTopRow).Cells(Me.Ins.Index).Value = "0"
            Me.DataGridView2.Rows(oTopRow).Cells(Me.FileName.Index).Value = ThisDoc.FullFileName

            ' User-defined properties are copied into their columns by exact property name, and
            ' any other names are ignored. If the property set cannot be read, the Catch leaves
            ' these cells empty.
            Try
                Dim oTX As String
                Dim oProp As Inventor.Property
                For Each oProp In ThisDoc.PropertySets.Item("Inventor User Defined Properties")
                    oTX = oProp.Name
                    Select Case oTX
                        Case "材料型号规格"
                            Me.DataGridView2.Rows(oTopRow).Cells(Me.Cailiaoxinghaoguige.Index).Value = oProp.Value
                        Case "用量"
                            Me.DataGridView2.Rows(oTopRow).Cells(Me.Yongliang.Index).Value = oProp.Value
                        Case "重量"
                            Me.DataGridView2.Rows(oTopRow).Cells(Me.Zhongliang.Index).Value = oProp.Value
                        Case "展开长"
                            Me.DataGridView2.Rows(oTopRow).Cells(Me.Zhankaichang.Index).Value = oProp.Value
                        Case "展开宽"
                            Me.DataGridView2.Rows(oTopRow).Cells(Me.Zhankaikuan.Index).Value = oProp.Value
                        Case "展开尺寸"
                            Me.DataGridView2.Rows(oTopRow).Cells(Me.Zhankaichicun.Index).Value = oProp.Value
                        Case "长度"
                            Me.DataGridView2.Rows(oTopRow).Cells(Me.Changdu.Index).Value = oProp.Value
                        Case "宽度"
                            Me.DataGridView2.Rows(oTopRow).Cells(Me.Kuandu.Index).Value = oProp.Value
                        Case "高度"
                            Me.DataGridView2.Rows(oTopRow).Cells(Me.Gaodu.Index).Value = oProp.Value
                        Case "外形尺寸"
                            Me.DataGridView2.Rows(oTopRow).Cells(Me.Waixingchicun.Index).Value = oProp.Value
                    End Select
                Next
            Catch ex As Exception
            End Try

            Me.DataGridView2.Rows(oTopRow).Cells(Me.DesC.Index).Value = ThisDoc.PropertySets("Design Tracking Properties").Item("Description").Value
            ' An empty description counts as one error. Otherwise, trailing and leading spaces are
            ' each counted separately, and then only the first of "+", "%" or "……" found, in that
            ' order. Example: " A+B " gets three errors, and its tooltip ends as the "+" message
            ' because each hit overwrites the previous one.
            If Me.DataGridView2.Rows(0).Cells(Me.DesC.Index).Value = "" Then
                Me.DataGridView2.Rows(0).Cells(Me.DesC.Index).Style.BackColor = Color.Orange
                Me.DataGridView2.Rows(0).Cells(Me.DesC.Index).ToolTipText = "描述不能为空"
                g_inventorApplication.ActiveDocument.PropertySets("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}").Item("2Time").Value = ""
                oerrorcount += 1
            Else

                If Microsoft.VisualBasic.Right(Me.DataGridView2.Rows(0).Cells(Me.DesC.Index).Value, 1) = " " Then
                    Me.DataGridView2.Rows(0).Cells(Me.DesC.Index).Style.BackColor = Color.Orange
                    Me.DataGridView2.Rows(0).Cells(Me.DesC.Index).ToolTipText = "描述之后不能有空格"
                    g_inventorApplication.ActiveDocument.PropertySets("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}").Item("2Time").Value = ""
                    oerrorcount += 1
                End If

                If Microsoft.VisualBasic.Left(Me.DataGridView2.Rows(0).Cells(Me.DesC.Index).Value, 1) = " " Then
                    Me.DataGridView2.Rows(0).Cells(Me.DesC.Index).Style.BackColor = Color.Orange
                    Me.DataGridView2.Rows(0).Cells(Me.DesC.Index).ToolTipText = "描述之前不能有空格"
                    g_inventorApplication.ActiveDocument.PropertySets("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}").Item("2Time").Value = ""
                    oerrorcount += 1
                End If

                If InStr(Me.DataGridView2.Rows(0).Cells(Me.DesC.Index).Value, "+") <> 0 Then
                    Me.DataGridView2.Rows(0).Cells(Me.DesC.Index).Style.BackColor = Color.Orange
                    Me.DataGridView2.Rows(0).Cells(Me.DesC.Index).ToolTipText = "描述中不得包含+"
                    g_inventorApplication.ActiveDocument.PropertySets("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}").Item("2Time").Value = ""
                    oerrorcount += 1

                ElseIf InStr(Me.DataGridView2.Rows(0).Cells(Me.DesC.Index).Value, "%") <> 0 Then
                    Me.DataGridView2.Rows(0).Cells(Me.DesC.Index).Style.BackColor = Color.Orange
                    Me.DataGridView2.Rows(0).Cells(Me.DesC.Index).ToolTipText = "描述中不得包含%"
                    g_inventorApplication.ActiveDocument.PropertySets("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}").Item("2Time").Value = ""
                    oerrorcount += 1
                ElseIf InStr(Me.DataGridView2.Rows(0).Cells(Me.DesC.Index).Value, "……") <> 0 Then
                    Me.DataGridView2.Rows(0).Cells(Me.DesC.Index).Style.BackColor = Color.Orange
                    Me.DataGridView2.Rows(0).Cells(Me.DesC.Index).ToolTipText = "描述中不得包含……"
                    g_inventorApplication.ActiveDocument.PropertySets("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}").Item("2Time").Value = ""
                    oerrorcount += 1
                End If
            End If

            ' For category "外购件", the Stock Number is shown and must not be empty; that case adds
            ' one error.
            If ThisDoc.PropertySets("Inventor Document Summary Information").Item("Category").Value = "外购件" Then
                Me.DataGridView2.Rows(oTopRow).Cells(Me.PartNum.Index).Value = ThisDoc.PropertySets("Design Tracking Properties").Item("Stock Number").Value

                If Me.DataGridView2.Rows(oTopRow).Cells(Me.PartNum.Index).Value = "" Then
                    Me.DataGridView2.Rows(oTopRow).Cells(Me.PartNum.Index).Style.BackColor = Color.Orange
                    Me.DataGridView2.Rows(oTopRow).Cells(Me.PartNum.Index).ToolTipText = "外购件库存编码不能为空"
                    oerrorcount += 1
                    g_inventorApplication.ActiveDocument.PropertySets("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}").Item("2Time").Value = ""
                End If
            Else
                Me.DataGridView2.Rows(oTopRow).Cells(Me.PartNum.Index).Value = ThisDoc.PropertySets("Design Tracking Properties").Item("Part Number").Value
            End If


            Me.DataGridView2.Rows(oTopRow).Cells(Me.DType.Index).Value = ThisDoc.PropertySets("Inventor Document Summary Information").Item("Category").Value
            Me.DataGridView2.Rows(oTopRow).Cells(Me.PartNum.Index).Value = ThisDoc.PropertySets("Design Tracking Properties").Item("Part Number").Value

            Try
                If Me.DataGridView2.Rows(oTopRow).Cells(Me.DType.Index).Value <> "外购件" Then
                    ' The file name is cut after the last "\" and its last four characters are
                    ' dropped. Example: "D:\P\A-100.iam" gives "A-100.iam", then "A-100", which
                    ' must equal the part number. Left throws for a name shorter than four
                    ' characters; the Catch then skips the check.
                    Dim oUnig As String = Microsoft.VisualBasic.Right(Me.DataGridView2.Rows(oTopRow).Cells(Me.FileName.Index).Value, Len(Me.DataGridView2.Rows(oTopRow).Cells(Me.FileName.Index).Value) - InStrRev(Me.DataGridView2.Rows(oTopRow).Cells(Me.FileName.Index).Value, "\"))
                    Dim ounig2 As String = Microsoft.VisualBasic.Left(oUnig, Len(oUnig) - 4)

                    ' A mismatch turns the cell orange and clears "2Time" without adding to
                    ' oerrorcount.
                    If ounig2 <> Me.DataGridView2.Rows(oTopRow).Cells(Me.PartNum.Index).Value Then
                        Me.DataGridView2.Rows(oTopRow).Cells(Me.PartNum.Index).ToolTipText = "零件内外号不一致"
                        Me.DataGridView2.Rows(oTopRow).Cells(Me.PartNum.Index).Style.BackColor = Color.Orange
                        g_inventorApplication.ActiveDocument.PropertySets("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}").Item("2Time").Value = ""
                    End If

                End If


            Catch ex As Exception
            End Try


            ' The top assembly always has quantity "1".
            Me.DataGridView2.Rows(oTopRow).Cells(Me.Qty.Index).Value = "1"
            Me.DataGridView2.Rows(oTopRow).Cells(Me.DMat.Index).Value = ThisDoc.PropertySets("Design Tracking Properties").Item("Material").Value

            Dim oFile1 As String
            oFile1 = ThisDoc.FullFileName
            ' A drawing counts as present when a .dwg with the same path and base name exists; Dir
            ' returns "" when it does not. The yellow colour is a warning only, so Button8,
            ' Button9 and Button13 ignore it.
            If Microsoft.VisualBasic.FileSystem.Dir(Microsoft.VisualBasic.Left(oFile1, Len(oFile1) - 4) + ".dwg") <> "" Then
                Me.DataGridView2.Rows(oTopRow).Cells(Me.Drawing.Index).Value = "有"
            Else
                Me.DataGridView2.Rows(oTopRow).Cells(Me.Drawing.Index).Value = "无"
                Me.DataGridView2.Rows(oTopRow).Cells(Me.Drawing.Index).Style.BackColor = Color.Yellow
                Me.DataGridView2.Rows(oTopRow).Cells(Me.Drawing.Index).ToolTipText = "本地没有的工程图，请依据实际情况完成对应工程图"
            End If
            ' GetAttr returns FileAttribute flags, in which ReadOnly is 1, so an odd value means
            ' the file is read-only. Such a row is shown red and locked, and RO = True makes
            ' YYbutton skip writing it.
            If GetAttr(ThisDoc.FullFileName) Mod 2 = 1 Then
                Me.DataGridView2.Rows(oTopRow).Cells(Me.RO.Index).Value = True
                For Each oCell As DataGridViewCell In Me.DataGridView2.Rows(oTopRow).Cells
                    oCell.Style.ForeColor = Color.Red
                    oCell.ReadOnly = True
                Next

            End If

        Catch ex As Exception
            ' An exception stops filling the rest of row 0 and is reported; Load then carries on
            ' with the BOM walk.
            MsgBox(ex.Message)
        End Try

    End Sub
    Public Function oAPN() As String
        ' Joins every row's part number, row 0 first, as quoted, comma-separated values. Example:
        ' rows A, B, C give "'A','B','C'". It expects at least one row in the grid.
        oAPN = "'" & Me.DataGridView2.Rows(0).Cells(Me.PartNum.Index).Value & "'"
        For i As Integer = 1 To Me.DataGridView2.Rows.Count - 1
            oAPN = oAPN & ",'" & Me.DataGridView2.Rows(i).Cells(Me.PartNum.Index).Value & "'"
        Next
    End Function

    ''' <summary>
    ''' Adds one grid row per BOM row and checks it. It recurses into child rows, passing the
    ''' parent's item key plus "." as IT.
    ''' </summary>
    Private Sub oDesignRuleBomIn(ByVal oBomRows As BOMRowsEnumerator, ByVal IT As String)
        Dim oRow As Integer
        Dim oBmR As BOMRow
        Dim i As Integer
        ' The BOM row enumerator is 1-based. Only the first component definition of each row is
        ' read.
        For i = 1 To oBomRows.Count
            oBmR = oBomRows(i)
            Dim oDTDic As PropertySet
            Dim oSsum As PropertySet
            Dim oDsum As PropertySet
            Dim oPusr As PropertySet

            ' Virtual components have no document of their own, so their property sets are read
            ' from the definition itself.
            If TypeOf oBmR.ComponentDefinitions(1) Is VirtualComponentDefinition Then
                oDTDic = oBmR.ComponentDefinitions(1).PropertySets.Item("Design Tracking Properties")
                oSsum = oBmR.ComponentDefinitions(1).PropertySets.Item("Inventor Summary Information")
                oDsum = oBmR.ComponentDefinitions(1).PropertySets.Item("Inventor Document Summary Information")
                oPusr = oBmR.ComponentDefinitions(1).PropertySets.Item("Inventor User Defined Properties")
            Else
                oDTDic = oBmR.ComponentDefinitions(1).document.propertysets.Item("Design Tracking Properties")
                oSsum = oBmR.ComponentDefinitions(1).Document.PropertySets.Item("Inventor Summary Information")
                oDsum = oBmR.ComponentDefinitions(1).Document.PropertySets.Item("Inventor Document Summary Information")
                oPusr = oBmR.ComponentDefinitions(1).Document.PropertySets.Item("Inventor User Defined Properties")
            End If


            ' Rows are appended depth-first, each parent followed by its whole subtree, so the
            ' grid reads in the order 1, 1.1, 1.2, 2.
            oRow = Me.DataGridView2.Rows.Add()


            With Me.DataGridView2.Rows(oRow)
                ' Rows with children get "-" in the header and the Ex column, as the top row does.
                If oBmR.ChildRows IsNot Nothing Then
                    Me.DataGridView2.Rows(oRow).HeaderCell.Value = "-"
                    Me.DataGridView2.Rows(oRow).Cells(Me.Ex.Index).Value = "-"
                End If
                ' The Item key comes from the row's position in the enumerator, while ItemNumber
                ' is the BOM's own number, so the two can differ. Ins is the depth: GetLvl("1.2")
                ' = 2, and the top row uses "0".
                .Cells(Me.Item.Index).Value = IT & i
                .Cells(Me.ItemNumber.Index).Value = oBmR.ItemNumber
                .Cells(Me.Ins.Index).Value = GetLvl(IT & i)
                .Cells(Me.DType.Index).Value = oDsum.Item("Category").Value

                If oDsum.Item("Category").Value = "" Then
                    .Cells(Me.DType.Index).Style.BackColor = Color.Orange
                    .Cells(Me.DType.Index).ToolTipText = "物料种类不能为空"
                    g_inventorApplication.ActiveDocument.PropertySets("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}").Item("2Time").Value = ""
                    oerrorcount += 1
                End If

                Try
                    ' Same property-to-column mapping as DesignRule.
                    For Each oProp As Inventor.Property In oPusr
                        Dim oTX As String
                        oTX = oProp.Name

                        Select Case oTX
                            Case "材料型号规格"
                                Me.DataGridView2.Rows(oRow).Cells(Me.Cailiaoxinghaoguige.Index).Value = oProp.Value
                            Case "用量"
                                Me.DataGridView2.Rows(oRow).Cells(Me.Yongliang.Index).Value = oProp.Value
                            Case "重量"
                                Me.DataGridView2.Rows(oRow).Cells(Me.Zhongliang.Index).Value = oProp.Value
                            Case "展开长"
                                Me.DataGridView2.Rows(oRow).Cells(Me.Zhankaichang.Index).Value = oProp.Value
                            Case "展开宽"
                                Me.DataGridView2.Rows(oRow).Cells(Me.Zhankaikuan.Index).Value = oProp.Value
                            Case "展开尺寸"
                                Me.DataGridView2.Rows(oRow).Cells(Me.Zhankaichicun.Index).Value = oProp.Value
                            Case "长度"
                                Me.DataGridView2.Rows(oRow).Cells(Me.Changdu.Index).Value = oProp.Value
                            Case "宽度"
                                Me.DataGridView2.Rows(oRow).Cells(Me.Kuandu.Index).Value = oProp.Value
                            Case "高度"
                                Me.DataGridView2.Rows(oRow).Cells(Me.Gaodu.Index).Value = oProp.Value
                            Case "外形尺寸"
                                Me.DataGridView2.Rows(oRow).Cells(Me.Waixingchicun.Index).Value = oProp.Value
                        End Select
                    Next
                Catch ex As Exception
                End Try


                ' Each of the eight checked columns below must be non-empty, and each empty one
                ' adds one error. A column is filled only when its property exists, so a missing
                ' property fails the same way as an empty value. The 重量 column is filled above but
                ' not checked.
                If .Cells(Me.Cailiaoxinghaoguige.Index).Value = "" Then
                    .Cells(Me.Cailiaoxinghaoguige.Index).ToolTipText = "材料型号规格不能为空"
                    .Cells(Me.Cailiaoxinghaoguige.Index).Style.BackColor = Color.Orange
                    g_inventorApplication.ActiveDocument.PropertySets("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}").Item("2Time").Value = ""
                    oerrorcount += 1
                End If

                If .Cells(Me.Yongliang.Index).Value = "" Then
                    .Cells(Me.Yongliang.Index).ToolTipText = "用量不能为空"
                    .Cells(Me.Yongliang.Index).Style.BackColor = Color.Orange
                    g_inventorApplication.ActiveDocument.PropertySets("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}").Item("2Time").Value = ""
                    oerrorcount += 1
                End If

                If .Cells(Me.Zhankaichang.Index).Value = "" Then
                    .Cells(Me.Zhankaichang.Index).ToolTipText = "展开长不能为空"
                    .Cells(Me.Zhankaichang.Index).Style.BackColor = Color.Orange
                    g_inventorApplication.ActiveDocument.PropertySets("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}").Item("2Time").Value = ""
                    oerrorcount += 1
                End If

                If .Cells(Me.Zhankaikuan.Index).Value = "" Then
                    .Cells(Me.Zhankaikuan.Index).ToolTipText = "展开宽不能为空"
                    .Cells(Me.Zhankaikuan.Index).Style.BackColor = Color.Orange
                    g_inventorApplication.ActiveDocument.PropertySets("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}").Item("2Time").Value = ""
                    oerrorcount += 1
                End If

                If .Cells(Me.Zhankaichicun.Index).Value = "" Then
                    .Cells(Me.Zhankaichicun.Index).ToolTipText = "展开尺寸不能为空"
                    .Cells(Me.Zhankaichicun.Index).Style.BackColor = Color.Orange
                    g_inventorApplication.ActiveDocument.PropertySets("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}").Item("2Time").Value = ""
                    oerrorcount += 1
                End If

                If .Cells(Me.Changdu.Index).Value = "" Then
                    .Cells(Me.Changdu.Index).ToolTipText = "长度不能为空"
                    .Cells(Me.Changdu.Index).Style.BackColor = Color.Orange
                    g_inventorApplication.ActiveDocument.PropertySets("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}").Item("2Time").Value = ""
                    oerrorcount += 1
                End If

                If .Cells(Me.Kuandu.Index).Value = "" Then
                    .Cells(Me.Kuandu.Index).ToolTipText = "宽度不能为空"
                    .Cells(Me.Kuandu.Index).Style.BackColor = Color.Orange
                    g_inventorApplication.ActiveDocument.PropertySets("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}").Item("2Time").Value = ""
                    oerrorcount += 1
                End If

                If .Cells(Me.Gaodu.Index).Value = "" Then
                    .Cells(Me.Gaodu.Index).ToolTipText = "高度不能为空"
                    .Cells(Me.Gaodu.Index).Style.BackColor = Color.Orange
                    g_inventorApplication.ActiveDocument.PropertySets("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}").Item("2Time").Value = ""
                    oerrorcount += 1
                End If

                If .Cells(Me.Waixingchicun.Index).Value = "" Then
                    .Cells(Me.Waixingchicun.Index).ToolTipText = "外形尺寸不能为空"
                    .Cells(Me.Waixingchicun.Index).Style.BackColor = Color.Orange
                    g_inventorApplication.ActiveDocument.PropertySets("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}").Item("2Time").Value = ""
                    oerrorcount += 1
                End If

                .Cells(Me.DesC.Index).Value = oDTDic.Item("Description").Value


                If .Cells(Me.DesC.Index).Value = "" Then
                    .Cells(Me.DesC.Index).ToolTipText = "零件描述不能为空"
                    .Cells(Me.DesC.Index).Style.BackColor = Color.Orange
                    g_inventorApplication.ActiveDocument.PropertySets("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}").Item("2Time").Value = ""
                    oerrorcount += 1
                End If

                ' TotalQuantity is the row's quantity as reported by the BOM.
                .Cells(Me.Qty.Index).Value = oBmR.TotalQuantity

                .Cells(Me.DMat.Index).Value = oDTDic.Item("Material").Value
                .Cells(Me.FileName.Index).Value = oBmR.ComponentDefinitions(1).document.fullfilename

                ' RO starts False and becomes True for read-only files, iPart members and
                ' iAssembly members. oBomOut skips every row with RO True.
                .Cells(Me.RO.Index).Value = False
                If GetAttr(oBmR.ComponentDefinitions(1).document.fullfilename) Mod 2 = 1 Then
                    .Cells(Me.RO.Index).Value = True
                    For Each oCell As DataGridViewCell In .Cells
                        oCell.Style.ForeColor = Color.Red
                        oCell.ReadOnly = True
                    Next
                End If

                If oBmR.ComponentDefinitions(1).Type = ObjectTypeEnum.kPartComponentDefinitionObject Then
                    If oBmR.ComponentDefinitions(1).IsipartMember = True Then


                        .Cells(Me.RO.Index).Value = True
                        For Each oCell As DataGridViewCell In .Cells
                            oCell.Style.ForeColor = Color.Red
                            oCell.ReadOnly = True
                        Next
                    End If
                End If
                If oBmR.ComponentDefinitions(1).Type = ObjectTypeEnum.kAssemblyComponentDefinitionObject Then
                    If oBmR.ComponentDefinitions(1).IsiassemblyMember = True Then


                        .Cells(Me.RO.Index).Value = True
                        For Each oCell As DataGridViewCell In .Cells
                            oCell.Style.ForeColor = Color.Red
                            oCell.ReadOnly = True
                        Next
                    End If
                End If

                ' A non-empty base unit only gets a yellow warning on the quantity cell; it is not
                ' counted as an error.
                If oBmR.ComponentDefinitions(1).BOMQuantity.BaseUnits <> "" Then

                    .Cells(Me.Qty.Index).Style.BackColor = Color.Yellow
                    .Cells(Me.Qty.Index).ToolTipText = "注意零件单位"
                End If


                ' Same file-name check as for the top row: a mismatch flags the cell and clears
                ' "2Time" but adds no error.
                .Cells(Me.PartNum.Index).Value = oDTDic.Item("Part Number").Value

                Try
                    Dim oUnig As String = Microsoft.VisualBasic.Right(.Cells(Me.FileName.Index).Value, Len(.Cells(Me.FileName.Index).Value) - InStrRev(.Cells(Me.FileName.Index).Value, "\"))
                    Dim ounig2 As String = Microsoft.VisualBasic.Left(oUnig, Len(oUnig) - 4)

                    If ounig2 <> .Cells(Me.PartNum.Index).Value Then
                        .Cells(Me.PartNum.Index).ToolTipText = "零件内外号不一致"
                        .Cells(Me.PartNum.Index).Style.BackColor = Color.Orange
                        g_inventorApplication.ActiveDocument.PropertySets("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}").Item("2Time").Value = ""
                    End If
                Catch ex As Exception
                End Try


                Dim oFile1 As String
                oFile1 = .Cells(Me.FileName.Index).Value
                ' Same side-by-side .dwg test as for the top row.
                If Microsoft.VisualBasic.FileSystem.Dir(Microsoft.VisualBasic.Left(oFile1, Len(oFile1) - 4) + ".dwg") <> "" Then
                    Me.DataGridView2.Rows(oRow).Cells(Me.Drawing.Index).Value = "有"
                Else
                    Me.DataGridView2.Rows(oRow).Cells(Me.Drawing.Index).Value = "无"
                    Me.DataGridView2.Rows(oRow).Cells(Me.Drawing.Index).Style.BackColor = Color.Yellow
                    Me.DataGridView2.Rows(oRow).Cells(Me.Drawing.Index).ToolTipText = "本地没有的工程图，请依据实际情况完成对应工程图"
                End If

                If TypeOf oBmR.ComponentDefinitions(1) Is VirtualComponentDefinition Then
                    ' The "XN" tag on the Drawing cell marks rows that come from virtual
                    ' components.
                    .Cells(Me.Drawing.Index).Tag = "XN"
                End If
            End With
            ' Children of "外购件" rows are not listed. Example: with IT "2." and i = 3, the children
            ' receive keys "2.3.1", "2.3.2", and so on.
            If oDsum.Item("Category").Value <> "外购件" Then
                If oBmR.ChildRows IsNot Nothing Then
                    oDesignRuleBomIn(oBmR.ChildRows, IT & i & ".")
                End If
            End If
        Next
    End Sub

    Private Sub YYbutton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YYbutton.Click
        ' Only Yes writes anything; No and Cancel just reset StartC.
        Dim n As String = MsgBox("是否将修改的内容写入文件数据", vbYesNoCancel)

        If n = vbYes Then
            Try
                ' Row 0 is the assembly in ThisDoc and is written only when it is not read-only;
                ' rows 1 onward are handled by oBomOut.
                If Me.DataGridView2.Rows(0).Cells(Me.RO.Index).Value = False Then
                    StartC = True

                    With Me.DataGridView2.Rows(0)
                        ' Only cells tagged "M" are written. For a 外购件 row, the PartNum value goes
                        ' to Stock Number; the decision uses the DType cell as it stands in the
                        ' grid, edits included.
                        If .Cells(Me.PartNum.Index).Tag = "M" Then
                            If .Cells(Me.DType.Index).Value <> "外购件" Then
                                ThisDoc.PropertySets("Design Tracking Properties").Item("Part Number").Value = .Cells(Me.PartNum.Index).Value

                            Else

                                ThisDoc.PropertySets("Design Tracking Properties").Item("Stock Number").Value = .Cells(Me.PartNum.Index).Value

                            End If
                        End If
                        If .Cells(Me.Subject.Index).Tag = "M" Then
                            ThisDoc.PropertySets("Inventor Summary Information").Item("Subject").Value = .Cells(Me.Subject.Index).Value
                        End If
                        If .Cells(Me.DesC.Index).Tag = "M" Then
                            ThisDoc.PropertySets("Design Tracking Properties").Item("Description").Value = .Cells(Me.DesC.Index).Value
                        End If
                        If .Cells(Me.DType.Index).Tag = "M" Then
                            ThisDoc.PropertySets("Inventor Document Summary Information").Item("Category").Value = .Cells(Me.DType.Index).Value
                        End If
                        If .Cells(Me.PartProcess.Index).Tag = "M" Then
                            ' Custom properties are fetched with Item, so a property missing from
                            ' the file throws. The Catch then reports it, skips the remaining row
                            ' 0 fields, and still lets oBomOut run.
                            ThisDoc.PropertySets("Inventor User Defined Properties").Item("零件工艺").Value = .Cells(Me.PartProcess.Index).Value
                        End If
                        If .Cells(Me.Cailiaoxinghaoguige.Index).Tag = "M" Then
                            ThisDoc.PropertySets("Inventor User Defined Properties").Item("材料型号规格").Value = .Cells(Me.Cailiaoxinghaoguige.Index).Value
                        End If
                        If .Cells(Me.Yongliang.Index).Tag = "M" Then
                            ThisDoc.PropertySets("Inventor User Defined Properties").Item("用量").Value = .Cells(Me.Yongliang.Index).Value
                        End If

                        If .Cells(Me.Zhongliang.Index).Tag = "M" Then
                            ThisDoc.PropertySets("Inventor User Defined Properties").Item("重量").Value = .Cells(Me.Zhongliang.Index).Value
                        End If
                        If .Cells(Me.Zhankaichang.Index).Tag = "M" Then
                            ThisDoc.PropertySets("Inventor User Defined Properties").Item("展开长").Value = .Cells(Me.Zhankaichang.Index).Value
                        End If
                        If .Cells(Me.Zhankaikuan.Index).Tag = "M" Then
                            ThisDoc.PropertySets("Inventor User Defined Properties").Item("展开宽").Value = .Cells(Me.Zhankaikuan.Index).Value
                        End If

                        If .Cells(Me.Zhankaichicun.Index).Tag = "M" Then
                            ThisDoc.PropertySets("Inventor User Defined Properties").Item("展开尺寸").Value = .Cells(Me.Zhankaichicun.Index).Value
                        End If
                        If .Cells(Me.Changdu.Index).Tag = "M" Then
                            ThisDoc.PropertySets("Inventor User Defined Properties").Item("长度").Value = .Cells(Me.Changdu.Index).Value
                        End If
                        If .Cells(Me.Kuandu.Index).Tag = "M" Then
                            ThisDoc.PropertySets("Inventor User Defined Properties").Item("宽度").Value = .Cells(Me.Kuandu.Index).Value
                        End If
                        If .Cells(Me.Gaodu.Index).Tag = "M" Then
                            ThisDoc.PropertySets("Inventor User Defined Properties").Item("高度").Value = .Cells(Me.Gaodu.Index).Value
                        End If
                        If .Cells(Me.Waixingchicun.Index).Tag = "M" Then
                            ThisDoc.PropertySets("Inventor User Defined Properties").Item("外形尺寸").Value = .Cells(Me.Waixingchicun.Index).Value
                        End If
                    End With
                End If
            Catch ex As Exception
                MsgBox("部件赋值错误：" & ex.Message)
            End Try
            ' Runs whether or not writing row 0 succeeded.
            oBomOut()
            MsgBox("已完成更新，请重新发起检查")
        Else
            StartC = False
        End If
    End Sub

    ''' <summary>
    ''' Each row not marked read-only is written to its own file. If the file is not already open,
    ''' it is opened invisibly, saved and closed (closed unsaved if a write fails). Files already
    ''' open are changed in memory but not saved here. A file listed on several rows is written
    ''' once per row.
    ''' </summary>
    Private Function oBomOut() As Integer
        ' Starts at 1 because row 0 belongs to ThisDoc and has already been written by YYbutton.
        For i = 1 To DataGridView2.Rows.Count - 1
            Dim oTopcRow As DataGridViewRow = Me.DataGridView2.Rows(i)
            Dim tempA As Boolean = False
            Dim tempDoc As Inventor.Document = Nothing

            Try
                If oTopcRow.Cells(Me.RO.Index).Value = False Then
                    Try
                        ' ItemByName throws when the file is not open. The Catch then opens it
                        ' invisibly, and tempA records that this method owns it and must save and
                        ' close it.
                        tempDoc = g_inventorApplication.Documents.ItemByName(oTopcRow.Cells(Me.FileName.Index).Value)
                    Catch ex As Exception
                        tempDoc = g_inventorApplication.Documents.Open(oTopcRow.Cells(Me.FileName.Index).Value, False)
                        tempA = True
                    End Try

                    With oTopcRow
                        If .Cells(Me.PartNum.Index).Tag = "M" Then
                            If .Cells(Me.DType.Index).Value <> "外购件" Then
                                tempDoc.PropertySets("Design Tracking Properties").Item("Part Number").Value = .Cells(Me.PartNum.Index).Value
                            Else
                                tempDoc.PropertySets("Design Tracking Properties").Item("Stock Number").Value = .Cells(Me.PartNum.Index).Value
                            End If
                        End If
                        If .Cells(Me.Subject.Index).Tag = "M" Then
                            tempDoc.PropertySets("Inventor Summary Information").Item("Subject").Value = .Cells(Me.Subject.Index).Value
                        End If
                        If .Cells(Me.DesC.Index).Tag = "M" Then
                            tempDoc.PropertySets("Design Tracking Properties").Item("Description").Value = .Cells(Me.DesC.Index).Value
                        End If
                        If .Cells(Me.DType.Index).Tag = "M" Then
                            tempDoc.PropertySets("Inventor Document Summary Information").Item("Category").Value = .Cells(Me.DType.Index).Value
                        End If

                        If .Cells(Me.PartProcess.Index).Tag = "M" Then
                            tempDoc.PropertySets("Inventor User Defined Properties").Item("零件工艺").Value = .Cells(Me.PartProcess.Index).Value
                        End If


                        If .Cells(Me.PartProcess.Index).Tag = "M" Then
                            tempDoc.PropertySets("Inventor User Defined Properties").Item("零件工艺").Value = .Cells(Me.PartProcess.Index).Value
                        End If

                        If .Cells(Me.Cailiaoxinghaoguige.Index).Tag = "M" Then
                            tempDoc.PropertySets("Inventor User Defined Properties").Item("材料型号规格").Value = .Cells(Me.Cailiaoxinghaoguige.Index).Value
                        End If
                        If .Cells(Me.Yongliang.Index).Tag = "M" Then
                            tempDoc.PropertySets("Inventor User Defined Properties").Item("用量").Value = .Cells(Me.Yongliang.Index).Value
                        End If

                        If .Cells(Me.Zhongliang.Index).Tag = "M" Then
                            tempDoc.PropertySets("Inventor User Defined Properties").Item("重量").Value = .Cells(Me.Zhongliang.Index).Value
                        End If
                        If .Cells(Me.Zhankaichang.Index).Tag = "M" Then
                            tempDoc.PropertySets("Inventor User Defined Properties").Item("展开长").Value = .Cells(Me.Zhankaichang.Index).Value
                        End If
                        If .Cells(Me.Zhankaikuan.Index).Tag = "M" Then
                            tempDoc.PropertySets("Inventor User Defined Properties").Item("展开宽").Value = .Cells(Me.Zhankaikuan.Index).Value
                        End If

                        If .Cells(Me.Zhankaichicun.Index).Tag = "M" Then
                            tempDoc.PropertySets("Inventor User Defined Properties").Item("展开尺寸").Value = .Cells(Me.Zhankaichicun.Index).Value
                        End If
                        If .Cells(Me.Changdu.Index).Tag = "M" Then
                            tempDoc.PropertySets("Inventor User Defined Properties").Item("长度").Value = .Cells(Me.Changdu.Index).Value
                        End If
                        If .Cells(Me.Kuandu.Index).Tag = "M" Then
                            tempDoc.PropertySets("Inventor User Defined Properties").Item("宽度").Value = .Cells(Me.Kuandu.Index).Value
                        End If
                        If .Cells(Me.Gaodu.Index).Tag = "M" Then
                            tempDoc.PropertySets("Inventor User Defined Properties").Item("高度").Value = .Cells(Me.Gaodu.Index).Value
                        End If
                        If .Cells(Me.Waixingchicun.Index).Tag = "M" Then
                            tempDoc.PropertySets("Inventor User Defined Properties").Item("外形尺寸").Value = .Cells(Me.Waixingchicun.Index).Value
                        End If

                    End With
                    If tempA = True Then
                        tempDoc.Save()
                        ' Close(True) skips the save prompt; the save has just been done.
                        tempDoc.Close(True)
                    End If
                End If
            Catch ex As Exception
                ' The message uses a 1-based row number, i + 1. A failing row does not stop the
                ' following rows; a file opened for it is closed unsaved.
                If tempA = True Then tempDoc.Close(True)
                MsgBox("第" & i + 1 & "行：" & _
                                      Me.DataGridView2.Rows(i).Cells(Me.PartNum.Index).Value & _
                                      "-" & ex.Message)
            End Try
        Next



        ' Ends the write session started in YYbutton, so later edits are no longer tagged.
        StartC = False
    End Function

    Private Sub DataGridView2_CellValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView2.CellValueChanged
        Dim f As Font
        If StartC = True Then
            ' Negative indices come from header cells and are ignored.
            If e.ColumnIndex >= 0 And e.RowIndex >= 0 Then
                If Me.DataGridView2.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.Font Is Nothing Then
                    ' A cell without its own font gets the default font in italic.
                    f = New Font(System.Windows.Forms.Control.DefaultFont, FontStyle.Italic)
                ElseIf Not Me.DataGridView2.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.Font.Italic Then
                    ' FontStyle.Italic has the value 2, so adding it to a non-italic style sets
                    ' the italic bit. Example: Bold (1) + 2 gives 3, Bold and Italic.
                    f = New Font(System.Windows.Forms.Control.DefaultFont, Me.DataGridView2.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.Font.Style + 2)
                Else
                    f = Me.DataGridView2.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.Font
                End If
                Me.DataGridView2.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.ForeColor = Color.Blue
                Me.DataGridView2.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.Font = f
                ' The "M" tag is the only marker YYbutton and oBomOut use to decide which values
                ' to write.
                Me.DataGridView2.Rows(e.RowIndex).Cells(e.ColumnIndex).Tag = "M"

            End If
        End If
    End Sub

    Private Sub Button8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button8.Click
        ' The button caption holds the current mode. Only orange cells count as problems here;
        ' yellow warnings do not keep a row visible.
        If Me.Button8.Text = "仅显示疑问项" Then
            Dim i As Integer = 0
            Dim o As Integer = 0
            For i = 0 To Me.DataGridView2.Rows.Count - 1
                For o = 0 To Me.DataGridView2.ColumnCount - 1
                    If Me.DataGridView2.Rows(i).Cells(o).Style.BackColor = Color.Orange Then
                        ' Jumping to NextRow skips the hide for a row with at least one orange cell.
                        GoTo NextRow
                    End If
                Next
                Me.DataGridView2.Rows(i).Visible = False
NextRow:
            Next
            Me.Button8.Text = "全部显示"
            Me.Button8.BackColor = Color.Transparent

        Else
            ' Restores every row, including those hidden in the other mode.
            Dim i As Integer = 0
            For i = 0 To Me.DataGridView2.Rows.Count - 1
                Me.DataGridView2.Rows(i).Visible = True
            Next
            Me.Button8.Text = "仅显示疑问项"
            Me.Button8.BackColor = Color.Orange
        End If
    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        If Me.DataGridView2.SelectedCells.Count > 0 Then
            Dim i As Integer = 0
            Dim o As Integer = 0
            ' Starts from the row of the first selected cell and searches upward.
            Dim thisR As Integer = Me.DataGridView2.SelectedCells(0).RowIndex
            Dim allR As Integer = Me.DataGridView2.Rows.Count - 1
            Try
                If thisR = 0 Then
                    MsgBox("已到达第一行")
                Else
                    ' Rows are visited from just above the selection up to row 0, each column left
                    ' to right. Example: with the selection in row 5, rows 4, 3, 2, 1 and 0 are
                    ' checked, and the first orange cell found becomes current.
                    For i = 0 To thisR - 1
                        For o = 0 To Me.DataGridView2.ColumnCount - 1
                            If Me.DataGridView2.Rows(thisR - i - 1).Cells(o).Style.BackColor = Color.Orange Then
                                Me.DataGridView2.CurrentCell = Me.DataGridView2.Rows(thisR - i - 1).Cells(o)
                                Exit Sub
                            End If
                        Next
                    Next
                    MsgBox("上方没有错误项了")
                End If

            Catch ex As Exception
                MsgBox("第" & i & "行错误：" & ex.Message)
            End Try
        End If


    End Sub

    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click


        If Me.DataGridView2.SelectedCells.Count > 0 Then
            Dim i As Integer = 0
            Dim o As Integer = 0
            Dim thisR As Integer = Me.DataGridView2.SelectedCells(0).RowIndex
            Dim allR As Integer = Me.DataGridView2.Rows.Count - 1

            Try
                If thisR = allR Then
                    MsgBox("已到达最后一行")
                Else
                    ' Searches downward from the row below the selection to the last row, columns
                    ' left to right; the first orange cell found becomes current.
                    For i = thisR + 1 To allR
                        For o = 0 To Me.DataGridView2.ColumnCount - 1

                            If Me.DataGridView2.Rows(i).Cells(o).Style.BackColor = Color.Orange Then
                                Me.DataGridView2.CurrentCell = Me.DataGridView2.Rows(i).Cells(o)
                                Exit Sub
                            End If
                        Next
                    Next
                    MsgBox("下方没有错误项了")
                End If

            Catch ex As Exception
                MsgBox("第" & i & "行错误：" & ex.Message)
            End Try
        End If
    End Sub

    Private Sub ThumbNailButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        ' AutoResizeRows fits the existing rows to the thumbnails, while RowTemplate.Height
        ' applies only to rows added afterwards.
        Me.DataGridView2.Columns(Me.thumbnail.Index).Visible = True
        Me.DataGridView2.AutoResizeRows(DataGridViewAutoSizeRowsMode.AllCells)
        Me.DataGridView2.RowTemplate.Height = 100
    End Sub
    Public Function GetLvl(ByVal LStr As String, Optional ByVal Spr As String = ".") As Integer
        ' The depth is the number of separators plus one. Example: "3.2.1" has two dots, so the
        ' level is 3.
        GetLvl = Microsoft.VisualBasic.Len(LStr) - Microsoft.VisualBasic.Len(Replace(LStr, Spr, "")) + 1

    End Function

    Private Sub DataGridView2_ColumnDisplayIndexChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles DataGridView2.ColumnDisplayIndexChanged

        ' Positions QXCheckbox by summing the widths of the CanKao columns displayed at or before
        ' choose, starting from 41 and adjusting for the fixed offset and CanKao's horizontal
        ' scroll.
        Dim oStartX As Integer = 40 + 1
        Dim i As Integer = 0
        For i = 0 To CanKao.Columns.Count - 1
            If CanKao.Columns.Item(i).DisplayIndex <= choose.DisplayIndex Then
                oStartX = oStartX + CanKao.Columns.Item(i).Width
            End If
        Next
        Me.QXCheckbox.Left = oStartX - 120 + 2 - CanKao.HorizontalScrollingOffset

    End Sub


    Private Sub DataGridView2_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView2.CellClick
        If e.RowIndex >= 0 Then
            Dim oBOMvD As AssemblyDocument

            ' The active document is assumed to be an assembly, because the value is assigned to
            ' an AssemblyDocument variable.
            oBOMvD = g_inventorApplication.ActiveDocument

            Dim th As ObjectCollection
            th = g_inventorApplication.TransientObjects.CreateObjectCollection()
            Dim tST As String
            ' The selection is cleared first, so only the clicked row's occurrences end up
            ' selected. For row 0, the file is the assembly itself, which has no occurrence inside
            ' itself.
            g_inventorApplication.ActiveDocument.SelectSet.Clear()
            tST = DataGridView2.Rows(e.RowIndex).Cells(FileName.Index).Value
            Me.GetOcc(tST, oBOMvD.ComponentDefinition.Occurrences, th)
            g_inventorApplication.ActiveDocument.SelectSet.SelectMultiple(th)
        End If
    End Sub

    ''' <summary>
    ''' Depth-first search that adds every occurrence whose document path equals oName. Once an
    ''' occurrence matches, its sub-occurrences are not searched; other occurrences are descended
    ''' into. Example: a part used in two subassemblies yields both occurrences.
    ''' </summary>
    Public Sub GetOcc(ByVal oName As String, ByVal oCCs As Inventor.ComponentOccurrences, ByVal ooBc As Inventor.ObjectCollection)
        Dim oCc As ComponentOccurrence
        For Each oCc In oCCs
            If oCc.Definition.Document.FULLFILENAME = oName Then
                ooBc.Add(oCc)
            Else
                If oCc.SubOccurrences.Count > 0 Then
                    GetOcc(oName, oCc.SubOccurrences, ooBc)
                End If
            End If

        Next

    End Sub
End Class
