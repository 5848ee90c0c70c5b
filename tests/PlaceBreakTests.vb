Imports Inventor

''' <summary>打断铜排: the form breaks a placed bar in two with BreakTp.</summary>
Public Class PlaceBreakTests

    Private Shared Sub Break(host As TestHost, face As Face, x As Double, y As Double, z As Double, dis As String, gap As String)
        host.Click("PlaceBreakTPCmd")
        Dim f As DALVEVIO.PlaceBreak = TestHost.Forms(Of DALVEVIO.PlaceBreak)().Single()
        Pick(host, f, "btnTpFace", face, x, y, z)
        Ctl(Of TextBox)(f, "tbDis").Text = dis
        Ctl(Of TextBox)(f, "tbOffset").Text = gap
        Press(f, "btnOK")
    End Sub

    ''' <summary>The bar of Break.iam is a type 1 bar of Length 100 cm with 放置铜排's constraints and tags.</summary>
    <Fact>
    Public Sub A_straight_bar_breaks_into_30_cm_a_gap_of_half_a_cm_and_a_new_piece_of_69_5_cm()
        Ui.Run(Sub()
                   Using host As New TestHost("tp/Break.iam")
                       Dim bar As ComponentOccurrence = Occ(host, "Bar100:1")
                       ' Its top face, near its start.
                       Break(host, Face(bar, 0), 5, 2, 1, "300", "5")

                       Assert.Empty(host.Dialogs.Messages)
                       Assert.IsType(Of AssemblyDocument)(host.App.ActiveDocument)
                       Assert.Equal(30.0, Param(bar, "Length"), 6)
                       Dim piece As ComponentOccurrence = Occ(host, "TP_I:1")
                       Assert.Equal("D:\Work\TP_I.ipt", piece.Definition.Document.FullFileName)
                       Assert.Equal(69.5, Param(piece, "Length"), 6)
                       Assert.Equal(1.0, Param(piece, "厚度"), 6)
                       AssertRange(bar, {0, 0, 0}, {10, 30, 1})
                       AssertRange(piece, {0, 30.5, 0}, {10, 100, 1})
                       Assert.Equal({"打断后头部约束"}, Tags(piece))
                       Assert.Equal("221,221,13", piece.Appearance.DisplayName)
                       ' The connection data moves to the new piece.
                       Assert.Equal("Clamp+1", piece.AttributeSets.Item("ConInfo").Item("StartOcc").Value)
                       Assert.False(bar.AttributeSets.NameIsUsed("ConInfo"))
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub A_face_of_a_part_that_is_not_a_busbar_breaks_nothing()
        Ui.Run(Sub()
                   Using host As New TestHost("tp/Break.iam")
                       Break(host, Face(Occ(host, "Clamp:1"), 5), 15, -1, 0, "300", "5")

                       Assert.Equal({"基于您的选择，打断铜排可能存在问题，请检查后确认是否重新打断!"}, host.Dialogs.Messages)
                       Assert.Equal(2, Occs(host).Count)
                       Assert.Equal(100.0, Param(Occ(host, "Bar100:1"), "Length"), 6)
                   End Using
               End Sub)
    End Sub

    ''' <summary>
    ''' A Z-90 bar placed by 放置铜排: a face of its first segment breaks off the start of that
    ''' segment (the bar moves on by what it loses, the new piece takes its place); a face of its
    ''' last segment shortens the bar's end.
    ''' </summary>
    <Fact>
    Public Sub A_Z90_bar_breaks_in_its_start_or_end_segment()
        Ui.Run(Sub()
                   Using host As New TestHost("plate/PlateZ.iam")
                       Dim bar As ComponentOccurrence = PlaceZ90(host)

                       ' The first segment's top face, near the start.
                       Break(host, Face(bar, 0, 1), -5, -1, 1, "100", "5")
                       Assert.Equal(10.0, Param(bar, "Length1"), 6)
                       Assert.Equal(80.0, Param(bar, "Length"), 6)
                       Dim first As ComponentOccurrence = Occs(host).Item(Occs(host).Count)
                       Assert.Equal(19.5, Param(first, "Length"), 6)
                       AssertRange(first, {-10, -2, 0}, {0, 17.5, 1})
                       AssertRange(bar, {-10, 18, 0}, {0, 98, 21})
                       Assert.True(first.AttributeSets.NameIsUsed("ConInfo"))

                       ' The last segment's top face, near the bend.
                       Break(host, Face(bar, 0, 3), -5, 28, 21, "100", "5")
                       Assert.Equal(10.0, Param(bar, "Length1"), 6)
                       Assert.Equal(20.0, Param(bar, "Length"), 6)
                       Assert.Equal(59.5, Param(Occs(host).Item(Occs(host).Count), "Length"), 6)
                       Assert.Empty(host.Dialogs.Messages)
                   End Using
               End Sub)
    End Sub

    ''' <summary>An L bar placed by 放置铜排: a break in its first segment keeps the bend at the wall.</summary>
    <Fact>
    Public Sub An_L_bar_broken_in_its_first_segment_keeps_its_bend_where_it_was()
        Ui.Run(Sub()
                   Using host As New TestHost("plate/PlateL.iam")
                       Dim bar As ComponentOccurrence = PlaceL(host)
                       ' Its top face on the plate, near the start: 300 mm stay at the wall.
                       Break(host, Face(bar, 0, 1), -5, 0, 1, "300", "5")

                       Assert.Empty(host.Dialogs.Messages)
                       Assert.Equal(30.0, Param(bar, "Length"), 6)
                       Assert.Equal(30.0, Param(bar, "Height"), 6)
                       AssertRange(bar, {-10, 48, 0}, {0, 78, 30})
                       Dim piece As ComponentOccurrence = Occ(host, "TP_I:1")
                       Assert.Equal(49.5, Param(piece, "Length"), 6)
                       AssertRange(piece, {-10, -2, 0}, {0, 47.5, 1})
                   End Using
               End Sub)
    End Sub

End Class
