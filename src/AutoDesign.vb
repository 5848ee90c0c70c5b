''' <summary>
''' Drives parametric copying of an Inventor assembly tree. Loading lists the assembly's key
''' parameters in DataGridView1 and, recursively, every referenced document in DataGridView2 with
''' its naming rule (the Manufacturer property), name preview, template flag, drawing and read-only
''' state. Rules hold placeholders such as "&lt;L&gt;" that GetNewname fills from DataGridView1,
''' while GetTemplateName derives a type template name. Button2_Click writes rules back, saves the
''' root under its new name, then ReplaceFile copies or reuses files and writes parameters, FindDrw
''' and ReplaceDrwFile repoint drawings, and the root ends read-only. PFN and PFV are progress
''' counters shared by all these steps, so MyPF must exist before they run.
''' </summary>
Public Class AutoDesign
    ''' <summary>
    ''' Progress window created in Button2_Click before the batch run; ReplaceFile, FindDrw and
    ''' ReplaceDrwFile write to it directly, so they assume it already exists.
    ''' </summary>
    Private MyPF As ProgressForm
    ''' <summary>
    ''' Progress maximum. The Load handler adds one per row whose drawing exists, Button2_Click adds
    ''' two per grid row plus one, and every progress step raises it by one when the value is one
    ''' short, so after any step the value stays below the maximum.
    ''' </summary>
    Private PFN As Integer = 0
    ''' <summary>
    ''' Current progress value, incremented once per processed document, drawing copy or drawing.
    ''' </summary>
    Private PFV As Integer
    ''' <summary>
    ''' Collects the full paths of read-only files met in ReplaceFile and FindDrw, one per line.
    ''' </summary>
    Private ErrorText As String = ""
    ''' <summary>
    ''' Full path of the resulting root assembly, set just before DialogResult becomes OK, either to
    ''' an existing read-only file or to the newly saved root.
    ''' </summary>
    Public NewAsName As String = ""
    ''' <summary>
    ''' The assembly to parameterize; the Load handler dereferences it immediately, so it has to be
    ''' assigned before the form is shown.
    ''' </summary>
    Public oAsDOc As Inventor.AssemblyDocument
    '************获取部件参数************
    Private Sub AutoDesign_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Fills both grids from oAsDOc. Key parameters are counted in one pass to size oParams and
        ' read in a second pass, so keyCount doubles as the next free array row. The root row and,
        ' through NameTable, all referenced documents then fill DataGridView2. Any exception stops
        ' the rest of loading with a message box, leaving the rows already added.
        Try

            ' Holds, per key parameter, its name in column 0 and its cleaned display value in
            ' column 1; it is resized once the key parameter count is known.
            Dim oParams(,) As String
            ReDim oParams(1, 1)

            Dim oAsmDoc As Inventor.AssemblyDocument = oAsDOc
            oAsmDoc.Update()
            ' Switches to the level of detail named "主要" when another one is active, before
            ' parameters and referenced documents are read.
            If oAsmDoc.LevelOfDetailName <> "主要" Then oAsmDoc.ComponentDefinition.RepresentationsManager.LevelOfDetailRepresentations("主要").Activate(False)

            Dim keyCount As Integer = 0    '初始设置内层循环计数清零
            ' Set a reference to the assembly component definition.
            Dim oCompDef As Inventor.AssemblyComponentDefinition
            oCompDef = oAsmDoc.ComponentDefinition

            ' Iterate through the Parameters in the AssemblyComponentDefinition
            Dim oParam As Inventor.Parameter
            '***********判断关键参数数量**************

            For Each oParam In oCompDef.Parameters
                If oParam.IsKey = True Then
                    keyCount = keyCount + 1
                End If
            Next
            ' With no key parameters keyCount is 0 and the first dimension gets an upper bound of
            ' -1, i.e. no rows; that empty case is handled after the second pass.
            ReDim oParams(keyCount - 1, 1)

            ' Reset so the second pass can reuse keyCount as the row index into oParams.
            keyCount = 0
            For Each oParam In oCompDef.Parameters
                If oParam.IsKey = True Then
                    oParams(keyCount, 0) = oParam.Name

                    Dim i As Integer
                    i = DataGridView1.Rows.Add()
                    ' Names are stored wrapped in angle brackets, e.g. "<L>", so GetNewname and
                    ' GetTemplateName can match them literally against rule placeholders;
                    ' WriteInPara strips the brackets again with Mid.
                    DataGridView1.Rows(i).Cells(ParaName.Index).Value = "<" & oParams(keyCount, 0) & ">"

                    If oParam.Units = "Boolean" Then
                        '布尔类型 ComboBox
                        DataGridView1.Rows(i).Cells(ParaExpression.Index) = New DataGridViewComboBoxCell()
                        Dim Combo As DataGridViewComboBoxCell = DataGridView1.Rows(i).Cells(ParaExpression.Index)
                        Combo.Items.Add("True")
                        Combo.Items.Add("False")
                    Else
                        ' Parameters with an expression list become drop-downs whose items are
                        ' cleaned the same way as the current value below, so the value cell text
                        ' matches one of the items.
                        If oParam.ExpressionList.Count > 0 Then
                            DataGridView1.Rows(i).Cells(ParaExpression.Index) = New DataGridViewComboBoxCell()
                            Dim Combo As DataGridViewComboBoxCell = DataGridView1.Rows(i).Cells(ParaExpression.Index)
                            Dim id As Integer
                            For id = 1 To oParam.ExpressionList.Count
                                If oParam.Units = "Text" Then
                                    '如果类型是文本，表达式列表移除两边的单引号
                                    Combo.Items.Add(oParam.ExpressionList(id))
                                    ' Strips the first and last character of the entry: an entry
                                    ' of 5 characters yields its 3 inner characters.
                                    Combo.Items(id - 1) = Mid(oParam.ExpressionList(id), 2, Len(Combo.Items(id - 1)) - 2)
                                Else
                                    '数值类型可能出现多种单位时，截取空格前
                                    Try
                                        ' Keeps the text before the first space, e.g. "150 mm"
                                        ' becomes "150". With no space InStr returns 0,
                                        ' Strings.Left gets a length of -1 and throws, so the
                                        ' catch adds the entry unchanged.
                                        Combo.Items.Add(Strings.Left(oParam.ExpressionList(id), InStr(oParam.ExpressionList(id), " ") - 1))
                                    Catch ex As Exception
                                        Combo.Items.Add(oParam.ExpressionList(id))
                                    End Try
                                End If
                            Next
                        End If
                    End If
                    '截取参数值

                    If oParam.Units = "Text" Then
                        '判断类型是文本时，去掉两边单引号
                        oParams(keyCount, 1) = oParam.Expression
                        ' Same first-and-last character strip as for the list items; WriteInPara
                        ' adds double quotes back when the stored expression starts with one.
                        oParams(keyCount, 1) = Mid(oParam.Expression, 2, Len(oParams(keyCount, 1)) - 2)
                    Else
                        '判断带单位参数
                        Try
                            ' Drops the unit: "150 mm" gives "150"; an expression without a space
                            ' makes Strings.Left throw and the catch keeps it whole.
                            oParams(keyCount, 1) = Strings.Left(oParam.Expression, InStr(oParam.Expression, " ") - 1)
                        Catch ex As Exception
                            oParams(keyCount, 1) = oParam.Expression
                        End Try
                    End If
                    DataGridView1.Rows(i).Cells(ParaExpression.Index).Value = oParams(keyCount, 1)
                    ' The raw unit string is kept because GetTemplateName treats a row as text
                    ' only when this cell equals "Text".
                    DataGridView1.Rows(i).Cells(UnitS.Index).Value = oParam.Units
                    keyCount = keyCount + 1
                End If
            Next


            ' Without key parameters no rule can be resolved, so the form closes instead of
            ' building the document table.
            If keyCount = 0 Then
                MsgBox("当前部件中没有关键参数，无法执行参数化。")
                Me.Close()
            Else
                Dim i1 As Integer
                i1 = DataGridView2.Rows.Add()
                ' The root always sits at row 0 with level 1; Button2_Click, RefreshPreviews and
                ' ReplaceFile address it as row 0.
                DataGridView2.Rows(i1).Cells(LvlNum.Index).Value = 1
                ' The file name is everything after the last backslash: for "D:\a\B.iam" (length
                ' 10, last backslash at 5) Right takes 5 characters, "B.iam".
                DataGridView2.Rows(i1).Cells(FileName.Index).Value = Strings.Right(oAsmDoc.FullFileName, Len(oAsmDoc.FullFileName) - InStrRev(oAsmDoc.FullFileName, "\"))
                DataGridView2.Rows(i1).Cells(Subject.Index).Value = oAsmDoc.PropertySets.Item("Inventor Summary Information").Item("Subject").Value
                ' The Manufacturer property holds the naming rule; an empty rule leaves the
                ' preview equal to the current file name.
                DataGridView2.Rows(i1).Cells(NameRule.Index).Value = oAsmDoc.PropertySets.Item("Design Tracking Properties").Item("Manufacturer").Value

                If oAsmDoc.PropertySets.Item("Design Tracking Properties").Item("Manufacturer").Value = "" Then
                    DataGridView2.Rows(i1).Cells(NamePreview.Index).Value = DataGridView2.Rows(i1).Cells(FileName.Index).Value
                Else
                    Dim newname As String = GetNewname(DataGridView2.Rows(i1).Cells(NameRule.Index).Value)
                    ' Preview is the resolved rule plus the last 4 characters of the current name,
                    ' i.e. the extension with its dot, e.g. "BX-200" & ".iam". A rule without a
                    ' "<" and ">" pair makes GetNewname return "", leaving only the extension.
                    DataGridView2.Rows(i1).Cells(NamePreview.Index).Value = newname & Strings.Right(DataGridView2.Rows(i1).Cells(FileName.Index).Value, 4)
                End If

                ' Template flag read from the property set keyed by this GUID; it is used as a
                ' Boolean further down.
                DataGridView2.Rows(i1).Cells(TemplateRule.Index).Value = oAsmDoc.PropertySets.Item("{32853F0F-3444-11D1-9E93-0060B03C1CA6}").Item("Parameterized Template").Value
                ' Folder including the trailing backslash, e.g. "D:\a\", so file names can be
                ' appended directly.
                Dim oPath As String = Strings.Left(oAsmDoc.FullFileName, InStrRev(oAsmDoc.FullFileName, "\"))
                DataGridView2.Rows(i1).Cells(FilePath.Index).Value = oPath

                Try
                    ' Has_File returns "有" or "无"; an absent target is marked orange, an existing
                    ' read-only target red. Dir throws on invalid path characters, which the catch
                    ' reports in both cells.
                    DataGridView2.Rows(i1).Cells(HasFile.Index).Value = Has_File(oPath & DataGridView2.Rows(i1).Cells(NamePreview.Index).Value)
                    If DataGridView2.Rows(i1).Cells(HasFile.Index).Value = "无" Then
                        DataGridView2.Rows(i1).Cells(HasFile.Index).Style.BackColor = Color.Orange
                    Else
                        ' GetAttr returns the attribute bit mask and ReadOnly is 1, so Mod 2
                        ' isolates that bit: attributes 33 (Archive 32 plus ReadOnly 1) give 1, 32
                        ' gives 0.
                        If GetAttr(oPath & DataGridView2.Rows(i1).Cells(NamePreview.Index).Value) Mod 2 = Microsoft.VisualBasic.FileAttribute.ReadOnly Then
                            DataGridView2.Rows(i1).Cells(HasFile.Index).Style.BackColor = Color.Red
                        End If
                    End If
                Catch ex As Exception
                    DataGridView2.Rows(i1).Cells(HasFile.Index).Value = "文件名预览中包含非法字符"
                    DataGridView2.Rows(i1).Cells(HasFile.Index).Style.BackColor = Color.Red
                    DataGridView2.Rows(i1).Cells(NamePreview.Index).Style.BackColor = Color.Red
                End Try

                ' For rows flagged as templates the type template name is derived and marked red
                ' when the folder has no file of that name.
                If DataGridView2.Rows(i1).Cells(TemplateRule.Index).Value Then
                    DataGridView2.Rows(i1).Cells(TemplateRule.Index).Style.BackColor = Color.Orange
                    DataGridView2.Rows(i1).Cells(TypeTemplate.Index).Value = GetTemplateName(DataGridView2.Rows(i1).Cells(NameRule.Index).Value, DataGridView2.Rows(i1).Cells(FileName.Index).Value)
                    If Dir(oPath & DataGridView2.Rows(i1).Cells(TypeTemplate.Index).Value) = "" Then
                        DataGridView2.Rows(i1).Cells(TypeTemplate.Index).Style.BackColor = Color.Red
                    End If
                End If

                Try
                    ' The drawing path assumes a 3-letter extension: the last 4 characters are cut
                    ' and ".dwg" appended, so "D:\a\B.iam" is checked as "D:\a\B.dwg".
                    DataGridView2.Rows(i1).Cells(HasDraw.Index).Value = Has_File(Strings.Left(oAsmDoc.FullFileName, Len(oAsmDoc.FullFileName) - 4) & ".dwg")
                Catch ex As Exception
                    DataGridView2.Rows(i1).Cells(HasDraw.Index).Value = "非法字符"
                    DataGridView2.Rows(i1).Cells(HasDraw.Index).Style.BackColor = Color.Red
                End Try

                ' Each existing drawing adds one step to the progress total that Button2_Click
                ' builds on.
                If DataGridView2.Rows(i1).Cells(HasDraw.Index).Value = "有" Then PFN = PFN + 1

                '判断文件是否只读
                DataGridView2.Rows(i1).Cells(RO.Index).Value = False
                ' A read-only root is shown in red and locked against editing; for rows after the
                ' root, the RO cell is what Button2_Click checks before writing properties.
                If GetAttr(oAsmDoc.FullFileName) Mod 2 = Microsoft.VisualBasic.FileAttribute.ReadOnly Then
                    DataGridView2.Rows(i1).Cells(RO.Index).Value = True
                    For Each oCell As DataGridViewCell In DataGridView2.Rows(i1).Cells
                        oCell.Style.ForeColor = Color.Red
                        oCell.ReadOnly = True
                    Next
                End If

                ' Starts the recursive listing of the root's references with prefix "├" and level
                ' "1".
                NameTable(oAsmDoc.ReferencedDocuments, "├", 1)
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub NameTable(oDocs As Inventor.DocumentsEnumerator, LvlStr As String, Lvl As String)
        ' Adds one row per document in oDocs and recurses into each document's own references, so
        ' the grid lists the tree depth first and a document referenced by several assemblies gets
        ' a row under each. Labels join a branch prefix, the parent level and a running item
        ' number: under level "1" the second child is "├1.2", and its children become "│├1.2.1"
        ' because each recursion prepends "│". Lvl is a String so the dotted path can grow.
        Dim itemNum As Integer = 0
        Dim i1 As Integer
        Dim oDoc As Inventor.Document
        For Each oDoc In oDocs
            itemNum = itemNum + 1
            i1 = DataGridView2.Rows.Add()
            DataGridView2.Rows(i1).Cells(LvlNum.Index).Value = LvlStr & Lvl & "." & itemNum
            DataGridView2.Rows(i1).Cells(FileName.Index).Value = Strings.Right(oDoc.FullFileName, Len(oDoc.FullFileName) - InStrRev(oDoc.FullFileName, "\"))
            DataGridView2.Rows(i1).Cells(Subject.Index).Value = oDoc.PropertySets.Item("Inventor Summary Information").Item("Subject").Value
            DataGridView2.Rows(i1).Cells(NameRule.Index).Value = oDoc.PropertySets.Item("Design Tracking Properties").Item("Manufacturer").Value

            ' Same rule-to-preview logic as for the root row in the Load handler.
            If oDoc.PropertySets.Item("Design Tracking Properties").Item("Manufacturer").Value = "" Then
                DataGridView2.Rows(i1).Cells(NamePreview.Index).Value = DataGridView2.Rows(i1).Cells(FileName.Index).Value
            Else
                Dim newname As String = GetNewname(DataGridView2.Rows(i1).Cells(NameRule.Index).Value)
                DataGridView2.Rows(i1).Cells(NamePreview.Index).Value = newname & Strings.Right(DataGridView2.Rows(i1).Cells(FileName.Index).Value, 4)
            End If

            DataGridView2.Rows(i1).Cells(TemplateRule.Index).Value = oDoc.PropertySets.Item("{32853F0F-3444-11D1-9E93-0060B03C1CA6}").Item("Parameterized Template").Value
            Dim oPath As String = Strings.Left(oDoc.FullFileName, InStrRev(oDoc.FullFileName, "\"))
            DataGridView2.Rows(i1).Cells(FilePath.Index).Value = oPath

            Try
                DataGridView2.Rows(i1).Cells(HasFile.Index).Value = Has_File(oPath & DataGridView2.Rows(i1).Cells(NamePreview.Index).Value)
                If DataGridView2.Rows(i1).Cells(HasFile.Index).Value = "无" Then
                    DataGridView2.Rows(i1).Cells(HasFile.Index).Style.BackColor = Color.Orange
                Else
                    If GetAttr(oPath & DataGridView2.Rows(i1).Cells(NamePreview.Index).Value) Mod 2 = Microsoft.VisualBasic.FileAttribute.ReadOnly Then
                        DataGridView2.Rows(i1).Cells(HasFile.Index).Style.BackColor = Color.Red
                    End If
                End If
            Catch ex As Exception
                ' Unlike the root row, only the HasFile cell is marked when the path has illegal
                ' characters.
                DataGridView2.Rows(i1).Cells(HasFile.Index).Value = "非法字符"
                DataGridView2.Rows(i1).Cells(HasFile.Index).Style.BackColor = Color.Red
            End Try

            If DataGridView2.Rows(i1).Cells(TemplateRule.Index).Value Then
                DataGridView2.Rows(i1).Cells(TemplateRule.Index).Style.BackColor = Color.Orange
                DataGridView2.Rows(i1).Cells(TypeTemplate.Index).Value = GetTemplateName(DataGridView2.Rows(i1).Cells(NameRule.Index).Value, DataGridView2.Rows(i1).Cells(FileName.Index).Value)
                If Dir(oPath & DataGridView2.Rows(i1).Cells(TypeTemplate.Index).Value) = "" Then
                    DataGridView2.Rows(i1).Cells(TypeTemplate.Index).Style.BackColor = Color.Red
                End If
            End If

            Try
                DataGridView2.Rows(i1).Cells(HasDraw.Index).Value = Has_File(Strings.Left(oDoc.FullFileName, Len(oDoc.FullFileName) - 4) & ".dwg")
            Catch ex As Exception
                DataGridView2.Rows(i1).Cells(HasDraw.Index).Value = "非法字符"
                DataGridView2.Rows(i1).Cells(HasDraw.Index).Style.BackColor = Color.Red
            End Try
            ' Each existing drawing adds one expected progress step, as for the root.
            If DataGridView2.Rows(i1).Cells(HasDraw.Index).Value = "有" Then PFN = PFN + 1

            Try
                ' Reads a signature value from a custom property set; documents without that set
                ' raise an exception and get an empty cell.
                DataGridView2.Rows(i1).Cells(ParaSign.Index).Value = oDoc.PropertySets.Item("_仅一公司特性集").Item("_参数化签名").Value
            Catch ex As Exception
                DataGridView2.Rows(i1).Cells(ParaSign.Index).Value = ""
            End Try

            '判断文件是否只读
            DataGridView2.Rows(i1).Cells(RO.Index).Value = False
            If GetAttr(oDoc.FullFileName) Mod 2 = Microsoft.VisualBasic.FileAttribute.ReadOnly Then
                DataGridView2.Rows(i1).Cells(RO.Index).Value = True
                For Each oCell As DataGridViewCell In DataGridView2.Rows(i1).Cells
                    oCell.Style.ForeColor = Color.Red
                    oCell.ReadOnly = True
                Next
            End If

            ' Recurse only when the document has references, passing the extended prefix and the
            ' dotted level.
            If oDoc.ReferencedDocuments.Count > 0 Then
                NameTable(oDoc.ReferencedDocuments, "│" & LvlStr, Lvl & "." & itemNum)
            End If
        Next
        ' After the loop i1 is the row of the last document at this level (the recursion keeps its
        ' own i1), so its glyph becomes "└"; Replace changes every "├" in that label, e.g. "│├1.3"
        ' becomes "│└1.3". With an empty oDocs i1 stays 0 and row 0's label "1" holds no "├", so
        ' nothing changes.
        DataGridView2.Rows(i1).Cells(LvlNum.Index).Value = Replace(DataGridView2.Rows(i1).Cells(LvlNum.Index).Value, "├", "└")
    End Sub
    '***************推导名称规则***************
    Private Function GetNewname(oRule As String) As String
        ' Resolves a naming rule by replacing each bracketed parameter name from DataGridView1
        ' with its value cell: rule "BX-<L>-<W>" with <L> = 200 and <W> = 50 gives "BX-200-50".
        ' Rules that are empty or lack either "<" or ">" give "". A placeholder with no matching
        ' grid row stays in the result, which Check_NamePre detects by its "<". Errors are shown
        ' and also yield "".
        Try
            If oRule <> "" Then
                If InStr(oRule, "<") <> 0 And InStr(oRule, ">") <> 0 Then

                    Dim j1 As Integer
                    ' Rows are applied in turn to the already partly replaced rule; Replace
                    ' changes every occurrence, so a placeholder used twice is filled twice.
                    For j1 = 0 To DataGridView1.Rows.Count - 1
                        If InStr(oRule, DataGridView1.Rows(j1).Cells(ParaName.Index).Value) <> 0 Then
                            oRule = Replace(oRule, DataGridView1.Rows(j1).Cells(ParaName.Index).Value, DataGridView1.Rows(j1).Cells(ParaExpression.Index).Value)
                        End If
                    Next

                    Return oRule
                Else
                    Return ""
                End If
            Else
                Return ""
            End If
        Catch ex As Exception
            MsgBox("获取新名称错误：" & ex.Message)
            Return ""
        End Try
    End Function
    '***************推导模板名称***************
    Private Function GetTemplateName(oRule As String, oName As String) As String
        ' Derives the type template file name by filling text parameters with their values and all
        ' others with "00", and requires at least one text value to differ from the file name.
        ' Example: rule "BX-<T>-<L>", file "BX-A-150.ipt", text parameter T now "B", L numeric:
        ' both split into 3 segments, oRule becomes "BX-B-00", T differs from "A", so the result
        ' is "BX-B-00.ipt". With T still "A" the result is "", meaning no template switch.
        Try
            Dim typeDiffers As Boolean = False
            If oRule <> "" Then
                If InStr(oRule, "<") <> 0 And InStr(oRule, ">") <> 0 Then

                    ' The name without extension and the rule are both split on "-"; if the
                    ' segment counts differ the text "名称规则不匹配" is returned in place of a file
                    ' name.
                    Dim FSplit() As String = Split(Strings.Left(oName, Len(oName) - 4), "-")
                    Dim nSplit() As String = Split(oRule, "-")
                    If UBound(FSplit) <> UBound(nSplit) Then
                        Return "名称规则不匹配"
                    End If


                    Dim j1 As Integer
                    For j1 = 0 To DataGridView1.Rows.Count - 1
                        For i As Integer = LBound(nSplit) To UBound(nSplit)
                            ' Only whole segments equal to the placeholder match, so a placeholder
                            ' embedded in a longer segment is neither replaced nor compared by
                            ' this loop.
                            If nSplit(i) = DataGridView1.Rows(j1).Cells(ParaName.Index).Value Then
                                If DataGridView1.Rows(j1).Cells(UnitS.Index).Value = "Text" Then
                                    oRule = Replace(oRule, DataGridView1.Rows(j1).Cells(ParaName.Index).Value, DataGridView1.Rows(j1).Cells(ParaExpression.Index).Value)
                                    ' FSplit(i) is the file-name segment at the same position; one
                                    ' differing text value is enough to require the template.
                                    If FSplit(i) <> DataGridView1.Rows(j1).Cells(ParaExpression.Index).Value Then
                                        typeDiffers = True
                                    End If
                                Else
                                    ' Non-text parameters are neutralized to "00", so template
                                    ' names depend on text values alone.
                                    oRule = Replace(oRule, DataGridView1.Rows(j1).Cells(ParaName.Index).Value, "00")
                                End If
                            End If
                        Next
                    Next
                    If typeDiffers Then
                        Return oRule & Strings.Right(oName, 4)
                    Else
                        Return ""
                    End If
                Else
                    Return ""
                End If
            Else
                Return ""
            End If
        Catch ex As Exception
            MsgBox("获取模板名称错误：" & ex.Message)
            Return ""
        End Try
    End Function
    '**************排版文档并替换部件中的文件******
    Private Sub ReplaceFile(AsDoc As Inventor.Document, oDocs As Inventor.DocumentsEnumerator)

        ' For each reference of AsDoc whose rule resolves to a new name, either repoints AsDoc to
        ' an existing file of that name or creates it with a SaveAs copy, optionally starting from
        ' a type template, then repoints AsDoc, copies a matching drawing and sets part number and
        ' parameters. Documents keeping their name only get parameters written. AsDoc is saved
        ' after each swap, and the method recurses into each writable document so the whole tree
        ' below AsDoc is handled.
        Dim oDoc As Inventor.Document

        For Each oDoc In oDocs
            Dim oldname As String = Strings.Right(oDoc.FullFileName, Len(oDoc.FullFileName) - InStrRev(oDoc.FullFileName, "\"))
            ' A document without a rule gets GetNewname "" and thus only the extension as newname;
            ' the placeholder test below keeps such documents out of the rename branch.
            Dim newname As String = GetNewname(oDoc.PropertySets.Item("Design Tracking Properties").Item("Manufacturer").Value) & Strings.Right(oldname, 4)
            Dim Template As String = ""

            If oDoc.PropertySets.Item("{32853F0F-3444-11D1-9E93-0060B03C1CA6}").Item("Parameterized Template").Value Then
                Template = GetTemplateName(oDoc.PropertySets.Item("Design Tracking Properties").Item("Manufacturer").Value, oldname)
            End If

            ' Progress step with the shared guard: with PFN 10 and PFV 9, PFN grows to 11 before
            ' PFV becomes 10, so the value never reaches the maximum.
            If PFV = PFN - 1 Then
                PFN = PFN + 1
                MyPF.ProgressBar1.Maximum = PFN
            End If
            PFV = PFV + 1
            MyPF.ProgressBar1.Value = PFV
            MyPF.Label1.Text = oDoc.DisplayName & "  " & PFV & "/" & PFN
            MyPF.Refresh()
            ' Rename only when the name changes and the rule really contains a "<" and ">" pair.
            If oldname <> newname And InStr(oDoc.PropertySets.Item("Design Tracking Properties").Item("Manufacturer").Value, "<") <> 0 And InStr(oDoc.PropertySets.Item("Design Tracking Properties").Item("Manufacturer").Value, ">") <> 0 Then
                '预览文件名 且 非未定义关键字
                Dim newpath As String = Strings.Left(oDoc.FullFileName, InStrRev(oDoc.FullFileName, "\"))
                Dim newfs As String = newpath & newname
                If Dir(newfs) <> "" Then
                    '已有同名文件

                    Try
                        ' The reference is swapped through the file descriptor first; if that
                        ' throws, the first occurrence pointing at the old document is replaced
                        ' instead, with True applying the replacement to all its occurrences.
                        AsDoc.ReferencedDocumentDescriptors.Item(oDoc.FullDocumentName).ReferencedFileDescriptor.ReplaceReference(newfs)

                    Catch ex As Exception
                        Dim oRefOcc As Inventor.ComponentOccurrence
                        For Each oRefOcc In CObj(AsDoc).ComponentDefinition.Occurrences
                            If oRefOcc.ReferencedDocumentDescriptor.FullDocumentName = oDoc.FullDocumentName Then
                                Try
                                    oRefOcc.Replace(newfs, True)
                                Catch ex1 As Exception
                                    MsgBox(ex1.Message)
                                End Try
                                Exit For
                            End If
                        Next
                    End Try

                    ' Saving the parent records the new reference before the new file is looked up
                    ' by name among the open documents.
                    AsDoc.Save()
                    oDoc = Globals.g_inventorApplication.Documents.ItemByName(newfs)

                    ' A writable existing file receives the parameter values; a read-only one is
                    ' left as is and listed in ErrorText.
                    If GetAttr(oDoc.FullFileName) Mod 2 <> Microsoft.VisualBasic.FileAttribute.ReadOnly Then
                        WriteInPara(oDoc)
                        oDoc.Save()
                    Else
                        ErrorText = ErrorText & oDoc.FullFileName & vbCrLf
                    End If

                Else
                    ' With a type template the reference is first switched to the template file,
                    ' so the SaveAs copy below starts from the template document instead of the
                    ' old one.
                    If Template <> "" Then
                        Try
                            AsDoc.ReferencedDocumentDescriptors.Item(oDoc.FullDocumentName).ReferencedFileDescriptor.ReplaceReference(newpath & Template)
                        Catch ex As Exception
                            Dim oRefOcc As Inventor.ComponentOccurrence
                            For Each oRefOcc In CObj(AsDoc).ComponentDefinition.Occurrences
                                If oRefOcc.ReferencedDocumentDescriptor.FullDocumentName = oDoc.FullDocumentName Then
                                    oRefOcc.Replace(newpath & Template, True)
                                    Exit For
                                End If
                            Next
                        End Try
                        oDoc = Globals.g_inventorApplication.Documents.ItemByName(newpath & Template)
                    End If

                    Dim bln_PartNumber As Boolean = True
                    Dim PartNumber As String = ""
                    Try
                        ' Decides how the part number carries over: when the old file name starts
                        ' with it (InStr = 1) it is later set to the new base name, otherwise its
                        ' expression is stored for restoring. Old "BX-150.ipt" with part number
                        ' "BX-150" becomes "BX-200"; an empty part number also gives InStr = 1.
                        If InStr(oldname, oDoc.PropertySets.Item("Design Tracking Properties").Item("Part Number").Value) <> 1 Then
                            bln_PartNumber = False
                            PartNumber = oDoc.PropertySets.Item("Design Tracking Properties").Item("Part Number").Expression
                        End If

                        ' SaveAs with True writes a copy, so oDoc still refers to the source file
                        ' and its FullDocumentName identifies the reference to swap below.
                        oDoc.SaveAs(newfs, True)

                        Try
                            AsDoc.ReferencedDocumentDescriptors.Item(oDoc.FullDocumentName).ReferencedFileDescriptor.ReplaceReference(newfs)
                        Catch ex As Exception
                            Dim oRefOcc As Inventor.ComponentOccurrence
                            For Each oRefOcc In CObj(AsDoc).ComponentDefinition.Occurrences
                                If oRefOcc.ReferencedDocumentDescriptor.FullDocumentName = oDoc.FullDocumentName Then
                                    oRefOcc.Replace(newfs, True)
                                    Exit For
                                End If
                            Next
                        End Try

                        AsDoc.Save()
                    Catch ex As Exception
                        MsgBox("替换文件错误：" & ex.Message)
                        ' Any failure in this block skips the document entirely, including drawing
                        ' copy, part number, parameters and recursion.
                        Continue For
                    End Try


                    '替换工程图文件
                    Dim oDrwDoc As Inventor.DrawingDocument
                    ' The drawing is copied only when one exists for the old name and none yet for
                    ' the new one; the copy still references the old model until FindDrw hands it
                    ' to ReplaceDrwFile.
                    If Dir(newpath & Strings.Left(oldname, Len(oldname) - 4) & ".dwg") <> "" Then
                        If Dir(Strings.Left(newfs, Len(newfs) - 4) & ".dwg") = "" Then

                            Try
                                oDrwDoc = Globals.g_inventorApplication.Documents.ItemByName(newpath & Strings.Left(oldname, Len(oldname) - 4) & ".dwg")
                            Catch ex As Exception
                                oDrwDoc = Globals.g_inventorApplication.Documents.Open(newpath & Strings.Left(oldname, Len(oldname) - 4) & ".dwg", True)
                            End Try

                            oDrwDoc.SaveAsInventorDWG(Strings.Left(newfs, Len(newfs) - 4) & ".dwg", True)

                            If PFV = PFN - 1 Then
                                PFN = PFN + 1
                                MyPF.ProgressBar1.Maximum = PFN
                            End If
                            PFV = PFV + 1
                            MyPF.ProgressBar1.Value = PFV
                            MyPF.Label1.Text = oDrwDoc.DisplayName & "  " & PFV & "/" & PFN
                            MyPF.Refresh()
                            ' The source drawing is closed with True so it is not saved.
                            oDrwDoc.Close(True)

                        End If

                        ' Reactivates the root assembly by the row 0 folder and preview name, the
                        ' name Button2_Click has already saved it under before calling
                        ' ReplaceFile.
                        Globals.g_inventorApplication.Documents.ItemByName(DataGridView2.Rows(0).Cells(FilePath.Index).Value & DataGridView2.Rows(0).Cells(NamePreview.Index).Value).Activate()
                    End If


                    '加载新名称文件
                    oDoc = Globals.g_inventorApplication.Documents.ItemByName(newfs)

                    ' Part number becomes the new base name without extension, e.g. "BX-200.ipt"
                    ' gives "BX-200"; otherwise the stored expression is restored.
                    If bln_PartNumber Then
                        oDoc.PropertySets.Item("Design Tracking Properties").Item("Part Number").Value = Strings.Left(newname, Len(newname) - 4)
                    Else
                        oDoc.PropertySets.Item("Design Tracking Properties").Item("Part Number").Expression = PartNumber
                    End If

                    WriteInPara(oDoc)
                    oDoc.Save()

                End If
            Else
                ' Not renamed: only writable files get parameters written and saved.
                If GetAttr(oDoc.FullFileName) Mod 2 <> Microsoft.VisualBasic.FileAttribute.ReadOnly Then
                    WriteInPara(oDoc)
                    oDoc.Save()
                End If
            End If

            ' Recursion into references is limited to writable files; after the rename branch oDoc
            ' is the new or reused document, so its references are the ones walked.
            If GetAttr(oDoc.FullFileName) Mod 2 <> Microsoft.VisualBasic.FileAttribute.ReadOnly Then
                If oDoc.ReferencedDocuments.Count > 0 Then
                    ReplaceFile(oDoc, oDoc.ReferencedDocuments)
                End If
            End If

        Next
        ' When AsDoc is a drawing it is saved and closed here after its references are processed.
        If AsDoc.DocumentType = Inventor.DocumentTypeEnum.kDrawingDocumentObject Then
            AsDoc.Save()
            AsDoc.Close(False)
        End If
    End Sub
    '**************查找部件包含的工程图并替换文件***
    Private Sub FindDrw(AsDoc As Inventor.AssemblyDocument)

        ' Looks for a drawing beside every referenced document of AsDoc (same path with ".dwg")
        ' and passes writable ones of documents that have a rule to ReplaceDrwFile, which
        ' repoints, saves and closes them. It recurses into writable subassemblies so drawings
        ' across the whole tree are covered. Errors are reported per document and the loop goes
        ' on.
        Dim oDoc As Inventor.Document

        For Each oDoc In AsDoc.ReferencedDocuments
            Try
                If Dir(Strings.Left(oDoc.FullFileName, Len(oDoc.FullFileName) - 4) & ".dwg") <> "" And oDoc.PropertySets.Item("Design Tracking Properties").Item("Manufacturer").Value <> "" Then
                    If GetAttr(Strings.Left(oDoc.FullFileName, Len(oDoc.FullFileName) - 4) & ".dwg") Mod 2 <> Microsoft.VisualBasic.FileAttribute.ReadOnly Then
                        Dim oDrwDoc As Inventor.DrawingDocument

                        Try
                            ' Uses the drawing if it is already open, otherwise opens it visibly.
                            oDrwDoc = Globals.g_inventorApplication.Documents.ItemByName(Strings.Left(oDoc.FullFileName, Len(oDoc.FullFileName) - 4) & ".dwg")
                        Catch ex As Exception
                            oDrwDoc = Globals.g_inventorApplication.Documents.Open(Strings.Left(oDoc.FullFileName, Len(oDoc.FullFileName) - 4) & ".dwg", True)
                        End Try

                        ReplaceDrwFile(oDrwDoc)
                    End If
                End If

                If GetAttr(oDoc.FullFileName) Mod 2 <> Microsoft.VisualBasic.FileAttribute.ReadOnly Then
                    If oDoc.DocumentType = Inventor.DocumentTypeEnum.kAssemblyDocumentObject Then
                        ' Only assembly documents are descended into.
                        FindDrw(oDoc)
                    End If
                Else
                    ErrorText = ErrorText & oDoc.FullFileName & vbCrLf
                End If
            Catch ex As Exception
                MsgBox(AsDoc.DisplayName & "查找文件错误" & ex.Message)
            End Try
        Next
    End Sub
    '*************替换图纸中的文件*************
    Private Sub ReplaceDrwFile(AsDoc As Inventor.DrawingDocument)
        ' One progress step per drawing with the shared guard; a failure here only shows a
        ' message, so the drawing is still processed.
        Try

            If PFV = PFN - 1 Then
                PFN = PFN + 1
                MyPF.ProgressBar1.Maximum = PFN
            End If
            PFV = PFV + 1
            MyPF.ProgressBar1.Value = PFV
            MyPF.Label1.Text = AsDoc.DisplayName & "  " & PFV & "/" & PFN
            MyPF.Refresh()
        Catch ex As Exception
            MsgBox(AsDoc.DisplayName & "控制进度条错误：" & ex.Message)
        End Try

        Try
            Dim oDoc As Inventor.Document
            If AsDoc.ReferencedDocuments.Count > 0 Then
                ' For each document the drawing references, the rule is resolved with the current
                ' grid values; references whose target file exists are swapped, descriptor first
                ' and occurrence replacement as fallback as in ReplaceFile, and a missing target
                ' is reported by path.
                For Each oDoc In AsDoc.ReferencedDocuments
                    Dim oldname As String = Strings.Right(oDoc.FullFileName, Len(oDoc.FullFileName) - InStrRev(oDoc.FullFileName, "\"))
                    Dim newname As String = GetNewname(oDoc.PropertySets.Item("Design Tracking Properties").Item("Manufacturer").Value) & Strings.Right(oldname, 4)
                    If oldname <> newname And oDoc.PropertySets.Item("Design Tracking Properties").Item("Manufacturer").Value <> "" Then
                        Dim newpath As String = Strings.Left(oDoc.FullFileName, InStrRev(oDoc.FullFileName, "\"))
                        Dim newfs As String = newpath & newname
                        If Dir(newfs) <> "" Then
                            '替换图纸引用的文件
                            Try
                                AsDoc.ReferencedDocumentDescriptors.Item(oDoc.FullDocumentName).ReferencedFileDescriptor.ReplaceReference(newfs)
                            Catch ex As Exception
                                Dim oRefOcc As Inventor.ComponentOccurrence
                                For Each oRefOcc In CObj(AsDoc).ComponentDefinition.Occurrences
                                    If oRefOcc.ReferencedDocumentDescriptor.FullDocumentName = oDoc.FullDocumentName Then
                                        Try
                                            oRefOcc.Replace(newfs, True)
                                        Catch ex1 As Exception
                                            MsgBox(oRefOcc.Name & "无法替换为" & newfs & ",请检查" & newfs & "文件的正确性。")
                                            Exit For
                                        End Try
                                    End If
                                Next
                            End Try

                        Else
                            MsgBox("无法找到：" & newfs)
                        End If

                    End If
                Next
            End If

        Catch ex As Exception
            MsgBox(AsDoc.DisplayName & "替换文档错误" & ex.Message)
        End Try


        ' Save and close run even after errors, so every drawing passed in ends up saved and
        ' closed; FindDrw relies on this and closes nothing itself.
        AsDoc.Save()
        AsDoc.Close(False)

    End Sub
    '*************判断文件是否存在**************
    Private Function Has_File(oFile As String) As String
        ' Returns "有" when Dir finds the path and "无" otherwise; callers compare against these
        ' exact strings. Dir raises for paths with invalid characters, which callers catch.
        If Dir(oFile) <> "" Then
            Return "有"
        Else
            Return "无"
        End If
    End Function
    '************判断名称预览是否合法***********
    Private Function Check_NamePre() As Boolean
        ' A preview still holding "<" has an unresolved placeholder; every such row is marked red
        ' instead of stopping at the first, and False blocks the run in Button2_Click.
        Dim allPreviewsValid As Boolean = True
        For i As Integer = 0 To DataGridView2.Rows.Count - 1
            If InStr(DataGridView2.Rows(i).Cells(NamePreview.Index).Value, "<") <> 0 Then
                DataGridView2.Rows(i).Cells(NamePreview.Index).Style.BackColor = Color.Red
                allPreviewsValid = False
            End If
        Next
        Return allPreviewsValid
    End Function
    '************按钮2全部执行******
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' Previews are recomputed from the current parameter values first, since every later check
        ' and the run itself use them.
        RefreshPreviews()
        ' An existing read-only file at the root's preview name is returned as NewAsName right
        ' away without regenerating; a completed run leaves its root in exactly that state.
        If Dir(DataGridView2.Rows(0).Cells(FilePath.Index).Value & DataGridView2.Rows(0).Cells(NamePreview.Index).Value) <> "" Then
            If GetAttr(DataGridView2.Rows(0).Cells(FilePath.Index).Value & DataGridView2.Rows(0).Cells(NamePreview.Index).Value) Mod 2 = Microsoft.VisualBasic.FileAttribute.ReadOnly Then
                '文件只读（同名文件已存在）
                NewAsName = DataGridView2.Rows(0).Cells(FilePath.Index).Value & DataGridView2.Rows(0).Cells(NamePreview.Index).Value
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Me.Close()
                Exit Sub
            End If
        End If

        If Check_NamePre() = False Then
            MsgBox("名称预览中有未匹配的参数，请调整后重试。")
            Exit Sub
        End If

        '补充模板名称
        '***********推导模板名称***************
        For i As Integer = 1 To DataGridView2.Rows.Count - 1
            ' Rows after the root whose rule contains "-<" get their template recomputed; a red
            ' template cell, meaning the file is absent, stops the run before anything is written.
            Try
                With DataGridView2.Rows(i)
                    Dim aName As String = .Cells(NameRule.Index).Value
                    If InStr(aName, "-<") <> 0 Then
                        If .Cells(TemplateRule.Index).Value Then
                            .Cells(TemplateRule.Index).Style.BackColor = Color.Orange
                            .Cells(TypeTemplate.Index).Value = GetTemplateName(.Cells(NameRule.Index).Value, .Cells(FileName.Index).Value)
                            If Dir(.Cells(FilePath.Index).Value & .Cells(TypeTemplate.Index).Value) = "" Then
                                .Cells(TypeTemplate.Index).Style.BackColor = Color.Red
                            Else
                                .Cells(TypeTemplate.Index).Style.BackColor = .DefaultCellStyle.BackColor
                            End If
                        Else
                            .Cells(TypeTemplate.Index).Value = ""
                            .Cells(TypeTemplate.Index).Style.BackColor = .DefaultCellStyle.BackColor
                            .Cells(TemplateRule.Index).Style.BackColor = .DefaultCellStyle.BackColor
                        End If
                    End If
                End With
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
            If DataGridView2.Rows(i).Cells(TypeTemplate.Index).Style.BackColor = Color.Red Then
                MsgBox("缺少类型模板，不能生成文件。")
                Exit Sub
            End If
        Next

        ' Expected step count: with 5 rows and 2 drawings found at load, PFN becomes 2 + 10 + 1 =
        ' 13.
        PFN = PFN + (DataGridView2.Rows.Count * 2) + 1
        MyPF = New ProgressForm
        MyPF.ProgressBar1.Maximum = PFN
        MyPF.ProgressBar1.Step = 1
        MyPF.ProgressBar1.Value = 0
        MyPF.Text = DataGridView2.Rows(0).Cells(FilePath.Index).Value & DataGridView2.Rows(0).Cells(FileName.Index).Value
        ' The progress form is owned by the Inventor main window through its handle, which keeps
        ' it above that window.
        MyPF.Show(New Globals.WindowWrapper(Globals.g_inventorApplication.MainFrameHWND))

        ' Suppresses Inventor dialogs for the batch run. The Finally block below switches it back
        ' off and closes the progress form, also when an error or a failed save ends the run.
        Globals.g_inventorApplication.SilentOperation = True
        ' Declared outside the Try so it is still available after the Finally block.
        Dim asmDoc As Inventor.AssemblyDocument = Nothing
        Try
            '********重命名文件*******
            For i As Integer = 1 To DataGridView2.Rows.Count - 1
                If PFV = PFN - 1 Then
                    PFN = PFN + 1
                    MyPF.ProgressBar1.Maximum = PFN
                End If
                PFV = PFV + 1
                MyPF.ProgressBar1.Value = PFV
                MyPF.Label1.Text = DataGridView2.Rows(i).Cells(FileName.Index).Value & "  " & PFV & "/" & PFN
                MyPF.Refresh()
                Try
                    ' Each writable non-root document gets its rule (Manufacturer) and template
                    ' flag written back from the grid and saved, because ReplaceFile and
                    ' ReplaceDrwFile read the rules from the files, not from the grid.
                    If DataGridView2.Rows(i).Cells(RO.Index).Value = False Then

                        Dim oDoc As Inventor.Document = Globals.g_inventorApplication.Documents.ItemByName(DataGridView2.Rows(i).Cells(FilePath.Index).Value & DataGridView2.Rows(i).Cells(FileName.Index).Value)
                        ' A DBNull rule cell clears the property.
                        If IsDBNull(DataGridView2.Rows(i).Cells(NameRule.Index).Value) Then
                            oDoc.PropertySets.Item("Design Tracking Properties").Item("Manufacturer").Value = ""
                        Else
                            If oDoc.PropertySets.Item("Design Tracking Properties").Item("Manufacturer").Value <> DataGridView2.Rows(i).Cells(NameRule.Index).Value Then
                                oDoc.PropertySets.Item("Design Tracking Properties").Item("Manufacturer").Value = DataGridView2.Rows(i).Cells(NameRule.Index).Value
                            End If
                        End If
                        oDoc.PropertySets.Item("{32853F0F-3444-11D1-9E93-0060B03C1CA6}").Item("Parameterized Template").Value = DataGridView2.Rows(i).Cells(TemplateRule.Index).Value
                        oDoc.Save()

                    End If
                Catch ex As Exception
                    MsgBox("写入特性错误：" & ex.Message)
                End Try

            Next


            '**********另存部件*************
            Dim oldpath As String = ""
            Dim newFullPath As String = ""
            ' The root is looked up by its original folder and file name from row 0.
            asmDoc = Globals.g_inventorApplication.Documents.ItemByName(DataGridView2.Rows(0).Cells(FilePath.Index).Value & DataGridView2.Rows(0).Cells(FileName.Index).Value)
            asmDoc.PropertySets.Item("{32853F0F-3444-11D1-9E93-0060B03C1CA6}").Item("Parameterized Template").Value = DataGridView2.Rows(0).Cells(TemplateRule.Index).Value

            Dim oldname As String = Strings.Right(asmDoc.FullFileName, Len(asmDoc.FullFileName) - InStrRev(asmDoc.FullFileName, "\"))
            Dim newname As String = GetNewname(DataGridView2.Rows(0).Cells(NameRule.Index).Value) & Strings.Right(oldname, 4)
            ' Rename branch: the name changes and the root has a rule.
            If oldname <> newname And asmDoc.PropertySets.Item("Design Tracking Properties").Item("Manufacturer").Value <> "" Then
                Dim blnNum As Boolean = True
                Dim NumExpression As String = ""
                Try
                    If InStr(oldname, asmDoc.PropertySets.Item("Design Tracking Properties").Item("Part Number").Value) <> 1 Then
                        blnNum = False
                        NumExpression = asmDoc.PropertySets.Item("Design Tracking Properties").Item("Part Number").Expression
                    End If

                Catch ex As Exception
                    MsgBox("替换文件错误：" & ex.Message)

                End Try

                oldpath = Strings.Left(asmDoc.FullFileName, InStrRev(asmDoc.FullFileName, "\"))
                newFullPath = oldpath & newname

                Try
                    ' SaveAs with False renames the open document itself, so from here on asmDoc
                    ' is the new file and further edits and saves go there while the old file
                    ' stays on disk.
                    asmDoc.SaveAs(newFullPath, False)

                    If blnNum Then
                        asmDoc.PropertySets.Item("Design Tracking Properties").Item("Part Number").Value = Strings.Left(newname, Len(newname) - 4)

                    Else
                        asmDoc.PropertySets.Item("Design Tracking Properties").Item("Part Number").Expression = NumExpression
                    End If

                    If asmDoc.PropertySets.Item("Design Tracking Properties").Item("Manufacturer").Value <> DataGridView2.Rows(0).Cells(NameRule.Index).Value Then
                        asmDoc.PropertySets.Item("Design Tracking Properties").Item("Manufacturer").Value = DataGridView2.Rows(0).Cells(NameRule.Index).Value
                    End If
                    If asmDoc.PropertySets.Item("{32853F0F-3444-11D1-9E93-0060B03C1CA6}").Item("Parameterized Template").Value <> DataGridView2.Rows(0).Cells(TemplateRule.Index).Value Then
                        asmDoc.PropertySets.Item("{32853F0F-3444-11D1-9E93-0060B03C1CA6}").Item("Parameterized Template").Value = DataGridView2.Rows(0).Cells(TemplateRule.Index).Value
                    End If

                    WriteInPara(asmDoc)
                Catch ex As Exception
                    MsgBox("部件另存错误：" & ex.Message)
                    ' Exit Sub still passes through Finally, which turns silent mode off and
                    ' closes the progress form; the closing steps after the Try are skipped.
                    Exit Sub
                End Try


            Else
                If asmDoc.PropertySets.Item("Design Tracking Properties").Item("Manufacturer").Value <> DataGridView2.Rows(0).Cells(NameRule.Index).Value Then
                    asmDoc.PropertySets.Item("Design Tracking Properties").Item("Manufacturer").Value = DataGridView2.Rows(0).Cells(NameRule.Index).Value
                End If
                If asmDoc.PropertySets.Item("{32853F0F-3444-11D1-9E93-0060B03C1CA6}").Item("Parameterized Template").Value <> DataGridView2.Rows(0).Cells(TemplateRule.Index).Value Then
                    asmDoc.PropertySets.Item("{32853F0F-3444-11D1-9E93-0060B03C1CA6}").Item("Parameterized Template").Value = DataGridView2.Rows(0).Cells(TemplateRule.Index).Value
                End If
                WriteInPara(asmDoc)
            End If

            ' ReplaceFile has to run after the root has its new name, since it saves the root
            ' after every swap and reactivates it by the preview name.
            ReplaceFile(asmDoc, asmDoc.ReferencedDocuments)
            ' Update2 and Save2 with True rebuild the assembly and save it together with its
            ' dependents.
            asmDoc.Update2(True)
            asmDoc.Save2(True)

            ' Drawings are handled only now, after all renamed model files exist.
            FindDrw(asmDoc)

            If PFV = PFN - 1 Then
                PFN = PFN + 1
                MyPF.ProgressBar1.Maximum = PFN
            End If
            PFV = PFV + 1
            MyPF.ProgressBar1.Value = PFV
            MyPF.Label1.Text = asmDoc.DisplayName & "  " & PFV & "/" & PFN
            MyPF.Refresh()


            ' The root drawing comes last: copied to the new name if needed, then opened and its
            ' reference to the old root path switched to the new one.
            If oldname <> newname And asmDoc.PropertySets.Item("Design Tracking Properties").Item("Manufacturer").Value <> "" Then
                If Dir(oldpath & Strings.Left(oldname, Len(oldname) - 4) & ".dwg") <> "" Then  ' Test If File exists
                    Dim lastDrwDoc As Inventor.DrawingDocument = Nothing
                    If Dir(Strings.Left(newFullPath, Len(newFullPath) - 4) & ".dwg") = "" Then

                        Try
                            lastDrwDoc = Globals.g_inventorApplication.Documents.ItemByName(oldpath & Strings.Left(oldname, Len(oldname) - 4) & ".dwg")
                        Catch ex As Exception
                            lastDrwDoc = Globals.g_inventorApplication.Documents.Open(oldpath & Strings.Left(oldname, Len(oldname) - 4) & ".dwg", True)
                        End Try

                        If PFV = PFN - 1 Then
                            PFN = PFN + 1
                            MyPF.ProgressBar1.Maximum = PFN
                        End If
                        PFV = PFV + 1
                        MyPF.ProgressBar1.Value = PFV
                        MyPF.Label1.Text = lastDrwDoc.DisplayName & "  " & PFV & "/" & PFN
                        MyPF.Refresh()
                        lastDrwDoc.SaveAsInventorDWG(Strings.Left(newFullPath, Len(newFullPath) - 4) & ".dwg", True)
                        lastDrwDoc.Close(True)
                        lastDrwDoc = Nothing
                    End If

                    Try
                        lastDrwDoc = Globals.g_inventorApplication.Documents.Open(Strings.Left(newFullPath, Len(newFullPath) - 4) & ".dwg", True)
                        ' The descriptor is found by the old root path, which the copied drawing
                        ' still references.
                        lastDrwDoc.ReferencedDocumentDescriptors.Item(oldpath & oldname).ReferencedFileDescriptor.ReplaceReference(newFullPath)
                        lastDrwDoc.Save()
                    Catch ex As Exception
                        MsgBox("工程图替换错误：" & ex.Message)
                        ' The drawing is saved even after a failed swap, then closed once below.
                        If lastDrwDoc IsNot Nothing Then lastDrwDoc.Save()
                    End Try
                    If lastDrwDoc IsNot Nothing Then lastDrwDoc.Close(True)

                End If

                asmDoc.Save()

            End If

        Finally
            Globals.g_inventorApplication.SilentOperation = False
            MyPF.Close()
        End Try

        NewAsName = asmDoc.FullFileName
        ' After closing, the next statement adds 1 to the root's attributes, setting the ReadOnly
        ' bit (32 becomes 33), which the early-exit check at the top of this method recognizes.
        asmDoc.Close(False)
        '最后将文件改为只读
        SetAttr(NewAsName, GetAttr(NewAsName) + 1)
        ' OK closes a modally shown form and tells the caller NewAsName is set.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
    '************写入参数**********
    Private Sub WriteInPara(oDoc As Inventor.Document)

        ' Writes every key parameter value from DataGridView1 into the matching parameter of oDoc:
        ' all parameters for an assembly, only user parameters for a part, other document types
        ' untouched. Names match after stripping the angle brackets ("<L>" gives "L"). The current
        ' expression is trimmed at its first space as in the Load handler and written only when it
        ' differs; a leading double quote makes the new value quoted too. Parameters missing from
        ' the document are skipped.
        If oDoc.DocumentType = Inventor.DocumentTypeEnum.kAssemblyDocumentObject Then
            Dim oAsmDoc As Inventor.AssemblyDocument = oDoc

            Dim oParam As Inventor.Parameter = Nothing
            Dim i As Integer = 0
            For i = 0 To DataGridView1.Rows.Count - 1
                Try
                    For Each oParam In oAsmDoc.ComponentDefinition.Parameters
                        If oParam.Name = Mid(DataGridView1.Rows(i).Cells(ParaName.Index).Value, 2, Len(DataGridView1.Rows(i).Cells(ParaName.Index).Value) - 2) Then
                            Dim NewStr As String
                            Try
                                ' "150 mm" is compared as "150"; without a space Strings.Left
                                ' throws and the whole expression is used.
                                NewStr = Strings.Left(oParam.Expression, InStr(oParam.Expression, " ") - 1)
                            Catch ex As Exception
                                NewStr = oParam.Expression
                            End Try

                            ' Chr(34) is the double quote; a quoted current expression means a
                            ' text parameter, so the grid value is wrapped in quotes to stay text.
                            If Strings.Left(NewStr, 1) = Chr(34) Then
                                If NewStr <> Chr(34) & DataGridView1.Rows(i).Cells(ParaExpression.Index).Value & Chr(34) Then
                                    oParam.Expression = Chr(34) & DataGridView1.Rows(i).Cells(ParaExpression.Index).Value & Chr(34)
                                End If
                            Else
                                If NewStr <> DataGridView1.Rows(i).Cells(ParaExpression.Index).Value Then
                                    oParam.Expression = DataGridView1.Rows(i).Cells(ParaExpression.Index).Value
                                End If
                            End If
                            ' Stops scanning once the parameter is found.
                            Exit For
                        End If
                    Next
                Catch ex As Exception
                    ' A failure on one parameter is reported and the loop continues with the next
                    ' grid row.
                    MsgBox("写入参数" & oParam.Name & "错误：" & ex.Message)
                End Try
            Next

        ElseIf oDoc.DocumentType = Inventor.DocumentTypeEnum.kPartDocumentObject Then
            Dim oPartDoc As Inventor.PartDocument = oDoc

            Dim oParam As Inventor.Parameter = Nothing
            Dim i As Integer = 0
            For i = 0 To DataGridView1.Rows.Count - 1
                Try
                    ' Same matching and writing as the assembly branch, over user parameters only.
                    For Each oParam In oPartDoc.ComponentDefinition.Parameters.UserParameters
                        If oParam.Name = Mid(DataGridView1.Rows(i).Cells(ParaName.Index).Value, 2, Len(DataGridView1.Rows(i).Cells(ParaName.Index).Value) - 2) Then
                            Dim NewStr As String
                            Try
                                NewStr = Strings.Left(oParam.Expression, InStr(oParam.Expression, " ") - 1)
                            Catch ex As Exception
                                NewStr = oParam.Expression
                            End Try
                            If Strings.Left(NewStr, 1) = Chr(34) Then
                                If NewStr <> Chr(34) & DataGridView1.Rows(i).Cells(ParaExpression.Index).Value & Chr(34) Then
                                    oParam.Expression = Chr(34) & DataGridView1.Rows(i).Cells(ParaExpression.Index).Value & Chr(34)
                                End If
                            Else
                                If NewStr <> DataGridView1.Rows(i).Cells(ParaExpression.Index).Value Then
                                    oParam.Expression = DataGridView1.Rows(i).Cells(ParaExpression.Index).Value
                                End If
                            End If
                            Exit For
                        End If
                    Next
                Catch ex As Exception
                    MsgBox("写入参数" & oParam.Name & "错误：" & ex.Message)
                End Try
            Next

        End If
    End Sub
    '***********重命名参数***********
    Private Sub RefreshPreviews()
        ' Recomputes, for every row whose rule contains "-<", the name preview and, when flagged,
        ' the type template. Rows whose rule lacks "-<" keep their old preview. Errors per row are
        ' shown and the loop continues.
        For i As Integer = 0 To DataGridView2.Rows.Count - 1
            Try
                With DataGridView2.Rows(i)
                    Dim aName As String = .Cells(NameRule.Index).Value

                    If InStr(aName, "-<") <> 0 Then
                        Dim newname As String = GetNewname(.Cells(NameRule.Index).Value)

                        ' Only changed previews are rewritten, so the light green marks show which
                        ' names the latest edit affected; their target's existence is rechecked at
                        ' the same time.
                        If .Cells(NamePreview.Index).Value <> newname & Strings.Right(.Cells(FileName.Index).Value, 4) Then

                            .Cells(NamePreview.Index).Value = newname & Strings.Right(.Cells(FileName.Index).Value, 4)
                            .Cells(NamePreview.Index).Style.BackColor = Color.LightGreen
                            .Cells(HasFile.Index).Value = Has_File(.Cells(FilePath.Index).Value & .Cells(NamePreview.Index).Value)
                            .Cells(HasFile.Index).Style.BackColor = Color.LightGreen
                            If .Cells(HasFile.Index).Value = "有" Then
                                ' Same ReadOnly bit test: attributes 33 give Mod 2 = 1, shown red.
                                If GetAttr(.Cells(FilePath.Index).Value & .Cells(NamePreview.Index).Value) Mod 2 = Microsoft.VisualBasic.FileAttribute.ReadOnly Then
                                    .Cells(HasFile.Index).Style.BackColor = Color.Red
                                Else
                                    .Cells(HasFile.Index).Style.BackColor = .DefaultCellStyle.BackColor
                                End If
                            End If

                        End If

                        ' The TemplateRule cell is tested as a Boolean; the derived template is
                        ' marked red when the row's folder has no file of that name.
                        If .Cells(TemplateRule.Index).Value Then
                            .Cells(TemplateRule.Index).Style.BackColor = Color.Orange
                            .Cells(TypeTemplate.Index).Value = GetTemplateName(.Cells(NameRule.Index).Value, .Cells(FileName.Index).Value)
                            If Dir(.Cells(FilePath.Index).Value & .Cells(TypeTemplate.Index).Value) = "" Then
                                .Cells(TypeTemplate.Index).Style.BackColor = Color.Red
                            Else
                                .Cells(TypeTemplate.Index).Style.BackColor = .DefaultCellStyle.BackColor
                            End If
                        Else
                            .Cells(TypeTemplate.Index).Value = ""
                            .Cells(TemplateRule.Index).Style.BackColor = .DefaultCellStyle.BackColor
                        End If
                    End If

                End With
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        Next
    End Sub

End Class
