Imports Inventor

''' <summary>Job 3, 放置母线: the form places the bars of every phase and piece between two clamps.</summary>
Public Class PlaceMXTests

    Private Shared Sub Place(host As TestHost, startFace As Face, endFace As Face, offsetStart As String, offsetEnd As String)
        host.Click("PlaceMXCmd")
        Dim f As DALVEVIO.PlaceMX = TestHost.Forms(Of DALVEVIO.PlaceMX)().Single()
        Ctl(Of ComboBox)(f, "cbxStyle").SelectedItem = "TMY 铜 10*100"
        Ctl(Of TextBox)(f, "tbOffsetStart").Text = offsetStart
        Ctl(Of TextBox)(f, "tbOffsetEnd").Text = offsetEnd
        If startFace IsNot Nothing Then Pick(host, f, "btnStartFace", startFace, 5, 0, 20)
        If endFace IsNot Nothing Then Pick(host, f, "btnEndFace", endFace, 5, 80, 20)
        Press(f, "btnOK")
    End Sub

    ''' <summary>Clamps of 3 phases 12 cm apart, 2 pieces 1 cm apart, 80 cm between their inner faces.</summary>
    <Fact>
    Public Sub Six_bars_in_three_phases_of_two_pieces_are_placed_coloured_and_recorded()
        Ui.Run(Sub()
                   Using host As New TestHost("mx/MX.iam")
                       Dim a As ComponentOccurrence = Occ(host, "MXClamp:1")
                       Place(host, Face(a, 3), Face(Occ(host, "MXClamp:2"), 2), "0", "0")

                       Assert.Empty(host.Dialogs.Messages)
                       Assert.Equal(1.0, Param(a, "铜排厚度"), 6)
                       Assert.Equal(10.0, Param(a, "铜排宽度"), 6)
                       Dim colours As String() = {"221,221,13", "13,157,13", "178,0,0"}
                       For i As Integer = 0 To 5
                           Dim bar As ComponentOccurrence = Occ(host, "TP_I:" & (i + 1))
                           Dim z As Double = (i \ 2) * 12 + (i Mod 2) * 2
                           Assert.Equal(80.0, Param(bar, "Length"), 6)
                           AssertRange(bar, {0, 0, z}, {10, 80, z + 1})
                           Assert.Equal(colours(i \ 2), bar.Appearance.DisplayName)
                           Dim pair As Integer = (i \ 2) * 2 + 1
                           Assert.Equal("TP_I:" & (pair + 1) & ";TP_I:" & pair & ";", bar.AttributeSets.Item("DpInfo").Item("DpOcc").Value)
                       Next
                       Assert.Equal(8, Occs(host).Count)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub OK_with_one_face_picked_places_nothing_and_leaves_the_clamps()
        Ui.Run(Sub()
                   Using host As New TestHost("mx/MX.iam")
                       Place(host, Face(Occ(host, "MXClamp:1"), 3), Nothing, "0", "0")

                       Assert.Equal({"基于您的选择，放置母线可能存在问题，请检查后确认是否重新放置!"}, host.Dialogs.Messages)
                       Assert.Equal(2, Occs(host).Count)
                       Assert.Equal(0.5, Param(Occ(host, "MXClamp:1"), "铜排厚度"), 6)
                   End Using
               End Sub)
    End Sub

    ''' <summary>
    ''' GetMxControlPos: faces looking at each other add both offsets; faces looking the same way
    ''' add the start offset and take off the end offset. The bar starts the start offset before
    ''' the start face.
    ''' </summary>
    <Fact>
    Public Sub The_length_takes_the_offsets_by_how_the_faces_look()
        Ui.Run(Sub()
                   Using host As New TestHost("mx/MX.iam")
                       Dim b As ComponentOccurrence = Occ(host, "MXClamp:2")
                       For Each c In {New With {.Side = 2, .Length = 83.0}, New With {.Side = 3, .Length = 81.0}}
                           Place(host, Face(Occ(host, "MXClamp:1"), 3), Face(b, c.Side), "10", "20")
                           Dim bar As ComponentOccurrence = Occs(host).Item(Occs(host).Count)
                           Assert.Equal(c.Length, Param(bar, "Length"), 6)
                           AssertRange(bar, {0, -1, 26}, {10, c.Length - 1, 27})
                       Next
                       Assert.Empty(host.Dialogs.Messages)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub A_malformed_style_line_places_nothing()
        Ui.Run(Sub()
                   Using host As New TestHost("mx/MX.iam")
                       IO.File.WriteAllText("D:\BELRIZO-File\Inventor\files\Template\TP_Style.txt", "TMY 铜 10x100" & vbLf)
                       Place(host, Face(Occ(host, "MXClamp:1"), 3), Face(Occ(host, "MXClamp:2"), 2), "0", "0")

                       Assert.Equal({"基于您的选择，放置母线可能存在问题，请检查后确认是否重新放置!"}, host.Dialogs.Messages)
                       Assert.Equal(2, Occs(host).Count)
                       Assert.Equal(0.5, Param(Occ(host, "MXClamp:1"), "铜排厚度"), 6)
                   End Using
               End Sub)
    End Sub

End Class
