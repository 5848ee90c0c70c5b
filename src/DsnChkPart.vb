' Runs a set of property checks on the active Inventor part when the form loads and shows the
' outcome as one row in DataGridView2. The Load handler calls CheckSTL only for a part document,
' then renumbers the grid rows from 1. CheckSTL reads four property sets and tests, in this order:
' the category; the part number, against the file name and for edge spaces; the description, for
' emptiness, edge spaces and three forbidden characters; and a list of user-defined properties,
' for emptiness. Each failure turns the row orange, blanks 2Time in the property set with the
' given GUID, adds one to oerrorcountP, replaces or extends the Result text and swaps the picture
' to wrong.png. CellFormatting then turns the stored picture bytes into images for display.
Imports Inventor

Public Class DsnChkPart
    ''' <summary>
    ''' Folder that holds logo2.png and wrong.png. It is joined to the file name by plain
    ''' concatenation, so it must keep its trailing backslash.
    ''' </summary>
    Dim ImgPath As String = "D:\BELRIZO-File\Inventor\files\"
    ''' <summary>
    ''' Count of failed checks, public so other code can read it. Each failed check adds one, so a
    ''' single part can add several. Nothing in this class resets it; it is 0 only when the form
    ''' object is created.
    ''' </summary>
    Public oerrorcountP As Integer = 0
    Private Sub DsnChkP_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Only part documents are checked. For any other document type the handler returns at once
        ' and no row is added.
        If g_inventorApplication.ActiveDocument.DocumentType = DocumentTypeEnum.kPartDocumentObject Then
            Dim oPartDoc As PartDocument
            oPartDoc = g_inventorApplication.ActiveDocument
            CheckSTL(oPartDoc)
            '序号
            For i = 0 To DataGridView2.Rows.Count - 1
                ' Overwrites the number CheckSTL wrote: Rows.Add returns a 0-based index, so the
                ' first row gets 0 there and 1 here.
                DataGridView2.Rows(i).Cells(ItemNumber.Index).Value = i + 1
            Next
        Else
            Exit Sub
        End If
    End Sub


    ''' <summary>
    ''' Adds one grid row and fills it from every check on oDoc. The row starts as a pass, with the
    ''' pass text and logo2.png, and each failing check overwrites its colour, text and picture.
    ''' </summary>
    Private Sub CheckSTL(oDoc As PartDocument)
        '增加行
        Dim nRow As Integer
        nRow = DataGridView2.Rows.Add()
        Dim Row As DataGridViewRow = DataGridView2.Rows(nRow)
        Row.Cells(ItemNumber.Index).Value = nRow
        Row.Cells(Content.Index).Value = "文件格式核查"
        Row.Cells(Result.Index).Value = "核查通过"
        ' Typed handle to the picture cell; every check writes its image through it.
        Dim Comment2 As DataGridViewImageCell = Row.Cells(Comment.Index)
        Dim dtProps As Inventor.PropertySet
        Dim dsProps As Inventor.PropertySet
        Dim idProps As Inventor.PropertySet
        Dim useProps As Inventor.PropertySet

        Try
            ' Read failures are ignored here and in every check below. A missing image file leaves
            ' the cell with its earlier content instead of stopping the checks.
            Comment2.Value = System.IO.File.ReadAllBytes(ImgPath & "logo2.png")
        Catch ex As Exception
        End Try
        Row.Height = 160
        ' These lookups by set name are not inside a Try. If one throws, the exception leaves
        ' CheckSTL and the Load handler after the row has already been added with the pass text.
        dtProps = oDoc.PropertySets.Item("Design Tracking Properties")
        dsProps = oDoc.PropertySets.Item("Inventor Summary Information")
        idProps = oDoc.PropertySets.Item("Inventor Document Summary Information")
        useProps = oDoc.PropertySets.Item("Inventor User Defined Properties")
        '物料种类
        If idProps.Item("Category").Value = "" Then
            ' Like the part number, description and 材料 tests, this test has no Try around the
            ' property lookup, so a lookup that throws ends the method at this point.
            Row.DefaultCellStyle.BackColor = System.Drawing.Color.Orange
            ' Every failing branch repeats this write, so any single failure is enough to leave
            ' 2Time blank.
            oDoc.PropertySets.Item("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}").Item("2Time").Value = ""
            oerrorcountP = oerrorcountP + 1
            ' Some checks replace the Result text and others append to it (or replace the pass
            ' text when they are the first to fail). When several checks fail, only the text from
            ' the last replacing check survives, followed by anything appended after it.
            Row.Cells(Result.Index).Value = "物料种类不能为空"
            Try
                Comment2.Value = System.IO.File.ReadAllBytes(ImgPath & "wrong.png")
            Catch ex As Exception
            End Try
        End If
        '零件代号与零件文件名是否一致
        If dtProps.Item("Part Number").Value = "" Then
            ' An empty part number reports only this message. The file-name and edge-space tests
            ' in the Else branch run only on a non-empty value.
            Row.DefaultCellStyle.BackColor = System.Drawing.Color.Orange
            oDoc.PropertySets.Item("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}").Item("2Time").Value = ""
            oerrorcountP = oerrorcountP + 1
            Row.Cells(Result.Index).Value = "零件代号不能为空"
            Try
                Comment2.Value = System.IO.File.ReadAllBytes(ImgPath & "wrong.png")
            Catch ex As Exception
            End Try
        Else
            ' Any exception in the name comparison is swallowed, so in that case this test reports
            ' neither a pass nor a mismatch.
            Try
                Dim sPartNumber As String
                sPartNumber = dtProps.Item("Part Number").Value
                Dim Partname1, name1 As String
                ' Keeps everything after the last backslash. For C:\a\P-01.ipt, Len is 13 and
                ' InStrRev gives 5, so Right keeps 8 characters: P-01.ipt.
                Partname1 = Microsoft.VisualBasic.Right(oDoc.FullFileName, Len(oDoc.FullFileName) - InStrRev(oDoc.FullFileName, "\"))
                ' Drops the last four characters, which fits a dot plus a three-letter extension:
                ' P-01.ipt becomes P-01. An unsaved document has an empty FullFileName, so Left
                ' gets a length of -4 and throws, and the catch skips the test.
                name1 = Microsoft.VisualBasic.Left(Partname1, Len(Partname1) - 4)
                ' Any difference fails here, trailing spaces included. A part number of "P-01 "
                ' therefore counts once here and once more in the trailing-space test below.
                If name1 <> sPartNumber Then
                    Row.DefaultCellStyle.BackColor = System.Drawing.Color.Orange
                    oDoc.PropertySets.Item("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}").Item("2Time").Value = ""
                    oerrorcountP = oerrorcountP + 1
                    Row.Cells(Result.Index).Value = "零件内外号不一致"
                    Try
                        Comment2.Value = System.IO.File.ReadAllBytes(ImgPath & "wrong.png")
                    Catch ex As Exception
                    End Try
                End If
            Catch ex As Exception
            End Try


            '零件代号前后不能有空格
            If Microsoft.VisualBasic.Right(oDoc.PropertySets.Item("Design Tracking Properties").Item("Part Number").Value, 1) = " " Then
                ' Right(…, 1) looks only at the last character. A value of one single space passes
                ' the empty test and fails both this test and the leading-space test.
                Row.DefaultCellStyle.BackColor = System.Drawing.Color.Orange
                oDoc.PropertySets.Item("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}").Item("2Time").Value = ""
                oerrorcountP = oerrorcountP + 1
                ' Unlike the checks that follow, this one joins its message straight onto earlier
                ' text, with no " & " separator between them.
                Row.Cells(Result.Index).Value = If(Row.Cells(Result.Index).Value = "核查通过", "", Row.Cells(Result.Index).Value) & "零件代号之后不能有空格"
                Try
                    Comment2.Value = System.IO.File.ReadAllBytes(ImgPath & "wrong.png")
                Catch ex As Exception
                End Try
            End If
            If Microsoft.VisualBasic.Left(oDoc.PropertySets.Item("Design Tracking Properties").Item("Part Number").Value, 1) = " " Then
                Row.DefaultCellStyle.BackColor = System.Drawing.Color.Orange
                oDoc.PropertySets.Item("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}").Item("2Time").Value = ""
                oerrorcountP = oerrorcountP + 1
                ' If the mismatch test already wrote 零件内外号不一致, the text becomes 零件内外号不一致 &
                ' 零件代号之前不能有空格. After a pass it is this message alone.
                Row.Cells(Result.Index).Value = If(Row.Cells(Result.Index).Value = "核查通过", "", Row.Cells(Result.Index).Value & " & ") & "零件代号之前不能有空格"
                Try
                    Comment2.Value = System.IO.File.ReadAllBytes(ImgPath & "wrong.png")
                Catch ex As Exception
                End Try
            End If
        End If


        '描述检查
        If dtProps.Item("Description").Value = "" Then
            ' Emptiness is tested first. The space and character tests in the Else branch run only
            ' on a non-empty description.
            Row.DefaultCellStyle.BackColor = System.Drawing.Color.Orange
            oDoc.PropertySets.Item("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}").Item("2Time").Value = ""
            oerrorcountP = oerrorcountP + 1
            Row.Cells(Result.Index).Value = If(Row.Cells(Result.Index).Value = "核查通过", "", Row.Cells(Result.Index).Value & " & ") & "描述不能为空"
            Try
                Comment2.Value = System.IO.File.ReadAllBytes(ImgPath & "wrong.png")
            Catch ex As Exception
            End Try
        Else
            '描述前后不能有空格
            If Microsoft.VisualBasic.Right(oDoc.PropertySets.Item("Design Tracking Properties").Item("Description").Value, 1) = " " Then
                Row.DefaultCellStyle.BackColor = System.Drawing.Color.Orange
                oDoc.PropertySets.Item("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}").Item("2Time").Value = ""
                oerrorcountP = oerrorcountP + 1
                Row.Cells(Result.Index).Value = If(Row.Cells(Result.Index).Value = "核查通过", "", Row.Cells(Result.Index).Value & " & ") & "描述之后不能有空格"
                Try
                    Comment2.Value = System.IO.File.ReadAllBytes(ImgPath & "wrong.png")
                Catch ex As Exception
                End Try
            End If
            If Microsoft.VisualBasic.Left(oDoc.PropertySets.Item("Design Tracking Properties").Item("Description").Value, 1) = " " Then
                Row.DefaultCellStyle.BackColor = System.Drawing.Color.Orange
                oDoc.PropertySets.Item("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}").Item("2Time").Value = ""
                oerrorcountP = oerrorcountP + 1
                Row.Cells(Result.Index).Value = If(Row.Cells(Result.Index).Value = "核查通过", "", Row.Cells(Result.Index).Value & " & ") & "描述之前不能有空格"
                Try
                    Comment2.Value = System.IO.File.ReadAllBytes(ImgPath & "wrong.png")
                Catch ex As Exception
                End Try
            End If
            '描述里不能出现+号和%号和…
            If InStr(dtProps.Item("Description").Value, "+") Then
                ' InStr returns the 1-based position, or 0 when the character is absent, and If
                ' treats any nonzero value as True. For A+B it returns 2 and the part fails. These
                ' three tests replace the text, so any space messages written just above are
                ' discarded.
                Row.DefaultCellStyle.BackColor = System.Drawing.Color.Orange
                oDoc.PropertySets.Item("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}").Item("2Time").Value = ""
                oerrorcountP = oerrorcountP + 1
                Row.Cells(Result.Index).Value = "描述中不能有 + "
                Try
                    Comment2.Value = System.IO.File.ReadAllBytes(ImgPath & "wrong.png")
                Catch ex As Exception
                End Try
            End If
            If InStr(dtProps.Item("Description").Value, "%") Then
                Row.DefaultCellStyle.BackColor = System.Drawing.Color.Orange
                oDoc.PropertySets.Item("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}").Item("2Time").Value = ""
                oerrorcountP = oerrorcountP + 1
                Row.Cells(Result.Index).Value = "描述中不能有 % "
                Try
                    Comment2.Value = System.IO.File.ReadAllBytes(ImgPath & "wrong.png")
                Catch ex As Exception
                End Try
            End If
            ' The test looks for the single ellipsis character, not three dots, so a...b passes
            ' it.
            If InStr(dtProps.Item("Description").Value, "…") Then
                Row.DefaultCellStyle.BackColor = System.Drawing.Color.Orange
                oDoc.PropertySets.Item("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}").Item("2Time").Value = ""
                oerrorcountP = oerrorcountP + 1
                Row.Cells(Result.Index).Value = "描述中不能有 … "
                Try
                    Comment2.Value = System.IO.File.ReadAllBytes(ImgPath & "wrong.png")
                Catch ex As Exception
                End Try
            End If

        End If


        '材料
        If useProps.Item("材料").Value = "" Then
            ' The 材料 test has no Try. The 材料型号规格 test below swallows any exception silently, and
            ' the remaining tests show a message box naming the property and then go on.
            Row.DefaultCellStyle.BackColor = System.Drawing.Color.Orange
            oDoc.PropertySets.Item("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}").Item("2Time").Value = ""
            oerrorcountP = oerrorcountP + 1
            Row.Cells(Result.Index).Value = "材料不能为空"
            Try
                Comment2.Value = System.IO.File.ReadAllBytes(ImgPath & "wrong.png")
            Catch ex As Exception
            End Try
        End If
        Try
            If useProps.Item("材料型号规格").Value = "" Then
                Row.DefaultCellStyle.BackColor = System.Drawing.Color.Orange
                oDoc.PropertySets.Item("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}").Item("2Time").Value = ""
                oerrorcountP = oerrorcountP + 1
                Row.Cells(Result.Index).Value = "材料型号规格不能为空"
                Try
                    Comment2.Value = System.IO.File.ReadAllBytes(ImgPath & "wrong.png")
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
        End Try
        '用量
        Try
            ' The message box appears only when reading the property throws, not when the value is
            ' empty. Each property has its own Try, so one failed lookup does not stop the others.
            If useProps.Item("用量").Value = "" Then
                Row.DefaultCellStyle.BackColor = System.Drawing.Color.Orange
                oDoc.PropertySets.Item("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}").Item("2Time").Value = ""
                oerrorcountP = oerrorcountP + 1
                Row.Cells(Result.Index).Value = "自定义特性中用量不能为空"
                Try
                    Comment2.Value = System.IO.File.ReadAllBytes(ImgPath & "wrong.png")
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
            MsgBox("请检查自定义特性 用量 ")
        End Try
        '重量
        Try
            If useProps.Item("重量").Value = "" Then
                Row.DefaultCellStyle.BackColor = System.Drawing.Color.Orange
                oDoc.PropertySets.Item("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}").Item("2Time").Value = ""
                oerrorcountP = oerrorcountP + 1
                Row.Cells(Result.Index).Value = "自定义特性中重量不能为空"
                Try
                    Comment2.Value = System.IO.File.ReadAllBytes(ImgPath & "wrong.png")
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
            MsgBox("请检查自定义特性 重量 ")
        End Try

        '展开长
        Try
            If useProps.Item("展开长").Value = "" Then
                Row.DefaultCellStyle.BackColor = System.Drawing.Color.Orange
                oDoc.PropertySets.Item("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}").Item("2Time").Value = ""
                oerrorcountP = oerrorcountP + 1
                Row.Cells(Result.Index).Value = "自定义特性中展开长不能为空"
                Try
                    Comment2.Value = System.IO.File.ReadAllBytes(ImgPath & "wrong.png")
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
            MsgBox("请检查自定义特性 展开长 ")
        End Try
        '展开宽
        Try
            If useProps.Item("展开宽").Value = "" Then
                Row.DefaultCellStyle.BackColor = System.Drawing.Color.Orange
                oDoc.PropertySets.Item("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}").Item("2Time").Value = ""
                oerrorcountP = oerrorcountP + 1
                Row.Cells(Result.Index).Value = "自定义特性中展开宽不能为空"
                Try
                    Comment2.Value = System.IO.File.ReadAllBytes(ImgPath & "wrong.png")
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
            MsgBox("请检查自定义特性 展开宽 ")
        End Try
        '展开尺寸
        Try
            If useProps.Item("展开尺寸").Value = "" Then
                Row.DefaultCellStyle.BackColor = System.Drawing.Color.Orange
                oDoc.PropertySets.Item("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}").Item("2Time").Value = ""
                oerrorcountP = oerrorcountP + 1
                Row.Cells(Result.Index).Value = "自定义特性中展开尺寸不能为空"
                Try
                    Comment2.Value = System.IO.File.ReadAllBytes(ImgPath & "wrong.png")
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
            MsgBox("请检查自定义特性 展开尺寸 ")
        End Try
        '长度
        Try
            If useProps.Item("长度").Value = "" Then
                Row.DefaultCellStyle.BackColor = System.Drawing.Color.Orange
                oDoc.PropertySets.Item("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}").Item("2Time").Value = ""
                oerrorcountP = oerrorcountP + 1
                Row.Cells(Result.Index).Value = "自定义特性中长度不能为空"
                Try
                    Comment2.Value = System.IO.File.ReadAllBytes(ImgPath & "wrong.png")
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
            MsgBox("请检查自定义特性 长度 ")
        End Try
        '宽度
        Try
            If useProps.Item("宽度").Value = "" Then
                Row.DefaultCellStyle.BackColor = System.Drawing.Color.Orange
                oDoc.PropertySets.Item("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}").Item("2Time").Value = ""
                oerrorcountP = oerrorcountP + 1
                Row.Cells(Result.Index).Value = "自定义特性中宽度不能为空"
                Try
                    Comment2.Value = System.IO.File.ReadAllBytes(ImgPath & "wrong.png")
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
            MsgBox("请检查自定义特性 宽度 ")
        End Try
        '高度
        Try
            If useProps.Item("高度").Value = "" Then
                Row.DefaultCellStyle.BackColor = System.Drawing.Color.Orange
                oDoc.PropertySets.Item("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}").Item("2Time").Value = ""
                oerrorcountP = oerrorcountP + 1
                Row.Cells(Result.Index).Value = "自定义特性中高度不能为空"
                Try
                    Comment2.Value = System.IO.File.ReadAllBytes(ImgPath & "wrong.png")
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
            MsgBox("请检查自定义特性 高度 ")
        End Try
        '外形尺寸
        Try
            ' Last check. Because it replaces the text, the row shows only this message whenever
            ' this property is empty, whatever failed before.
            If useProps.Item("外形尺寸").Value = "" Then
                Row.DefaultCellStyle.BackColor = System.Drawing.Color.Orange
                oDoc.PropertySets.Item("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}").Item("2Time").Value = ""
                oerrorcountP = oerrorcountP + 1
                Row.Cells(Result.Index).Value = "自定义特性中外形尺寸不能为空"
                Try
                    Comment2.Value = System.IO.File.ReadAllBytes(ImgPath & "wrong.png")
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
            MsgBox("请检查自定义特性 外形尺寸 ")
        End Try
    End Sub

    ''' <summary>
    ''' The picture cells hold the image file's bytes. Mono's grid does not turn bytes into an
    ''' image itself (it throws when it paints the cell), so they are converted here the way the
    ''' grid does it on Windows, with ImageConverter.
    ''' </summary>
    Private Sub DataGridView2_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles DataGridView2.CellFormatting
        ' Values that are not byte arrays pass through unchanged.
        If TypeOf e.Value Is Byte() Then
            ' The stored value stays a byte array, so a new Image is created each time the event
            ' fires for the cell.
            e.Value = New System.Drawing.ImageConverter().ConvertFrom(e.Value)
            e.FormattingApplied = True
        End If
    End Sub
End Class
