Imports Inventor

''' <summary>放置铜排: the form places a bar between picked faces (GetTPControlPos, UpdatePart, constraints).</summary>
Public Class PlaceTPTests

    <Fact>
    Public Sub A_straight_bar_between_two_clamps_is_placed_constrained_tagged_and_coloured()
        Ui.Run(Sub()
                   ' The asserted Length and range show Clamp:1's inner face at y = 0 and
                   ' Clamp:2's at y = 80.
                   Using host As New TestHost("tp/Bars.iam")
                       Dim a As ComponentOccurrence = Occ(host, "Clamp:1")
                       Dim b As ComponentOccurrence = Occ(host, "Clamp:2")
                       Dim f As DALVEVIO.PlaceTP = OpenPlaceTP(host, "铜排-I")
                       ' The faces are picked in the order start, end, then middle face, and the
                       ' pick points are in cm.
                       Pick(host, f, "btnStartFace", Face(a, 5), 5, -0.5, 0)
                       Pick(host, f, "btnEndFace", Face(b, 2), 5, 80, -5)
                       Pick(host, f, "btnMidFace", Face(a, 3), 5, 0, -5)
                       Press(f, "btnOK")

                       Assert.Empty(host.Dialogs.Messages)
                       ' A successful OK closes the form.
                       Assert.Empty(TestHost.Forms(Of DALVEVIO.PlaceTP)())
                       Dim bar As ComponentOccurrence = Occ(host, "TP_I:1")
                       Assert.Equal("D:\Work\TP_I.ipt", bar.Definition.Document.FullFileName)
                       ' This checks that the part file was actually written, not only that the
                       ' occurrence's document carries that name.
                       Assert.True(IO.File.Exists("D:\Work\TP_I.ipt"))
                       ' Units are cm: Length 80 is the gap between the two inner faces, with a
                       ' width of 10 and a thickness of 1.
                       Assert.Equal(80.0, Param(bar, "Length"), 6)
                       Assert.Equal(10.0, Param(bar, "Width"), 6)
                       Assert.Equal(1.0, Param(bar, "厚度"), 6)
                       ' On the first clamp's top, from its inner face to the second clamp's.
                       AssertRange(bar, {0, 0, 0}, {10, 80, 1})
                       ' The constraint count must be exactly 3, while Tags must return just these
                       ' two names in this order.
                       Assert.Equal(3, bar.Constraints.Count)
                       Assert.Equal({"开始位置贴合", "端部位置贴合"}, Tags(bar))
                       ' 221,221,13 comes from the start face's occurrence. The next test shows
                       ' what happens when the assembly lacks that appearance.
                       Assert.Equal("221,221,13", bar.Appearance.DisplayName)
                       ' The ConInfo set records the start occurrence as "Clamp+1", which
                       ' PlaceBreakTests later expects to move to the new piece.
                       Assert.Equal("Clamp+1", bar.AttributeSets.Item("ConInfo").Item("StartOcc").Value)
                       Dim t As Transaction = host.App.TransactionManager.Transactions.Last()
                       ' Last() must be this command's own transaction, named 放置铜排 and in the
                       ' ended state, so nothing may open another transaction after it.
                       Assert.Equal({"放置铜排", "ended"}, {t.DisplayName, t.State})
                   End Using
               End Sub)
    End Sub

    ''' <summary>Clamp:2 shows its part's grey, which is no appearance of the assembly: the bar keeps its own.</summary>
    <Fact>
    Public Sub A_bar_from_a_face_whose_appearance_the_assembly_lacks_keeps_its_own()
        Ui.Run(Sub()
                   Using host As New TestHost("tp/Bars.iam")
                       Dim f As DALVEVIO.PlaceTP = OpenPlaceTP(host, "铜排-I")
                       ' Compared with the first test, the roles are swapped: the bar starts on
                       ' Clamp:2 at y = 80.5, and Clamp:1 gives the end.
                       Pick(host, f, "btnStartFace", Face(Occ(host, "Clamp:2"), 5), 5, 80.5, 0)
                       Pick(host, f, "btnEndFace", Face(Occ(host, "Clamp:1"), 3), 5, 0, -5)
                       Pick(host, f, "btnMidFace", Face(Occ(host, "Clamp:2"), 2), 5, 80, -5)
                       Press(f, "btnOK")

                       Assert.Empty(host.Dialogs.Messages)
                       Assert.Equal("184,115,51", Occ(host, "TP_I:1").Appearance.DisplayName)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub OK_without_a_start_face_shows_the_message_and_places_nothing()
        Ui.Run(Sub()
                   Using host As New TestHost("tp/Bars.iam")
                       Dim f As DALVEVIO.PlaceTP = OpenPlaceTP(host, "铜排-I")
                       ' Only the end face is picked. OK must show the message, leave just the two
                       ' clamps, and still close the form.
                       Pick(host, f, "btnEndFace", Face(Occ(host, "Clamp:2"), 2), 5, 80, -5)
                       Press(f, "btnOK")

                       Assert.Equal({"基于您的选择，放置铜排可能存在问题，请检查后确认是否重新放置!"}, host.Dialogs.Messages)
                       Assert.Equal(2, Occs(host).Count)
                       Assert.Empty(TestHost.Forms(Of DALVEVIO.PlaceTP)())
                   End Using
               End Sub)
    End Sub

    ''' <summary>
    ''' Type 1 to an end face: the start offset shortens the bar and moves its start; the end offset
    ''' shortens it when the middle face looks against the end face and lengthens it when they look
    ''' the same way.
    ''' </summary>
    <Fact>
    Public Sub Type_1_offsets_follow_the_middle_face()
        Ui.Run(Sub()
                   Using host As New TestHost("tp/Bars.iam")
                       Dim a As ComponentOccurrence = Occ(host, "Clamp:1")
                       Dim b As ComponentOccurrence = Occ(host, "Clamp:2")
                       ' Both passes use a start offset of 10 mm and an end offset of 20 mm.
                       ' Middle face 3 gives 80 − 1 − 2 = 77, and face 2 gives 80 − 1 + 2 = 81.
                       For Each c In {New With {.Mid = 3, .Y = 0.0, .Length = 77.0}, New With {.Mid = 2, .Y = -2.0, .Length = 81.0}}
                           Dim f As DALVEVIO.PlaceTP = OpenPlaceTP(host, "铜排-I")
                           Ctl(Of TextBox)(f, "tbOffsetStart").Text = "10"
                           Ctl(Of TextBox)(f, "tbOffsetEndV").Text = "20"
                           Pick(host, f, "btnStartFace", Face(a, 5), 5, -0.5, 0)
                           Pick(host, f, "btnEndFace", Face(b, 2), 5, 80, -5)
                           Pick(host, f, "btnMidFace", Face(a, c.Mid), 5, c.Y, -5)
                           Press(f, "btnOK")

                           ' Each pass adds one occurrence, so the last one is the bar placed in
                           ' this pass.
                           Dim bar As ComponentOccurrence = Occs(host).Item(Occs(host).Count)
                           Assert.Equal(c.Length, Param(bar, "Length"), 6)
                           ' The start offset moves the start 1 cm in, from y = 0 to 1, whichever
                           ' middle face is used.
                           AssertRange(bar, {0, 1, 0}, {10, 1 + c.Length, 1})
                       Next
                       Assert.Empty(host.Dialogs.Messages)
                   End Using
               End Sub)
    End Sub

    ''' <summary>Type 2: along the plate to the wall at right angles, then up the wall to its top (the default middle face).</summary>
    <Fact>
    Public Sub An_L_bar_runs_to_an_end_face_at_right_angles_and_up_to_the_end_reference()
        Ui.Run(Sub()
                   Using host As New TestHost("plate/PlateL.iam")
                       ' PlaceL is also used by PlaceBreakTests, whose break numbers start from
                       ' the bar asserted here.
                       Dim bar As ComponentOccurrence = PlaceL(host)

                       Assert.Empty(host.Dialogs.Messages)
                       Assert.Equal(80.0, Param(bar, "Length"), 6)
                       Assert.Equal(30.0, Param(bar, "Height"), 6)
                       ' The range runs from y = −2 to 78, matching the 80 cm Length, and up to z
                       ' = 30, the Height.
                       AssertRange(bar, {-10, -2, 0}, {0, 78, 30})
                       Assert.Equal({"开始位置贴合", "端部位置贴合"}, Tags(bar))
                   End Using
               End Sub)
    End Sub

    ''' <summary>Type 3 with an edge as the end reference: Length runs from the face at the start to that edge.</summary>
    <Fact>
    Public Sub A_Z90_bar_takes_its_length_from_an_end_edge()
        Ui.Run(Sub()
                   Using host As New TestHost("plate/PlateZ.iam")
                       ' PlaceZ90 is also used by PlaceBreakTests, whose break numbers start from
                       ' this bar.
                       Dim bar As ComponentOccurrence = PlaceZ90(host)

                       Assert.Empty(host.Dialogs.Messages)
                       Assert.Equal(20.0, Param(bar, "Height"), 6)
                       Assert.Equal(30.0, Param(bar, "Length1"), 6)
                       Assert.Equal(100.0, Param(bar, "Length"), 6)
                       ' The range runs from y = −2 to 98, matching the 100 cm Length taken from
                       ' the end edge.
                       AssertRange(bar, {-10, -2, 0}, {0, 98, 21})
                   End Using
               End Sub)
    End Sub

End Class
