Imports Inventor

''' <summary>Loading the add-in (Activate) builds its ribbon UI, and its buttons reach their handlers.</summary>
Public Class LoadAddInTests

    ''' <summary>
    ''' The panel's order is kept, so Assert.Equal on these arrays checks both which buttons exist
    ''' and their sequence.
    ''' </summary>
    Private Shared Function Names(panel As RibbonPanel) As String()
        Return panel.CommandControls.Cast(Of CommandControl)().Select(Function(c) c.ControlDefinition.InternalName).ToArray()
    End Function

    <Fact>
    Public Sub Activate_places_the_buttons_on_the_three_ribbons_in_order()
        Ui.Run(Sub()
                   ' Only an assembly is open, yet the Part and Drawing ribbons are checked too.
                   ' Activate must therefore fill all three ribbons at once, not just the active
                   ' document's.
                   Using host As New TestHost("cabinet/Cabinet.iam")
                       Dim ribbons As Ribbons = host.App.UserInterfaceManager.Ribbons

                       ' Tabs and panels are looked up by internal name, and the display name 星河工具
                       ' is checked separately.
                       Dim tools As RibbonTab = ribbons.Item("Assembly").RibbonTabs.Item("EVVIFENTools")
                       Assert.Equal("星河工具", tools.DisplayName)
                       Assert.Equal({"ALLPrar", "PlaceSupportCmd", "PlaceMXCmd", "PlaceTPCmd", "PlaceHoleCmd", "PlaceHoleGDCmd",
                                     "PlaceBreakTPCmd", "RenameFileCmd", "CreateTPDrawingCmd"}, Names(tools.RibbonPanels.Item("TPGen")))
                       Assert.Equal({"aiDesignCheckAss", "SafeDisCmd"}, Names(tools.RibbonPanels.Item("AICheck")))

                       Dim model As RibbonPanels = ribbons.Item("Part").RibbonTabs.Item("id_TabModel").RibbonPanels
                       Dim panels As List(Of String) = model.Cast(Of RibbonPanel)().Select(Function(p) p.InternalName).ToList()
                       ' AIcheck must sit directly before id_PanelP_ConvertSheetMetal. For
                       ' example, if that panel is at index 5, AIcheck must be at 4.
                       Assert.Equal(panels.IndexOf("id_PanelP_ConvertSheetMetal") - 1, panels.IndexOf("AIcheck"))
                       Assert.Equal({"aiDesignCheckPart", "ComBarCmd", "PlaceBreakMXCmd", "Drw4BarCmd", "PartCombineCmd"}, Names(model.Item("AIcheck")))

                       Dim views As RibbonTab = ribbons.Item("Drawing").RibbonTabs.Item("id_TabPlaceViews")
                       Assert.Equal({"RepairDraw", "SetDraw"}, Names(views.RibbonPanels.Item("MysSample")))
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub RenameFile_opens_its_form_in_an_assembly()
        Ui.Run(Sub()
                   Using host As New TestHost("cabinet/Cabinet.iam")
                       ' Assert.Single requires exactly one RenameTpFile form after the click when
                       ' an assembly is active.
                       host.Click("RenameFileCmd")
                       Assert.Single(TestHost.Forms(Of DALVEVIO.RenameTpFile)())
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub RenameFile_does_nothing_in_a_part()
        Ui.Run(Sub()
                   Using host As New TestHost("cabinet/Bar.ipt")
                       ' The same click with a part active must leave no RenameTpFile form open.
                       host.Click("RenameFileCmd")
                       Assert.Empty(TestHost.Forms(Of DALVEVIO.RenameTpFile)())
                   End Using
               End Sub)
    End Sub

End Class
