Imports Inventor

''' <summary>放置辅助支架 places clamps from the style list and the rules workbook, or one clamp on a picked bar.</summary>
Public Class PlaceSupportTests

    Private Shared Function Find(Of T As Control)(f As Form, name As String) As T
        ' Controls.Find with True also searches nested containers. Index (0) throws when no
        ' control has that name, and DirectCast throws when the control is of another type.
        Return DirectCast(f.Controls.Find(name, True)(0), T)
    End Function

    Private Shared Function Open(host As TestHost) As DALVEVIO.PlaceSupport
        host.Click("PlaceSupportCmd")
        Return TestHost.Forms(Of DALVEVIO.PlaceSupport)().Single()
    End Function

    ''' <summary>Name and translation (cm) of each occurrence placed after the bar.</summary>
    Private Shared Function Placed(host As TestHost) As String()
        Dim asm As AssemblyDocument = host.App.ActiveDocument
        ' Skip(1) drops the bar already in Cabinet.iam. Each entry is the name plus column 4 of
        ' the transformation, the translation in cm, for example "MXJ-A:1 34 15 190".
        Return asm.ComponentDefinition.Occurrences.Cast(Of ComponentOccurrence)().Skip(1).Select(
            Function(o) o.Name & " " & o.Transformation.Cell(1, 4) & " " & o.Transformation.Cell(2, 4) & " " & o.Transformation.Cell(3, 4)).ToArray()
    End Function

    <Fact>
    Public Sub Clamps_and_N_row_parts_take_their_offsets_from_the_workbook()
        Ui.Run(Sub()
                   Using host As New TestHost("support/Cabinet.iam")
                       Dim f = Open(host)
                       ' The clamp types are compared in list order. The N-row combo must already
                       ' show NPJ-N排-A before anything is chosen.
                       Assert.Equal({"MXJ-A", "MXJ-B"}, Find(Of ComboBox)(f, "cbxMxjType").Items.Cast(Of String)())
                       Assert.Equal("NPJ-N排-A", Find(Of ComboBox)(f, "cbxNpType").SelectedItem)
                       ' Worked x for column A: ±(80 / 2 − 50 mm − 2 / 2) = ±34 for both the
                       ' clamps and the N row. 铜排相距 of 120 mm becomes 12 cm.
                       Find(Of Button)(f, "btnOK").PerformClick()

                       ' Sheet column A: 150, 100, 50, 120 mm; N row 250, 100, 50 mm; 柜宽 80, 柜高 200, 母线夹厚度 2 cm.
                       Assert.Equal({"MXJ-A:1 34 15 190", "NPJ-N排-A:1 34 25 190", "MXJ-A:2 -34 15 190", "NPJ-N排-A:2 -34 25 190"}, Placed(host))
                       Dim asm As AssemblyDocument = host.App.ActiveDocument
                       Assert.Equal(12.0, asm.ComponentDefinition.Occurrences.Item("MXJ-A:1").Definition.Parameters.Item("铜排相距").Value, 6)
                       ' The exact count of 12 fails on any extra or missing constraint, and OK
                       ' must also close the form.
                       Assert.Equal(12, asm.ComponentDefinition.Constraints.Count)
                       Assert.Empty(TestHost.Forms(Of DALVEVIO.PlaceSupport)())
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub An_N_row_part_is_set_in_by_its_own_thickness()
        Ui.Run(Sub()
                   Using host As New TestHost("support/Cabinet.iam")
                       Dim np As String = "D:\BELRIZO-File\Inventor\files\Support\母线夹\NPJ-N排-A.ipt"
                       ' This edits the copy TestHost laid into this run's work folder, turning
                       ' the part text's "20 mm" into "40 mm".
                       IO.File.WriteAllText(np, IO.File.ReadAllText(np).Replace("""20 mm""", """40 mm"""))
                       ' Only the N-row part moves in: 80 / 2 − 5 − 4 / 2 = 33 instead of 34. The
                       ' clamps stay at 34.
                       Find(Of Button)(Open(host), "btnOK").PerformClick()

                       ' N row: 柜宽 80 / 2 - 侧边距 5 - 4 / 2 cm.
                       Assert.Equal({"MXJ-A:1 34 15 190", "NPJ-N排-A:1 33 25 190", "MXJ-A:2 -34 15 190", "NPJ-N排-A:2 -33 25 190"}, Placed(host))
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub Without_N_row_only_the_two_clamps_are_placed()
        Ui.Run(Sub()
                   Using host As New TestHost("support/Cabinet.iam")
                       Dim f = Open(host)
                       Find(Of ComboBox)(f, "cbxMxjType").SelectedItem = "MXJ-B"
                       Find(Of ComboBox)(f, "cbxNpType").SelectedItem = "无"
                       ' Column B's 60 mm side margin gives x = ±(80 / 2 − 6 − 2 / 2) = ±33, and
                       ' its 160 mm gives y = 16. Choosing 无 leaves the N row out.
                       Find(Of Button)(f, "btnOK").PerformClick()

                       ' Column B: 160, 100, 60 mm.
                       Assert.Equal({"MXJ-B:1 33 16 190", "MXJ-B:2 -33 16 190"}, Placed(host))
                   End Using
               End Sub)
    End Sub

    ''' <summary>Bar:1 lies along X from (20, 30, 150), 4 cm wide and 0.5 thick.</summary>
    <Fact>
    Public Sub A_bar_clamp_sits_on_the_picked_face_across_the_bar_at_the_distance_from_the_nearest_end()
        Ui.Run(Sub()
                   Using host As New TestHost("support/Cabinet.iam")
                       Dim f = Open(host)
                       Find(Of ComboBox)(f, "cbxSupportPart").SelectedIndex = 1
                       ' The button starts the face pick that SelectEntity then answers, so it has
                       ' to be pressed first.
                       Find(Of Button)(f, "btnTpFace").PerformClick()
                       Dim asm As AssemblyDocument = host.App.ActiveDocument
                       Dim bar As ComponentOccurrence = asm.ComponentDefinition.Occurrences.Item("Bar:1")
                       ' Single takes the one face whose normal points up, and throws if the body
                       ' has none or several.
                       Dim top As Face = bar.SurfaceBodies.Item(1).Faces.Cast(Of Face)().Single(Function(x) x.Geometry.Normal.Z > 0.5)
                       ' Picked near the end at x = 20: that end's edge becomes the reference.
                       host.App.SelectEntity(top, host.App.TransientGeometry.CreatePoint(21, 32, 150.5))
                       ' The pick near x = 20 fills tbOffset with 200 mm, so the clamp lands at 20
                       ' + 20 = 40.
                       Assert.Equal("200", Find(Of TextBox)(f, "tbOffset").Text)
                       Find(Of Button)(f, "btnOK").PerformClick()

                       ' On the bar's top, 20 cm in from its end, across it from its long side.
                       Assert.Equal({"MXJ-A:1 40 30 150.5"}, Placed(host))
                       Dim clamp As Box = asm.ComponentDefinition.Occurrences.Item("MXJ-A:1").RangeBox
                       ' The clamp's Y range must cover 30 to 34, the bar's full 4 cm width, so
                       ' the clamp lies across the bar.
                       Assert.True(clamp.MinPoint.Y <= 30 AndAlso clamp.MaxPoint.Y >= 34)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub A_bar_clamp_without_a_picked_face_shows_the_message_and_places_nothing()
        Ui.Run(Sub()
                   Using host As New TestHost("support/Cabinet.iam")
                       Dim f = Open(host)
                       Find(Of ComboBox)(f, "cbxSupportPart").SelectedIndex = 1
                       Find(Of Button)(f, "btnOK").PerformClick()

                       Assert.Equal({"基于您的选择，放置辅助支架可能存在问题，请检查后确认是否重新放置!"}, host.Dialogs.Messages)
                       Assert.Empty(Placed(host))
                       ' The aborted state shows the command's transaction was rolled back, not
                       ' committed. The form must close on failure too.
                       Assert.Equal("aborted", host.App.TransactionManager.Transactions.Last().State)
                       Assert.Empty(TestHost.Forms(Of DALVEVIO.PlaceSupport)())
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub A_model_key_missing_from_the_workbook_reads_as_zeros()
        Ui.Run(Sub()
                   Using host As New TestHost("support/Cabinet.iam")
                       ' Util is reached through reflection on the add-in's assembly, and
                       ' ReadExcelValue is invoked as a Shared method with Nothing as target. "X"
                       ' is a model key the workbook lacks.
                       Dim read = GetType(DALVEVIO.PlaceSupport).Assembly.GetType("DALVEVIO.Util").GetMethod("ReadExcelValue")
                       Dim lists As ArrayList = read.Invoke(Nothing, {"D:\BELRIZO-File\Inventor\files\Support\母线夹\BELRIZO-Rule.xlsx", "母线夹", "X", True})
                       ' Each list alternates name and value, and the missing key yields 0.0 for
                       ' every name. Comparing against Double 0.0 also requires the values to be
                       ' Doubles.
                       Assert.Equal(New Object() {"上边距", 0.0, "下边距", 0.0, "侧边距", 0.0, "铜排相距", 0.0}, lists(0).ToArray())
                       Assert.Equal(New Object() {"上边距", 0.0, "下边距", 0.0, "侧边距", 0.0}, lists(1).ToArray())
                   End Using
               End Sub)
    End Sub

End Class
