Imports Inventor

''' <summary>放置母线: the form places the bars of every phase and piece between the two clamps that 放置辅助支架 places.</summary>
Public Class PlaceMXTests

    ''' <summary>
    ''' 放置辅助支架 with its first choices, MXJ-A and NPJ-N排-A, in the cabinet 800 wide: two clamps
    ''' 2 cm thick at x = ±34, their inner faces 66 cm apart, their three phases 12 cm apart from
    ''' y = 15, their bottom at z = 190.
    ''' </summary>
    Private Shared Function Clamps(host As TestHost) As ComponentOccurrence()
        host.Click("PlaceSupportCmd")
        Press(TestHost.Forms(Of DALVEVIO.PlaceSupport)().Single(), "btnOK")
        Return {Occ(host, "MXJ-A:1"), Occ(host, "MXJ-A:2")}
    End Function

    Private Shared Sub Place(host As TestHost, startFace As Face, endFace As Face, offsetStart As String, offsetEnd As String)
        host.Click("PlaceMXCmd")
        Dim f As DALVEVIO.PlaceMX = TestHost.Forms(Of DALVEVIO.PlaceMX)().Single()
        Ctl(Of ComboBox)(f, "cbxStyle").SelectedItem = "TMY 铜 5*50"
        Ctl(Of TextBox)(f, "tbOffsetStart").Text = offsetStart
        Ctl(Of TextBox)(f, "tbOffsetEnd").Text = offsetEnd
        For Each p In {New With {.Button = "btnStartFace", .Face = startFace}, New With {.Button = "btnEndFace", .Face = endFace}}
            If p.Face IsNot Nothing Then Pick(host, f, p.Button, p.Face, p.Face.PointOnFace.X, p.Face.PointOnFace.Y, p.Face.PointOnFace.Z)
        Next
        Press(f, "btnOK")
    End Sub

    ''' <summary>The clamps hold 3 phases of 2 pieces 1 cm apart (叠排间距); the style is 5*50.</summary>
    <Fact>
    Public Sub Six_bars_lie_between_the_clamps_in_their_phases_coloured_and_recorded()
        Ui.Run(Sub()
                   Using host As New TestHost("support/Cabinet.iam")
                       Dim c As ComponentOccurrence() = Clamps(host)
                       Place(host, Face(c(0), 0), Face(c(1), 1), "0", "0")

                       Assert.Empty(host.Dialogs.Messages)
                       Assert.Equal(0.5, Param(c(0), "铜排厚度"), 6)
                       Assert.Equal(5.0, Param(c(0), "铜排宽度"), 6)
                       ' Resized: as high as the bars are wide.
                       AssertRange(c(0), {33, 15, 190}, {35, 51, 195})
                       AssertRange(c(1), {-35, 15, 190}, {-33, 51, 195})
                       Dim colours As String() = {"221,221,13", "13,157,13", "178,0,0"}
                       For i As Integer = 0 To 5
                           Dim bar As ComponentOccurrence = Occ(host, "TP_I:" & (i + 1))
                           Dim y As Double = 15 + (i \ 2) * 12 + (i Mod 2) * 1.5
                           Assert.Equal(66.0, Param(bar, "Length"), 6)
                           AssertRange(bar, {-33, y, 190}, {33, y + 0.5, 195})
                           Assert.Equal(colours(i \ 2), bar.Appearance.DisplayName)
                           Dim pair As Integer = (i \ 2) * 2 + 1
                           Assert.Equal("TP_I:" & (pair + 1) & ";TP_I:" & pair & ";", bar.AttributeSets.Item("DpInfo").Item("DpOcc").Value)
                       Next
                       Assert.Equal(11, Occs(host).Count)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub OK_with_one_face_picked_places_nothing_and_leaves_the_clamps()
        Ui.Run(Sub()
                   Using host As New TestHost("support/Cabinet.iam")
                       Dim c As ComponentOccurrence() = Clamps(host)
                       Place(host, Face(c(0), 0), Nothing, "0", "0")

                       Assert.Equal({"基于您的选择，放置母线可能存在问题，请检查后确认是否重新放置!"}, host.Dialogs.Messages)
                       Assert.Equal(5, Occs(host).Count)
                       Assert.Equal(1.0, Param(c(0), "铜排厚度"), 6)
                   End Using
               End Sub)
    End Sub

    ''' <summary>
    ''' GetMxControlPos: faces looking at each other add both offsets; faces looking the same way
    ''' add the start offset and take off the end offset. The bar starts the start offset before
    ''' the start face, from either clamp, in the same slot.
    ''' </summary>
    <Fact>
    Public Sub The_length_takes_the_offsets_by_how_the_faces_look()
        Ui.Run(Sub()
                   Using host As New TestHost("support/Cabinet.iam")
                       Dim c As ComponentOccurrence() = Clamps(host)
                       For Each k In {New With {.Start = Face(c(0), 0), .End = Face(c(1), 1), .Length = 69.0, .MinX = -35.0},
                                      New With {.Start = Face(c(0), 0), .End = Face(c(1), 0), .Length = 67.0, .MinX = -33.0},
                                      New With {.Start = Face(c(1), 1), .End = Face(c(0), 0), .Length = 69.0, .MinX = -34.0}}
                           Place(host, k.Start, k.End, "10", "20")
                           Dim bar As ComponentOccurrence = Occs(host).Item(Occs(host).Count)
                           Assert.Equal(k.Length, Param(bar, "Length"), 6)
                           AssertRange(bar, {k.MinX, 40.5, 190}, {k.MinX + k.Length, 41, 195})
                       Next
                       Assert.Empty(host.Dialogs.Messages)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub A_malformed_style_line_places_nothing()
        Ui.Run(Sub()
                   Using host As New TestHost("support/Cabinet.iam")
                       Dim c As ComponentOccurrence() = Clamps(host)
                       IO.File.WriteAllText("D:\BELRIZO-File\Inventor\files\Template\TP_Style.txt", "TMY 铜 5x50" & vbLf)
                       Place(host, Face(c(0), 0), Face(c(1), 1), "0", "0")

                       Assert.Equal({"基于您的选择，放置母线可能存在问题，请检查后确认是否重新放置!"}, host.Dialogs.Messages)
                       Assert.Equal(5, Occs(host).Count)
                       Assert.Equal(1.0, Param(c(0), "铜排厚度"), 6)
                   End Using
               End Sub)
    End Sub

End Class
