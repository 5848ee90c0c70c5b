Imports Inventor

''' <summary>
''' 文件重命名 gives each busbar part of the assembly the prefix and a three-digit number (or
''' the ERP's own number for it) on the company database's stand-in (stubs/erp, started by test.sh).
''' The code puts a renamed file beside the part's folder, so under Mono it is the file
''' "work\A12.345.6005.ipt" next to the working folder.
''' </summary>
Public Class RenameFileTests

    ''' <summary>Opens the form, fills the prefix fields A, 12, 345, 6, 流水号 and 种类 铜排, and presses OK.</summary>
    Private Shared Sub Rename(host As TestHost, num As String)
        host.Click("RenameFileCmd")
        Dim form As Form = TestHost.Forms(Of DALVEVIO.RenameTpFile)().Single()
        For Each field In {"tbDrawingType=A", "tbProductNum=12", "tbSalesNum=345", "tbFeatureNum=6", "tbNum=" & num, "tbType=铜排"}
            form.Controls.Find(field.Split("="c)(0), True).Single().Text = field.Split("="c)(1)
        Next
        DirectCast(form.Controls.Find("btnOK", True).Single(), Button).PerformClick()
    End Sub

    Private Shared Function Documents(assembly As AssemblyDocument) As Document()
        Return assembly.ComponentDefinition.Occurrences.Cast(Of ComponentOccurrence)().Select(Function(o) o.Definition.Document).ToArray()
    End Function

    Private Shared Function PartNumber(doc As Document) As Object
        Return doc.PropertySets.Item("Design Tracking Properties").Item("Part Number").Value
    End Function

    <Fact>
    Public Sub RenameFile_renames_the_busbar_parts_and_repoints_every_occurrence()
        Ui.Run(Sub()
                   Using host As New TestHost("rename/Panel.iam")
                       Rename(host, "X5")
                       Dim dir As String = Environment.CurrentDirectory

                       ' What was saved, read back by another host.
                       Dim saved As AssemblyDocument = New Inventor.Application().Documents.Open("D:\Work\Panel.iam")
                       Dim docs As Document() = Documents(saved)
                       Assert.Equal({dir & "\A12.345.6005.ipt", dir & "\A12.345.6006.ipt", dir & "\A12.345.6006.ipt", "D:\Work\C001.ipt"},
                                    docs.Select(Function(d) d.FullFileName))
                       Assert.Equal({"A12.345.6005", "A12.345.6006", "A12.345.6006", ""}, docs.Select(AddressOf PartNumber))
                       Assert.Equal({"铜排", "铜排", "铜排", ""}, docs.Select(Function(d) d.PropertySets.Item("Inventor Document Summary Information").Item("Category").Value))
                       Assert.False(IO.File.Exists("D:\Work\B001.ipt"))
                       Assert.False(IO.File.Exists("D:\Work\B002.ipt"))
                       Assert.Empty(host.Dialogs.Messages)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub RenameFile_skips_a_number_the_ERP_has_taken_and_gives_a_known_part_its_ERP_number()
        Ui.Run(Sub()
                   Using host As New TestHost("rename/Panel.iam")
                       Dim assembly As AssemblyDocument = host.App.ActiveDocument
                       ' stubs/erp/erp.sql: A12.345.6007 is taken, A12.345.6001 is this material's number.
                       Documents(assembly)(1).PropertySets.Item("Design Tracking Properties").Item("Description").Value = "铜排 TMY-10x60 L=300"
                       Rename(host, "X7")

                       Dim dir As String = Environment.CurrentDirectory
                       Assert.Equal({dir & "\A12.345.6008.ipt", dir & "\A12.345.6001.ipt", dir & "\A12.345.6001.ipt", "D:\Work\C001.ipt"},
                                    Documents(assembly).Select(Function(d) d.FullFileName))
                       Assert.Equal({"A12.345.6008", "A12.345.6001", "A12.345.6001", ""}, Documents(assembly).Select(AddressOf PartNumber))
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub RenameFile_stops_with_a_message_when_the_database_cannot_be_reached()
        Ui.Run(Sub()
                   ' A loopback port where no server listens.
                   Environment.SetEnvironmentVariable("DALVEVIO_ERP", "Server=127.0.0.1;Port=1;Database=erp;User ID=dalvevio;Password=dalvevio")
                   Try
                       Using host As New TestHost("rename/Panel.iam")
                           Rename(host, "X5")

                           Assert.Equal({"无法连接到数据库获取信息"}, host.Dialogs.Messages)
                           Assert.Equal({"D:\Work\B001.ipt", "D:\Work\B002.ipt", "D:\Work\B002.ipt", "D:\Work\C001.ipt"},
                                        Documents(host.App.ActiveDocument).Select(Function(d) d.FullFileName))
                           Assert.True(IO.File.Exists("D:\Work\B001.ipt"))
                           Assert.True(IO.File.Exists("D:\Work\B002.ipt"))
                           Assert.False(host.App.SilentOperation)
                       End Using
                   Finally
                       Environment.SetEnvironmentVariable("DALVEVIO_ERP", Nothing)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub RenameFile_turns_silent_operation_off_when_an_error_ends_it()
        Ui.Run(Sub()
                   Using host As New TestHost("rename/Panel.iam")
                       ' No 流水号: its number cannot be read.
                       Assert.ThrowsAny(Of Exception)(Sub() Rename(host, ""))
                       Assert.False(host.App.SilentOperation)
                   End Using
               End Sub)
    End Sub

End Class
