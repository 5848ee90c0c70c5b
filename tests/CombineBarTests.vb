Imports Inventor

''' <summary>合并水平排 (CombineBar), on split/Halves.ipt: two bars per phase A, B, C, end to end along X.</summary>
Public Class CombineBarTests

    <Fact>
    Public Sub Joins_each_checked_phase_into_one_bar_that_打断母线_then_splits()
        Ui.Run(Sub()
                   Using host As New TestHost("split/Halves.ipt")
                       host.Click("ComBarCmd")
                       Dim form = TestHost.Forms(Of DALVEVIO.CombineBar)().Single()
                       ' With cbXSC unchecked, phase C is left out, so C1 and C2 stay separate
                       ' while A and B are each joined into one body.
                       BarForms.Ctl(Of CheckBox)(form, "cbXSC").Checked = False
                       BarForms.Press(form, "btnOK")

                       Dim part As PartComponentDefinition = host.App.ActiveDocument.ComponentDefinition
                       Assert.Equal({"A1", "B1", "C1", "C2"}, part.SurfaceBodies.Cast(Of SurfaceBody)().Select(Function(b) b.Name))
                       ' Each phase is read from bodies whose faces carry the given appearance
                       ' name; the joined body spans 0..200 as one piece.
                       Assert.Equal({"0..200, 0"}, SplitBarsTests.Pieces(part, "221,221,13"))
                       Assert.Equal({"0..200, 0"}, SplitBarsTests.Pieces(part, "13,157,13"))
                       ' The unjoined phase still shows its two pieces, 0..100 and 100..200.
                       Assert.Equal({"0..100, 0", "100..200, 0"}, SplitBarsTests.Pieces(part, "178,0,0"))
                       Assert.True(part.SurfaceBodies.Item(1).Faces.Cast(Of Face)().All(Function(f) f.Appearance.DisplayName = "221,221,13"))
                       ' The whole change is wrapped in one transaction named 合并水平排, and that
                       ' transaction has ended.
                       Assert.Equal("ended", host.App.TransactionManager.Transactions.Single(Function(t) t.DisplayName = "合并水平排").State)
                       Assert.Empty(TestHost.Forms(Of DALVEVIO.CombineBar)())

                       SplitBarsTests.Split(host, "A")
                       ' 打断母线 then splits the joined A bar into two pieces that overlap between 30
                       ' and 38.
                       Assert.Equal({"0..38, 8", "30..200, 8"}, SplitBarsTests.Pieces(part, "221,221,13"))
                       Assert.Empty(host.Dialogs.Messages)
                   End Using
               End Sub)
    End Sub

End Class
