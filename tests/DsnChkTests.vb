Imports System.Drawing
Imports System.Reflection

''' <summary>
''' AI审图: the design check of an assembly's structured BOM (DsnChkAss) and of a part
''' (DsnChkPart), each through its button, then the naming and property rules they rest on. The
''' model dsnchk/Asm.iam holds Sub.iam (Clean.ipt, NoDesc.ipt with an empty description), two
''' Clean.ipt and Renamed.ipt (Part Number B-100, and no drawing beside it).
''' </summary>
Public Class DsnChkTests

    ''' <summary>
    ''' Exercises the add-in's design-check forms through a TestHost. Each test opens a model, may
    ''' edit a property with SetProperty before checking, then clicks a ribbon button and reads the
    ''' grid DataGridView2 on the one open form of the expected type. Assembly tests read the
    ''' structured BOM row by row: column values, orange error cells with their tooltips, and a
    ''' yellow cell for a missing drawing. Part tests read the single row's Result text, row colour
    ''' and Comment picture. The 2Time user property is read after a check to see whether a passing
    ''' part check stamped it.
    ''' </summary>
    Private Shared Function Check(Of T As Form)(host As TestHost, button As String) As DataGridView
        ' The click must open exactly one form of type T, or Single throws and fails the test; the
        ' grid is searched through all nested controls of that form.
        host.Click(button)
        Return DirectCast(TestHost.Forms(Of T)().Single().Controls.Find("DataGridView2", True).Single(), DataGridView)
    End Function

    Private Shared Function CheckAssembly(host As TestHost) As DataGridView
        Return Check(Of DALVEVIO.DsnChkAss)(host, "aiDesignCheckAss")
    End Function

    Private Shared Function CheckPart(host As TestHost) As DataGridViewRow
        ' The part form shows the checked part as one row, so only row 0 is read.
        Return Check(Of DALVEVIO.DsnChkPart)(host, "aiDesignCheckPart").Rows(0)
    End Function

    Private Shared Sub Press(grid As DataGridView, button As String)
        ' Buttons are found from the grid's own form, through every nested container, so a helper
        ' needs only the grid the check returned.
        DirectCast(grid.FindForm().Controls.Find(button, True).Single(), Button).PerformClick()
    End Sub

    Private Shared Function Column(grid As DataGridView, name As String) As String()
        Return grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(name).Value)).ToArray()
    End Function

    ''' <summary>Per row, the columns whose cell is orange (an error).</summary>
    Private Shared Function Errors(grid As DataGridView) As String()
        ' Each row becomes the comma-joined names of its orange columns, in column order: a clean
        ' row gives "" and a row with two errors would give "DesC,PartNum"; yellow and other
        ' colours are not counted.
        Return grid.Rows.Cast(Of DataGridViewRow)().Select(
            Function(r) String.Join(",", r.Cells.Cast(Of DataGridViewCell)().Where(Function(c) c.Style.BackColor = Color.Orange).Select(Function(c) c.OwningColumn.Name))).ToArray()
    End Function

    Private Shared Sub SetProperty(host As TestHost, setName As String, name As String, value As String)
        ' Writes into the active document, so it must run before the check button for the form to
        ' see the new value.
        host.App.ActiveDocument.PropertySets.Item(setName).Item(name).Value = value
    End Sub

    Private Shared Function TwoTime(host As TestHost) As String
        Return host.App.ActiveDocument.PropertySets.Item("Inventor User Defined Properties").Item("2Time").Value
    End Function

    <Fact>
    Public Sub Assembly_check_lists_the_structured_BOM_with_its_errors_marked()
        Ui.Run(Sub()
                   Using host As New TestHost("dsnchk/Asm.iam")
                       Dim grid = CheckAssembly(host)

                       ' Rows follow the structured BOM: the top assembly, then Sub.iam with its
                       ' two children, then the top-level Clean.ipt. Its two occurrences merge
                       ' into one row with Qty 2, while the Clean.ipt under Sub keeps its own row,
                       ' numbered 1.1.
                       Assert.Equal({"D:\Work\Asm.iam", "D:\Work\Sub.iam", "D:\Work\Clean.ipt", "D:\Work\NoDesc.ipt", "D:\Work\Clean.ipt", "D:\Work\Renamed.ipt"}, Column(grid, "FileName"))
                       Assert.Equal({"1", "1", "1.1", "1.2", "2", "3"}, Column(grid, "ItemNumber"))
                       Assert.Equal({"1", "1", "1", "1", "2", "1"}, Column(grid, "Qty"))
                       ' Only NoDesc's empty description and Renamed's part number (B-100, which
                       ' is not its file name) are errors; rows 3 and 5 are the ones the filter
                       ' and walk tests below expect.
                       Assert.Equal({"", "", "", "DesC", "", "PartNum"}, Errors(grid))
                       Assert.Equal("零件描述不能为空", grid.Rows(3).Cells("DesC").ToolTipText)
                       Assert.Equal("零件内外号不一致", grid.Rows(5).Cells("PartNum").ToolTipText)
                       Assert.Equal({"有", "有", "有", "有", "有", "无"}, Column(grid, "Drawing"))
                       ' A missing drawing is marked yellow rather than orange, so Errors above
                       ' does not list it as an error.
                       Assert.Equal(Color.Yellow, grid.Rows(5).Cells("Drawing").Style.BackColor)
                       ' The assembly check leaves 2Time empty, switches the level of detail to
                       ' the one named here and shows no message.
                       Assert.Equal("", TwoTime(host))
                       Assert.Equal("简化", host.App.ActiveDocument.LevelOfDetailName)
                       Assert.Empty(host.Dialogs.Messages)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub Assembly_check_filters_and_walks_its_errors_and_a_row_click_selects_the_occurrences()
        Ui.Run(Sub()
                   Using host As New TestHost("dsnchk/Asm.iam")
                       Dim grid = CheckAssembly(host)

                       ' Button8 toggles a filter. The first press leaves only the error rows 3
                       ' and 5 visible, and the second press shows every row again.
                       Press(grid, "Button8")
                       Assert.Equal({3, 5}, grid.Rows.Cast(Of DataGridViewRow)().Where(Function(r) r.Visible).Select(Function(r) r.Index).ToArray())
                       Press(grid, "Button8")
                       Assert.True(grid.Rows.Cast(Of DataGridViewRow)().All(Function(r) r.Visible))

                       grid.CurrentCell = grid.Rows(0).Cells("FileName")
                       ' Starting from row 0, Button13 moves to the next row with an error: first
                       ' 3, then 5. A third press at the last error shows a message instead of
                       ' wrapping round, and Button9 steps back to 3.
                       Press(grid, "Button13")
                       Assert.Equal(3, grid.CurrentCell.RowIndex)
                       Press(grid, "Button13")
                       Assert.Equal(5, grid.CurrentCell.RowIndex)
                       Press(grid, "Button13")
                       Assert.Equal({"已到达最后一行"}, host.Dialogs.Messages)
                       Press(grid, "Button9")
                       Assert.Equal(3, grid.CurrentCell.RowIndex)

                       ' OnCellClick is protected, so reflection calls it to raise CellClick as a
                       ' mouse click would; cell (0, 4) is the top-level Clean.ipt row.
                       Dim click = GetType(DataGridView).GetMethod("OnCellClick", BindingFlags.NonPublic Or BindingFlags.Instance)
                       click.Invoke(grid, {New DataGridViewCellEventArgs(0, 4)})
                       Dim selected = CType(host.App.ActiveDocument.SelectSet, Inventor.ObjectCollection).Cast(Of Inventor.ComponentOccurrence)()
                       ' Clicking that row selects every occurrence of Clean.ipt in the model.
                       ' That means both top-level ones (Clean:1, Clean:2) and the Clean:1 inside
                       ' Sub, which is the only one with a parent occurrence.
                       Assert.Equal({"Clean:1", "Clean:1", "Clean:2"}, selected.Select(Function(o) o.Name).OrderBy(Function(n) n).ToArray())
                       Assert.Single(selected.Where(Function(o) o.ParentOccurrence IsNot Nothing))
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub Part_check_passes_a_clean_part()
        Ui.Run(Sub()
                   Using host As New TestHost("dsnchk/Clean.ipt")
                       Dim row = CheckPart(host)
                       Assert.Equal("核查通过", row.Cells("Result").Value)
                       Assert.NotEqual(Color.Orange, row.DefaultCellStyle.BackColor)
                       ' The Comment cell holds the raw bytes of the pass picture, and its
                       ' formatted value is an Image built from them.
                       Assert.Equal(IO.File.ReadAllBytes("D:\BELRIZO-File\Inventor\files\logo2.png"), row.Cells("Comment").Value)
                       Assert.IsAssignableFrom(Of Image)(row.Cells("Comment").FormattedValue)
                       ' Only a passing part check stamps 2Time; the failing checks below leave it
                       ' empty.
                       Assert.EndsWith("来自Ai助手", TwoTime(host))
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub Part_check_marks_a_plus_in_the_description()
        Ui.Run(Sub()
                   Using host As New TestHost("dsnchk/Clean.ipt")
                       SetProperty(host, "Design Tracking Properties", "Description", "a+b")
                       Dim row = CheckPart(host)
                       ' The part messages end with a space, so the single-rule cases compare
                       ' whole text while the Theory below uses Contains.
                       Assert.Equal("描述中不能有 + ", row.Cells("Result").Value)
                       Assert.Equal(Color.Orange, row.DefaultCellStyle.BackColor)
                       Assert.Equal(IO.File.ReadAllBytes("D:\BELRIZO-File\Inventor\files\wrong.png"), row.Cells("Comment").Value)
                       Assert.Equal("", TwoTime(host))
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub Assembly_check_adds_both_design_check_properties()
        Ui.Run(Sub()
                   Using host As New TestHost("dsnchk/Asm.iam")
                       CheckAssembly(host)
                       Dim checks As Inventor.PropertySet = host.App.ActiveDocument.PropertySets.Item("_设计检查")
                       ' Both properties are created in this set, in this order, by one assembly
                       ' check.
                       Assert.Equal({"_干涉分析", "_合规性检查"}, checks.Cast(Of Inventor.Property)().Select(Function(p) p.Name).ToArray())
                   End Using
               End Sub)
    End Sub

    ''' <summary>
    ''' The write-back (属性反写, a hidden button) writes the cells tagged "M", as an edit made while
    ''' tagging is on leaves them: here 材料型号规格 of the top row and of Clean.ipt's row under Sub.
    ''' </summary>
    <Fact>
    Public Sub Assembly_write_back_writes_the_material_spec_it_lists()
        Ui.Run(Sub()
                   Using host As New TestHost("dsnchk/Asm.iam")
                       Dim grid = CheckAssembly(host)
                       For Each row In {0, 2}
                           ' Tag "M" is what the write-back looks for. Setting Value alone would
                           ' not mark the cell, because tagging is a side effect of an interactive
                           ' edit.
                           grid.Rows(row).Cells("Cailiaoxinghaoguige").Value = "TMY-60X6"
                           grid.Rows(row).Cells("Cailiaoxinghaoguige").Tag = "M"
                       Next
                       ' The button is made visible so that PerformClick acts on it; the queued
                       ' Yes answers the confirmation prompt.
                       grid.FindForm().Controls.Find("YYbutton", True).Single().Visible = True
                       host.Dialogs.Answers.Enqueue(DialogResult.Yes)
                       Press(grid, "YYbutton")

                       Assert.Equal({"是否将修改的内容写入文件数据", "已完成更新，请重新发起检查"}, host.Dialogs.Messages)
                       ' Row 2 is the Clean.ipt under Sub. Its value lands in the Clean.ipt
                       ' document, which every Clean occurrence shares.
                       For Each doc In {host.App.ActiveDocument, host.App.Documents.ItemByName("D:\Work\Clean.ipt")}
                           Assert.Equal("TMY-60X6", doc.PropertySets.Item("Inventor User Defined Properties").Item("材料型号规格").Value)
                       Next
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub Part_check_without_the_failed_picture_still_runs_every_check()
        Ui.Run(Sub()
                   Using host As New TestHost("dsnchk/Clean.ipt")
                       ' With the failure picture gone, the check still fills Result and
                       ' ItemNumber, so a missing picture does not stop the remaining checks.
                       IO.File.Delete("D:\BELRIZO-File\Inventor\files\wrong.png")
                       SetProperty(host, "Design Tracking Properties", "Description", "")
                       Dim row = CheckPart(host)
                       Assert.Contains("描述不能为空", CStr(row.Cells("Result").Value))
                       Assert.Equal(1, row.Cells("ItemNumber").Value)
                   End Using
               End Sub)
    End Sub

    ' ---- the rules: description characters

    <Theory>
    <InlineData("", "描述不能为空")>
    <InlineData(" 铜排", "描述之前不能有空格")>
    <InlineData("铜排 ", "描述之后不能有空格")>
    <InlineData("a%b", "描述中不能有 % ")>
    <InlineData("a…b", "描述中不能有 … ")>
    Public Sub Part_description_characters(description As String, message As String)
        Ui.Run(Sub()
                   Using host As New TestHost("dsnchk/Clean.ipt")
                       SetProperty(host, "Design Tracking Properties", "Description", description)
                       Dim row = CheckPart(host)
                       Assert.Contains(message, CStr(row.Cells("Result").Value))
                       Assert.Equal(Color.Orange, row.DefaultCellStyle.BackColor)
                   End Using
               End Sub)
    End Sub

    <Theory>
    <InlineData("柜体", "")>
    <InlineData("", "描述不能为空")>
    <InlineData(" 柜体", "描述之前不能有空格")>
    <InlineData("柜体 ", "描述之后不能有空格")>
    <InlineData("a+b", "描述中不得包含+")>
    <InlineData("a%b", "描述中不得包含%")>
    <InlineData("a……b", "描述中不得包含……")>
    Public Sub Assembly_description_characters(description As String, message As String)
        ' The assembly rules word their messages differently from the part rules and reject a
        ' double ellipsis. A clean description gives an empty tooltip and no orange cell.
        Ui.Run(Sub()
                   Using host As New TestHost("dsnchk/Asm.iam")
                       SetProperty(host, "Design Tracking Properties", "Description", description)
                       Dim cell = CheckAssembly(host).Rows(0).Cells("DesC")
                       Assert.Equal(message, cell.ToolTipText)
                       Assert.Equal(message <> "", cell.Style.BackColor = Color.Orange)
                   End Using
               End Sub)
    End Sub

    ' ---- the rules: part number against file name

    <Theory>
    <InlineData("Clean", "核查通过")>
    <InlineData("B-100", "零件内外号不一致")>
    <InlineData("clean", "零件内外号不一致")>
    <InlineData("", "零件代号不能为空")>
    <InlineData("Clean ", "零件代号之后不能有空格")>
    Public Sub Part_number_against_file_name(partNumber As String, message As String)
        ' The part number must equal the file name exactly: "clean" fails against Clean.ipt, so
        ' the comparison is case-sensitive. A trailing space gets its own message.
        Ui.Run(Sub()
                   Using host As New TestHost("dsnchk/Clean.ipt")
                       SetProperty(host, "Design Tracking Properties", "Part Number", partNumber)
                       Dim row = CheckPart(host)
                       Assert.Contains(message, CStr(row.Cells("Result").Value))
                       Assert.Equal(message <> "核查通过", row.DefaultCellStyle.BackColor = Color.Orange)
                   End Using
               End Sub)
    End Sub

    <Theory>
    <InlineData("Asm", "")>
    <InlineData("Asm-1", "零件内外号不一致")>
    Public Sub Assembly_part_number_against_file_name(partNumber As String, message As String)
        ' On the assembly row, a mismatched part number is reported in the PartNum cell, with the
        ' same message the part check uses.
        Ui.Run(Sub()
                   Using host As New TestHost("dsnchk/Asm.iam")
                       SetProperty(host, "Design Tracking Properties", "Part Number", partNumber)
                       Dim cell = CheckAssembly(host).Rows(0).Cells("PartNum")
                       Assert.Equal(message, cell.ToolTipText)
                       Assert.Equal(message <> "", cell.Style.BackColor = Color.Orange)
                   End Using
               End Sub)
    End Sub

    ' ---- the rules: a purchased part needs a stock number

    <Theory>
    <InlineData("", "外购件库存编码不能为空")>
    <InlineData("WG-001", "")>
    Public Sub Purchased_assembly_without_stock_number(stockNumber As String, message As String)
        Ui.Run(Sub()
                   Using host As New TestHost("dsnchk/Asm.iam")
                       ' Category 外购件 makes the Stock Number required. A missing stock number is
                       ' reported in the PartNum cell, not in a column of its own.
                       SetProperty(host, "Inventor Document Summary Information", "Category", "外购件")
                       SetProperty(host, "Design Tracking Properties", "Stock Number", stockNumber)
                       Dim cell = CheckAssembly(host).Rows(0).Cells("PartNum")
                       Assert.Equal(message, cell.ToolTipText)
                       Assert.Equal(message <> "", cell.Style.BackColor = Color.Orange)
                   End Using
               End Sub)
    End Sub

End Class
