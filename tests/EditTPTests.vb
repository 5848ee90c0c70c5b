Imports Inventor

''' <summary>编辑铜排, the marking-menu entry on a busbar occurrence and its form frmEditTP.</summary>
Public Class EditTPTests

    ''' <summary>
    ''' Exercises the busbar edit command reached from a linear marking menu on an occurrence. Occ
    ''' finds a top-level occurrence by name, and Edit raises the menu, executes the EditTpCmd
    ''' definition and returns the single frmEditTP it opens. The form's text boxes are named after
    ''' the part's parameters and show millimetres, while Param reads the part's parameters in
    ''' centimetres. For example, typing 450 into Length and pressing OK gives a Length parameter of
    ''' 45.0, and the occurrence's range box follows the new size.
    ''' </summary>
    Private Shared Function Occ(host As TestHost, name As String) As ComponentOccurrence
        Return CType(host.App.ActiveDocument, AssemblyDocument).ComponentDefinition.Occurrences.Item(name)
    End Function

    Private Shared Function Entries(menu As CommandControls) As String()
        Return menu.Cast(Of CommandControl)().Select(Function(c) c.InternalName).ToArray()
    End Function

    ''' <summary>A right-click on the occurrence, then a click on 编辑铜排: the form it opens.</summary>
    Private Shared Function Edit(host As TestHost, name As String) As DALVEVIO.frmEditTP
        Dim menu As CommandControls = host.App.RaiseLinearMarkingMenu(Occ(host, name))
        CType(menu.Item("EditTpCmd").ControlDefinition, ButtonDefinition).Execute()
        Return TestHost.Forms(Of DALVEVIO.frmEditTP)().Single()
    End Function

    Private Shared Function Box(f As Form, name As String) As TextBox
        Return CType(f.Controls.Find(name, True).Single(), TextBox)
    End Function

    Private Shared Sub ClickOK(f As Form)
        CType(f.Controls.Find("btnOK", True).Single(), Button).PerformClick()
    End Sub

    Private Shared Function Param(host As TestHost, part As String, name As String) As Double
        Return CDbl(CType(host.App.Documents.ItemByName("D:\Work\" & part), PartDocument).ComponentDefinition.Parameters(name).Value)
    End Function

    <Fact>
    Public Sub Edit_entry_writes_the_boxes_back_to_the_bar_and_its_geometry_follows()
        Ui.Run(Sub()
                   Using host As New TestHost("bars/Bars.iam")
                       ' The menu is raised twice, yet the entry appears once and only one
                       ' EditTpCmd definition exists, so repeated right-clicks do not add
                       ' duplicates.
                       host.App.RaiseLinearMarkingMenu(Occ(host, "I:1"))
                       Dim menu As CommandControls = host.App.RaiseLinearMarkingMenu(Occ(host, "I:1"))
                       Assert.Equal({"EditTpCmd", "AppDeleteCmd", "AppZoomallCmd"}, Entries(menu))
                       Assert.Single(host.App.CommandManager.ControlDefinitions.Cast(Of ControlDefinition)().Where(Function(d) d.InternalName = "EditTpCmd"))

                       Dim f As DALVEVIO.frmEditTP = Edit(host, "I:1")
                       ' The box shows 300 mm for a Length parameter of 30.0 cm; 450 is written
                       ' back as 45.0 cm, and the bar's X extent grows to match.
                       Assert.Equal("300", Box(f, "Length").Text)
                       Box(f, "Length").Text = "450"
                       ClickOK(f)
                       Assert.Empty(TestHost.Forms(Of DALVEVIO.frmEditTP)())
                       Assert.Equal(45.0, Param(host, "BarI.ipt", "Length"), 6)
                       Dim range As Box = Occ(host, "I:1").RangeBox
                       Assert.Equal(45.0, range.MaxPoint.X - range.MinPoint.X, 6)

                       f = Edit(host, "L:1")
                       Assert.Equal({"200", "100"}, {Box(f, "Length").Text, Box(f, "Height").Text})
                       Box(f, "Length").Text = "250"
                       Box(f, "Height").Text = "120"
                       ClickOK(f)
                       range = Occ(host, "L:1").RangeBox
                       ' For the L bar, Length runs along X and Height along Z: 250 and 120 mm
                       ' give extents of 25 and 12 cm.
                       Assert.Equal({25.0, 12.0}, {Math.Round(range.MaxPoint.X - range.MinPoint.X, 6), Math.Round(range.MaxPoint.Z - range.MinPoint.Z, 6)})

                       ' Each OK commits one transaction named 编辑铜排, so the two edits above leave
                       ' exactly two ended transactions.
                       Assert.Equal({"编辑铜排 ended", "编辑铜排 ended"}, host.App.TransactionManager.Transactions.Select(Function(t) t.DisplayName & " " & t.State))
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub Cancel_leaves_the_bar_as_it_was()
        Ui.Run(Sub()
                   Using host As New TestHost("bars/Bars.iam")
                       Dim f As DALVEVIO.frmEditTP = Edit(host, "I:1")
                       Box(f, "Length").Text = "450"
                       CType(f.Controls.Find("btnCancel", True).Single(), Button).PerformClick()
                       Assert.Empty(TestHost.Forms(Of DALVEVIO.frmEditTP)())
                       ' Cancel closes the form without writing, and Length keeps its original
                       ' 30.0 cm.
                       Assert.Equal(30.0, Param(host, "BarI.ipt", "Length"), 6)
                   End Using
               End Sub)
    End Sub

    ''' <summary>The type table: each type's parameter names in order, and their values in mm.</summary>
    <Theory>
    <InlineData("Z:1", "Length1;Height;Length;Length2", "100;50;300;80")>
    <InlineData("U:1", "Height;Length;Height2", "100;300;50")>
    Public Sub Each_type_lists_its_parameters_in_millimetres(occurrence As String, names As String, values As String)
        Ui.Run(Sub()
                   Using host As New TestHost("bars/Bars.iam")
                       Dim f As DALVEVIO.frmEditTP = Edit(host, occurrence)
                       ' Box texts are compared in the listed order, so a Theory row pins both
                       ' each type's parameter names and their values.
                       Assert.Equal(values.Split(";"c), names.Split(";"c).Select(Function(n) Box(f, n).Text))
                   End Using
               End Sub)
    End Sub

    ''' <summary>Type 7 (铜排-U): the last box is the rise of Height2 over Height.</summary>
    <Fact>
    Public Sub U_bar_writes_Height2_as_Height_plus_the_rise()
        Ui.Run(Sub()
                   Using host As New TestHost("bars/Bars.iam")
                       Dim f As DALVEVIO.frmEditTP = Edit(host, "U:1")
                       Box(f, "Height").Text = "120"
                       Box(f, "Height2").Text = "60"
                       ClickOK(f)
                       ' Height 120 mm becomes 12.0 cm, and Height2 becomes Height plus the rise,
                       ' 120 + 60 = 180 mm, or 18.0 cm.
                       Assert.Equal({12.0, 18.0}, {Math.Round(Param(host, "BarU.ipt", "Height"), 6), Math.Round(Param(host, "BarU.ipt", "Height2"), 6)})
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub No_entry_on_a_suppressed_occurrence_a_face_or_a_part_that_is_no_busbar()
        Ui.Run(Sub()
                   Using host As New TestHost("bars/Bars.iam")
                       Dim face As Object = Occ(host, "I:1").SurfaceBodies(1).Faces(1)
                       ' A suppressed occurrence (I:2), a face, and a part that is not a busbar
                       ' each get only the two default entries.
                       For Each entity As Object In {Occ(host, "I:2"), face, Occ(host, "Clamp:1")}
                           Assert.Equal({"AppDeleteCmd", "AppZoomallCmd"}, Entries(host.App.RaiseLinearMarkingMenu(entity)))
                       Next
                   End Using
               End Sub)
    End Sub

End Class
