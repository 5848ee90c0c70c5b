Imports System.IO
Imports System.Reflection
Imports Inventor

''' <summary>
''' 全局参数 opens AutoDesign on the active assembly; 全部执行 writes renamed copies with the
''' new key parameter values. The model: CAB-A-600.iam (rule CAB-&lt;Type&gt;-&lt;W&gt;, key parameters
''' Type, W and 门) holding SIDE-A-600.ipt (rule SIDE-&lt;Type&gt;-&lt;W&gt;) and Door.ipt (no rule); SIDE-B-00.ipt
''' is the type template for Type B.
''' </summary>
Public Class AllParaTests

    ''' <summary>
    ''' Clicks the ribbon command and returns the AutoDesign form it opened. Disposed forms are
    ''' skipped because a form closed during its own Load can still be listed, and Single fails the
    ''' test if zero or more than one live form remains.
    ''' </summary>
    Private Shared Function Open(host As TestHost) As DALVEVIO.AutoDesign
        host.Click("ALLPrar")
        Return TestHost.Forms(Of DALVEVIO.AutoDesign)().Single(Function(f) Not f.IsDisposed)
    End Function

    Private Shared Function Grid(f As Form, name As String) As DataGridView
        ' Find with True searches nested containers as well, so the grid can sit inside panels.
        ' Single fails if the name is missing or used twice.
        Return CType(f.Controls.Find(name, True).Single(), DataGridView)
    End Function

    ''' <summary>The value of the key parameter's row (its name in angle brackets) in the parameter grid.</summary>
    Private Shared Function KeyRow(f As Form, name As String) As DataGridViewRow
        ' Rows are matched on the ParaName text with the name in angle brackets, so "W" finds the
        ' "<W>" row. A missing or duplicated key parameter makes Single throw here.
        Return Grid(f, "DataGridView1").Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells("ParaName").Value) = "<" & name & ">")
    End Function

    Private Shared Sub RunAll(f As Form)
        ' PerformClick runs the button's Click handler synchronously, so when it returns the whole
        ' run has finished and the assertions can read its results.
        CType(f.Controls.Find("Button2", True).Single(), Button).PerformClick()
    End Sub

    Private Shared Function Part(path As String) As PartDocument
        ' Opens the file through a new Application object instead of host.App, the same way
        ' References does for assemblies.
        Return CType(New Inventor.Application().Documents.Open(path), PartDocument)
    End Function

    Private Shared Function Files() As String()
        Return Directory.GetFiles(".").Select(Function(p) System.IO.Path.GetFileName(p)).Where(Function(n) n.StartsWith("D:\Work\")).OrderBy(Function(n) n).ToArray()
    End Function

    <Fact>
    Public Sub RunAll_writes_renamed_copies_with_the_new_values()
        Ui.Run(Sub()
                   Using host As New TestHost("design/CAB-A-600.iam")
                       Dim f As DALVEVIO.AutoDesign = Open(host)
                       ' W changes from 600 to 800, so the rules give CAB-A-800 and SIDE-A-800,
                       ' while Door.ipt has no rule and keeps its name.
                       KeyRow(f, "W").Cells("ParaExpression").Value = "800"
                       RunAll(f)

                       ' An empty message list means the name check passed and no save or replace
                       ' error was reported.
                       Assert.Empty(host.Dialogs.Messages)
                       Assert.True(System.IO.File.GetAttributes("D:\Work\CAB-A-800.iam").HasFlag(FileAttributes.ReadOnly))
                       Dim cab As AssemblyDocument = New Inventor.Application().Documents.Open("D:\Work\CAB-A-800.iam")
                       ' The expression was 800 mm, but the value reads 80.0 because Inventor
                       ' stores lengths in cm. The 6 is the number of decimal places compared.
                       Assert.Equal(80.0, CDbl(cab.ComponentDefinition.Parameters("W").Value), 6)
                       Assert.Equal("CAB-A-800", cab.PropertySets("Design Tracking Properties")("Part Number").Value)
                       ' The new assembly refers to the renamed side copy and to Door.ipt under
                       ' its old name, in that order.
                       Assert.Equal({"D:\Work\SIDE-A-800.ipt", "D:\Work\Door.ipt"}, cab.ReferencedDocuments.Cast(Of Document)().Select(Function(d) d.FullFileName))

                       Dim side As PartDocument = Part("D:\Work\SIDE-A-800.ipt")
                       Assert.Equal(80.0, CDbl(side.ComponentDefinition.Parameters("W").Value), 6)
                       Assert.Equal("SIDE-A-800", side.PropertySets("Design Tracking Properties")("Part Number").Value)
                       ' Door.ipt keeps its name yet still gets W = 80 cm, so a part without a
                       ' rule is changed in place.
                       Assert.Equal(80.0, CDbl(Part("D:\Work\Door.ipt").ComponentDefinition.Parameters("W").Value), 6)
                       ' The source side part still reads 60 cm, which shows its new values went
                       ' into the copy and the original is untouched.
                       Assert.Equal(60.0, CDbl(Part("D:\Work\SIDE-A-600.ipt").ComponentDefinition.Parameters("W").Value), 6)

                       ' The progress form was shown, moved on, and closed at the end.
                       Dim progress As Object = GetType(DALVEVIO.AutoDesign).GetField("MyPF", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
                       ' The bar is reached through the private field _ProgressBar1 of the
                       ' progress form held in MyPF, because neither is public.
                       Dim bar As ProgressBar = progress.GetType().GetField("_ProgressBar1", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(progress)
                       Assert.True(CType(progress, Form).IsDisposed AndAlso bar.Value > 0)
                       ' Silent operation must be switched off again once the run is over.
                       Assert.False(host.App.SilentOperation)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub Load_lists_the_key_parameters_and_previews_names_from_the_rules()
        Ui.Run(Sub()
                   Using host As New TestHost("design/CAB-A-600.iam")
                       Dim f As DALVEVIO.AutoDesign = Open(host)
                       ' Opening the form has switched the active assembly's level of detail to
                       ' 主要.
                       Assert.Equal("主要", CType(host.App.ActiveDocument, AssemblyDocument).LevelOfDetailName)

                       Dim rows = Grid(f, "DataGridView1").Rows.Cast(Of DataGridViewRow)()
                       ' Each row is name in angle brackets, expression and unit. Type is Text, W
                       ' is in mm and 门 is Boolean, listed in the order Type, W, 门.
                       Assert.Equal({"<Type> A Text", "<W> 600 mm", "<门> True Boolean"}, rows.Select(Function(r) r.Cells("ParaName").Value & " " & r.Cells("ParaExpression").Value & " " & r.Cells("UnitS").Value))
                       ' The Type cell is a combo box whose choices are A and B.
                       Assert.Equal({"A", "B"}, CType(KeyRow(f, "Type").Cells("ParaExpression"), DataGridViewComboBoxCell).Items.Cast(Of Object)())
                       Assert.Equal({"600", "800"}, CType(KeyRow(f, "W").Cells("ParaExpression"), DataGridViewComboBoxCell).Items.Cast(Of Object)())
                       Assert.Equal({"True", "False"}, CType(KeyRow(f, "门").Cells("ParaExpression"), DataGridViewComboBoxCell).Items.Cast(Of Object)())

                       Dim files = Grid(f, "DataGridView2").Rows.Cast(Of DataGridViewRow)()
                       ' Before any edit the preview equals each file's current name, since the
                       ' key values have not changed yet. The rows run assembly, side part, door.
                       Assert.Equal({"CAB-A-600.iam CAB-A-600.iam", "SIDE-A-600.ipt SIDE-A-600.ipt", "Door.ipt Door.ipt"},
                                    files.Select(Function(r) r.Cells("FileName").Value & " " & r.Cells("NamePreview").Value))
                   End Using
               End Sub)
    End Sub

    ''' <summary>A part marked Parameterized Template whose Text token changes starts from the type template.</summary>
    <Fact>
    Public Sub A_changed_type_copies_the_type_template()
        Ui.Run(Sub()
                   Using host As New TestHost("design/CAB-A-600.iam")
                       ' The flag is set on the open side part before the form loads, so the form
                       ' sees the part as a template-driven part.
                       host.App.Documents.ItemByName("D:\Work\SIDE-A-600.ipt").PropertySets("Design Tracking Properties")("Parameterized Template").Value = True
                       Dim f As DALVEVIO.AutoDesign = Open(host)
                       KeyRow(f, "Type").Cells("ParaExpression").Value = "B"
                       ' Changing both Type and W gives the new names CAB-B-800 and SIDE-B-800.
                       KeyRow(f, "W").Cells("ParaExpression").Value = "800"
                       RunAll(f)

                       Assert.Empty(host.Dialogs.Messages)
                       ' Row 1 is the side part, following the row order shown in the load test.
                       ' Its TypeTemplate cell names the Type B template.
                       Assert.Equal("SIDE-B-00.ipt", Grid(f, "DataGridView2").Rows(1).Cells("TypeTemplate").Value)
                       Dim cab As AssemblyDocument = New Inventor.Application().Documents.Open("D:\Work\CAB-B-800.iam")
                       Assert.Equal("D:\Work\SIDE-B-800.ipt", cab.ReferencedDocuments(1).FullFileName)
                       Dim side As PartDocument = Part("D:\Work\SIDE-B-800.ipt")
                       ' This Subject value comes from the template, which shows the copy was made
                       ' from SIDE-B-00 and not from SIDE-A-600.
                       Assert.Equal("B型侧板模板", side.PropertySets("Inventor Summary Information")("Subject").Value)
                       ' W is rounded to 6 places before CStr, so a stored 80 cm compares as "80".
                       Assert.Equal({"B", "80"}, {CStr(side.ComponentDefinition.Parameters("Type").Value), CStr(Math.Round(CDbl(side.ComponentDefinition.Parameters("W").Value), 6))})
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub Mistakes_stop_with_a_message_before_anything_is_written()
        Ui.Run(Sub()
                   Using host As New TestHost("design/CAB-A-600.iam")
                       ' File contents are captured before the run so they can be compared with
                       ' the contents afterwards.
                       Dim before = Files().Select(Function(n) System.IO.File.ReadAllText(n)).ToArray()
                       ' The rule is given the token <X>, which names no key parameter, so the
                       ' side part's preview keeps an unmatched token.
                       host.App.Documents.ItemByName("D:\Work\SIDE-A-600.ipt").PropertySets("Design Tracking Properties")("Manufacturer").Value = "SIDE-<Type>-<X>"
                       Dim f As DALVEVIO.AutoDesign = Open(host)
                       KeyRow(f, "W").Cells("ParaExpression").Value = "800"
                       RunAll(f)
                       Assert.Equal({"名称预览中有未匹配的参数，请调整后重试。"}, host.Dialogs.Messages)
                       ' The run stopped at the check, so every captured file still has its
                       ' earlier contents.
                       Assert.Equal(before, Files().Select(Function(n) System.IO.File.ReadAllText(n)))
                   End Using
                   ' A fresh host starts again from the unmodified assembly.
                   Using host As New TestHost("design/CAB-A-600.iam")
                       For Each p As Parameter In CType(host.App.ActiveDocument, AssemblyDocument).ComponentDefinition.Parameters
                           ' Clearing IsKey on every parameter leaves the assembly with no key
                           ' parameters.
                           p.IsKey = False
                       Next
                       ' The command is clicked directly instead of calling Open, because the form
                       ' closes itself in Load and Open's Single would find no live form.
                       host.Click("ALLPrar")
                       Assert.Equal({"当前部件中没有关键参数，无法执行参数化。"}, host.Dialogs.Messages)
                       ' Closed in its Load (Mono disposes it but leaves it in OpenForms).
                       Assert.True(TestHost.Forms(Of DALVEVIO.AutoDesign)().All(Function(f) f.IsDisposed))
                   End Using
               End Sub)
    End Sub

    ''' <summary>The run ended: Inventor's dialogs are on again and the progress form is closed.</summary>
    Private Shared Sub AssertEnded(host As TestHost, f As DALVEVIO.AutoDesign)
        Assert.False(host.App.SilentOperation)
        ' Reads the same private MyPF field that the first test reads.
        Dim progress As Form = GetType(DALVEVIO.AutoDesign).GetField("MyPF", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
        Assert.True(progress.IsDisposed)
    End Sub

    ''' <summary>The files that the assembly saved at path references.</summary>
    Private Shared Function References(path As String) As String()
        Dim cab As AssemblyDocument = New Inventor.Application().Documents.Open(path)
        ' The file names of the documents that the freshly opened assembly references.
        Return cab.ReferencedDocuments.Cast(Of Document)().Select(Function(d) d.FullFileName).ToArray()
    End Function

    ''' <summary>The assembly's new name is a file that another program holds open.</summary>
    <Fact>
    Public Sub A_locked_new_assembly_name_stops_the_run_and_leaves_the_original_as_it_was()
        Ui.Run(Sub()
                   Using host As New TestHost("design/CAB-A-600.iam")
                       Dim f As DALVEVIO.AutoDesign = Open(host)
                       KeyRow(f, "W").Cells("ParaExpression").Value = "800"
                       ' FileMode.Create makes the target file, and FileShare.None keeps any other
                       ' open out of it until the Using block ends, which is after RunAll returns.
                       Using New FileStream("D:\Work\CAB-A-800.iam", FileMode.Create, FileAccess.ReadWrite, FileShare.None)
                           RunAll(f)
                       End Using

                       Assert.StartsWith("部件另存错误：", host.Dialogs.Messages.Single())
                       ' The original assembly was not marked read-only and still references the
                       ' old parts.
                       Assert.False(System.IO.File.GetAttributes("D:\Work\CAB-A-600.iam").HasFlag(FileAttributes.ReadOnly))
                       Assert.Equal({"D:\Work\SIDE-A-600.ipt", "D:\Work\Door.ipt"}, References("D:\Work\CAB-A-600.iam"))
                       ' No side copy exists either, so the assembly save-as comes before the part
                       ' copies and its failure stops the run.
                       Assert.False(System.IO.File.Exists("D:\Work\SIDE-A-800.ipt"))
                       AssertEnded(host, f)
                   End Using
               End Sub)
    End Sub

    ''' <summary>A folder has the part's new name, so its copy cannot be written; the other files are still done.</summary>
    <Fact>
    Public Sub A_part_whose_copy_cannot_be_written_keeps_its_file_and_the_run_goes_on()
        Ui.Run(Sub()
                   Using host As New TestHost("design/CAB-A-600.iam")
                       ' A folder at the copy's path blocks the file that would be written there.
                       Directory.CreateDirectory("D:\Work\SIDE-A-800.ipt")
                       Dim f As DALVEVIO.AutoDesign = Open(host)
                       KeyRow(f, "W").Cells("ParaExpression").Value = "800"
                       RunAll(f)

                       ' Single shows that exactly one error was reported, so the other files went
                       ' through.
                       Assert.StartsWith("替换文件错误：", host.Dialogs.Messages.Single())
                       Assert.True(System.IO.File.GetAttributes("D:\Work\CAB-A-800.iam").HasFlag(FileAttributes.ReadOnly))
                       ' The new assembly was saved but still points at SIDE-A-600.ipt, because
                       ' replacing that reference failed.
                       Assert.Equal({"D:\Work\SIDE-A-600.ipt", "D:\Work\Door.ipt"}, References("D:\Work\CAB-A-800.iam"))
                       ' Door.ipt was still updated after the failed side part.
                       Assert.Equal(80.0, CDbl(Part("D:\Work\Door.ipt").ComponentDefinition.Parameters("W").Value), 6)
                       AssertEnded(host, f)
                   End Using
               End Sub)
    End Sub

    ''' <summary>The part's new name is a file that another program holds open, so it cannot be loaded.</summary>
    <Fact>
    Public Sub A_run_ended_by_an_error_turns_silent_operation_off_and_closes_the_progress_form()
        Ui.Run(Sub()
                   Using host As New TestHost("design/CAB-A-600.iam")
                       Dim f As DALVEVIO.AutoDesign = Open(host)
                       KeyRow(f, "W").Cells("ParaExpression").Value = "800"
                       Using New FileStream("D:\Work\SIDE-A-800.ipt", FileMode.Create, FileAccess.ReadWrite, FileShare.None)
                           ' The lock makes the run throw out of PerformClick. ThrowsAny accepts
                           ' an exception of any type.
                           Assert.ThrowsAny(Of Exception)(Sub() RunAll(f))
                       End Using
                       ' Even though the run ended with an exception, silent mode is off and the
                       ' progress form is closed.
                       AssertEnded(host, f)
                   End Using
               End Sub)
    End Sub

End Class
