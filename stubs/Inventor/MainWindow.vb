' Stand-in for Autodesk Inventor (a CAD host program that cannot run here): its main window. It shows
' the ribbon of the active document's kind (tabs, panels, buttons: a click runs the button) and a
' tree of the active document (occurrences, bodies, faces, edges): a click on an entity picks it for
' the running selection (or answers a waiting Pick; Esc gives it no answer), a right-click on an
' occurrence opens the marking menu. A part's tree also lists its sketches' lines.
Imports System.Windows.Forms

Friend Class MainWindow
    Inherits Form

    Private ReadOnly app As Application
    Private ReadOnly ribbon As New TabControl With {.Dock = DockStyle.Top, .Height = 110}
    Private ReadOnly tree As New TreeView With {.Dock = DockStyle.Right, .Width = 480}
    ' The graphics area (nothing is drawn); the add-in's forms open over it, clear of the tree.
    Private ReadOnly graphics As New Panel With {.Dock = DockStyle.Fill, .BackColor = System.Drawing.Color.White}
    Private ReadOnly status As New Label With {.Dock = DockStyle.Bottom, .Height = 20}
    Private ReadOnly watch As New Timer With {.Interval = 1000}
    Private shown As String
    ' The tab last selected on each ribbon: a ribbon shown again (after a command opened or closed a
    ' document of another kind) comes back on it.
    Private ReadOnly selectedTabs As New Dictionary(Of Ribbon, String)
    Private shownRibbon As Ribbon

    Friend Sub New(app As Application)
        Me.app = app
        Text = "Inventor (stand-in)"
        Width = 1240
        Height = 700
        Controls.Add(graphics)
        Controls.Add(tree)
        Controls.Add(ribbon)
        Controls.Add(status)
        AddHandler app.ActiveDocumentChanged, AddressOf Refresh
        AddHandler Activated, AddressOf Refresh
        AddHandler Load, AddressOf Refresh
        AddHandler tree.NodeMouseClick, AddressOf NodeClicked
        KeyPreview = True
        AddHandler KeyDown, Sub(sender, e)
                                If e.KeyCode = Keys.Escape AndAlso app.CommandManager.PickFilter.HasValue Then
                                    app.CommandManager.PickFilter = Nothing
                                    status.Text = ""
                                End If
                            End Sub
        AddHandler FormClosing, Sub() app.CommandManager.PickFilter = Nothing
        ' A command changes the model without telling the window: the tree follows once a second.
        AddHandler watch.Tick, Sub()
                                   Try
                                       If Outline() <> shown Then FillTree()
                                       If app.CommandManager.PickFilter.HasValue Then status.Text = app.StatusBarText & " (Esc: 取消)"
                                   Catch ex As Exception
                                       status.Text = ex.Message
                                   End Try
                               End Sub
        watch.Start()
    End Sub

    ''' <summary>What the tree shows, in short: occurrences with their places and faces, bodies with their faces.</summary>
    Private Function Outline() As String
        Dim doc = TryCast(app.ActiveDocument, Document)
        If doc Is Nothing Then Return ""
        Dim s As New Text.StringBuilder(doc.FullFileName)
        If TypeOf doc Is AssemblyDocument Then
            For Each occ As ComponentOccurrence In CType(doc, AssemblyDocument).ComponentDefinition.Occurrences
                s.Append(occ.Name).Append(occ.Suppressed).Append(occ.Transformation.Translation.ToString())
                If Not occ.Suppressed Then s.Append(occ.SurfaceBodies.List.Sum(Function(b) b.Faces.Count))
            Next
        ElseIf TypeOf doc Is PartDocument Then
            For Each body As SurfaceBody In CType(doc, PartDocument).ComponentDefinition.SurfaceBodies
                s.Append(body.Name).Append(body.Faces.Count).Append(body.RangeBox.MaxPoint.ToString())
            Next
            For Each sk As PlanarSketch In CType(doc, PartDocument).ComponentDefinition.Sketches
                s.Append(sk.Name).Append(sk.SketchLines.Count)
            Next
        ElseIf TypeOf doc Is DrawingDocument Then
            s.Append(CType(doc, DrawingDocument).Outline())
        End If
        Return s.ToString()
    End Function

    ''' <summary>The ribbon that Inventor shows for the active document.</summary>
    Friend Function ActiveRibbon() As Ribbon
        Dim name = "ZeroDoc"
        If app.ActiveDocument IsNot Nothing Then
            Select Case app.ActiveDocument.DocumentType
                Case DocumentTypeEnum.kPartDocumentObject : name = "Part"
                Case DocumentTypeEnum.kAssemblyDocumentObject : name = "Assembly"
                Case DocumentTypeEnum.kDrawingDocumentObject : name = "Drawing"
            End Select
        End If
        Return app.UserInterfaceManager.Ribbons.Item(name)
    End Function

    Public Overloads Sub Refresh()
        If shownRibbon IsNot Nothing AndAlso ribbon.SelectedTab IsNot Nothing Then selectedTabs(shownRibbon) = ribbon.SelectedTab.Name
        shownRibbon = ActiveRibbon()
        ribbon.TabPages.Clear()
        For Each tab As RibbonTab In shownRibbon.RibbonTabs
            Dim page As New TabPage(tab.DisplayName) With {.Name = tab.InternalName}
            Dim flow As New FlowLayoutPanel With {.Dock = DockStyle.Fill}
            For Each panel As RibbonPanel In tab.RibbonPanels
                If Not panel.Visible Then Continue For
                Dim box As New GroupBox With {.Text = panel.DisplayName, .Name = panel.InternalName, .AutoSize = True, .AutoSizeMode = AutoSizeMode.GrowAndShrink}
                Dim inner As New FlowLayoutPanel With {.Location = New Drawing.Point(3, 16), .AutoSize = True, .WrapContents = False}
                For Each ctl As CommandControl In panel.CommandControls
                    Dim def = ctl.ControlDefinition
                    Dim b As New Button With {.Text = def.DisplayName, .Name = def.InternalName, .AutoSize = True, .Enabled = def.Enabled}
                    AddHandler b.Click, Sub() Run(def)
                    inner.Controls.Add(b)
                Next
                box.Controls.Add(inner)
                flow.Controls.Add(box)
            Next
            page.Controls.Add(flow)
            ribbon.TabPages.Add(page)
        Next
        Dim selected As String = Nothing
        If selectedTabs.TryGetValue(shownRibbon, selected) AndAlso ribbon.TabPages.ContainsKey(selected) Then ribbon.SelectedTab = ribbon.TabPages(selected)
        FillTree()
        status.Text = app.StatusBarText
    End Sub

    Private Shared Sub Run(def As ControlDefinition)
        Dim b = TryCast(def, ButtonDefinition)
        If b IsNot Nothing Then b.Execute()
    End Sub

    Private Sub FillTree()
        shown = Outline()
        tree.Nodes.Clear()
        Dim doc = app.ActiveDocument
        If doc Is Nothing Then Return
        Dim root = tree.Nodes.Add(doc.DisplayName)
        If TypeOf doc Is AssemblyDocument Then
            For Each occ As ComponentOccurrence In CType(doc, AssemblyDocument).ComponentDefinition.Occurrences
                AddOccurrence(root, occ)
            Next
        ElseIf TypeOf doc Is PartDocument Then
            For Each body As SurfaceBody In CType(doc, PartDocument).ComponentDefinition.SurfaceBodies
                AddBody(root, body)
            Next
            For Each sk As PlanarSketch In CType(doc, PartDocument).ComponentDefinition.Sketches
                Dim n = root.Nodes.Add(sk.Name)
                Dim i = 0
                For Each l As SketchLine In sk.SketchLines
                    i += 1
                    Dim g = l.Geometry3d
                    n.Nodes.Add("直线" & i & " " & Describe(g.StartPoint) & "-" & Describe(g.EndPoint)).Tag = l
                Next
            Next
        ElseIf TypeOf doc Is DrawingDocument Then
            CType(doc, DrawingDocument).FillTree(root)
        End If
        root.Expand()
    End Sub

    Private Sub AddOccurrence(parent As TreeNode, occ As ComponentOccurrence)
        Dim n = parent.Nodes.Add(occ.Name & If(occ.Suppressed, " (抑制)", ""))
        n.Tag = occ
        If occ.Suppressed Then Return
        If occ.DefinitionDocumentType = DocumentTypeEnum.kAssemblyDocumentObject Then
            For Each s As ComponentOccurrence In occ.SubOccurrences
                AddOccurrence(n, s)
            Next
        Else
            For Each body As SurfaceBody In occ.SurfaceBodies
                AddBody(n, body)
            Next
        End If
    End Sub

    Private Shared Sub AddBody(parent As TreeNode, body As SurfaceBody)
        Dim n = parent.Nodes.Add(body.Name)
        n.Tag = body
        Dim i = 0
        For Each f As Face In body.Faces
            i += 1
            Dim fn = n.Nodes.Add("面" & i & " " & Describe(f.PointOnFace))
            fn.Tag = f
            Dim k = 0
            For Each e As Edge In f.Edges
                k += 1
                fn.Nodes.Add("边" & k & " " & Describe(e.PointOnEdge)).Tag = e
            Next
        Next
    End Sub

    Private Shared Function Describe(p As Point) As String
        Return String.Format("({0:0.##}, {1:0.##}, {2:0.##})", p.X, p.Y, p.Z)
    End Function

    Private Sub NodeClicked(sender As Object, e As TreeNodeMouseClickEventArgs)
        Dim entity = e.Node.Tag
        ' A click on the +/- box only expands or collapses the node.
        If entity Is Nothing OrElse tree.HitTest(e.Location).Location = TreeViewHitTestLocations.PlusMinus Then Return
        If e.Button = MouseButtons.Right Then
            Dim menu = app.RaiseLinearMarkingMenu(entity)
            Dim strip As New ContextMenuStrip
            For Each ctl As CommandControl In menu
                Dim def = ctl.ControlDefinition
                strip.Items.Add(def.DisplayName, Nothing, Sub() Run(def))
            Next
            strip.Show(tree, e.Location)
            Return
        End If
        Dim pick = app.CommandManager.PickFilter
        If pick.HasValue Then
            If pick.Value = SelectionFilterEnum.kSketchCurveLinearFilter AndAlso Not TypeOf entity Is SketchLine Then Return
            app.CommandManager.PickAnswer = entity
            app.CommandManager.PickFilter = Nothing
            status.Text = ""
            Return
        End If
        Dim p As Point = Nothing
        If TypeOf entity Is Face Then p = CType(entity, Face).PointOnFace
        If TypeOf entity Is Edge Then p = CType(entity, Edge).PointOnEdge
        ' An edge under a face, while only faces may be picked, picks that face near the edge: the
        ' commands that take the nearest edge of the picked point then take this one.
        If TypeOf entity Is Edge AndAlso e.Node.Parent IsNot Nothing AndAlso TypeOf e.Node.Parent.Tag Is Face AndAlso app.CommandManager.PicksOnlyFaces() Then
            Dim centre = CType(e.Node.Parent.Tag, Face).PointOnFace
            entity = e.Node.Parent.Tag
            p = New Point(p.X + (centre.X - p.X) * 0.1, p.Y + (centre.Y - p.Y) * 0.1, p.Z + (centre.Z - p.Z) * 0.1)
        End If
        Try
            app.SelectEntity(entity, p)
        Catch ex As InvalidOperationException
            status.Text = ex.Message
        End Try
    End Sub
End Class
