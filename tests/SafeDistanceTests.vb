Imports Inventor

''' <summary>安全距离: clearances between the phase bars A, B, C, N and the cabinet, read from the form's table.</summary>
Public Class SafeDistanceTests

    ''' <summary>The table's cells as text, row by row, and whether each is red.</summary>
    Private Shared Function Table(form As DALVEVIO.SafeDistance, ByRef red As List(Of String)) As String()()
        ' Cells are read from the grid named DataGridView2, so the helper depends on that control
        ' name.
        Dim grid = DirectCast(form.Controls("DataGridView2"), DataGridView)
        red = New List(Of String)
        For Each row As DataGridViewRow In grid.Rows
            For Each cell As DataGridViewCell In row.Cells
                ' The key for a red cell is the row's first cell joined to the column header, so
                ' the cell in row C under column N gives "CN" and row A under 柜 gives "A柜".
                If cell.Style.BackColor = System.Drawing.Color.Red Then red.Add(row.Cells(0).Value & grid.Columns(cell.ColumnIndex).HeaderText)
            Next
        Next
        ' Each row keeps its label cell first, giving six strings: the label, the four phases,
        ' then the cabinet.
        Return grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) CStr(c.Value)).ToArray()).ToArray()
    End Function

    <Fact>
    Public Sub Measures_the_phases_and_the_cabinet_draws_the_gaps_and_removes_them_on_closing()
        Ui.Run(Sub()
                   Using host As New TestHost("phases/Phases.iam")
                       host.Click("SafeDisCmd")
                       Dim form = TestHost.Forms(Of DALVEVIO.SafeDistance)().Single()
                       Dim red As List(Of String) = Nothing

                       ' The grid is symmetric with "-" on the diagonal; C–N reads 0 because those
                       ' bars touch.
                       Assert.Equal({({"A", "-", "120", "250", "260", "10"}),
                                     ({"B", "120", "-", "120", "130", "140"}),
                                     ({"C", "250", "120", "-", "0", "270"}),
                                     ({"N", "260", "130", "0", "-", "280"})}, Table(form, red))
                       ' Only the cells holding 10 and 0 are red; 120 and above are not.
                       Assert.Equal({"A柜", "CN", "NC"}, red)
                       Assert.Empty(host.Dialogs.Messages)

                       ' A line and a label for each pair that does not touch (all but C–N), the line as long as its label says.
                       Dim doc As AssemblyDocument = host.App.ActiveDocument
                       ' The drawing is read back from the client graphics named 安全距离, the set
                       ' that closing the form must clear.
                       Dim nodes = doc.ComponentDefinition.ClientGraphicsCollection.Item("安全距离").Cast(Of GraphicsNode)().ToArray()
                       ' Nine pairs that do not touch (five among the phases plus four against the
                       ' cabinet), with two nodes each: 9 × 2 = 18.
                       Assert.Equal(18, nodes.Length)
                       Dim labels As New List(Of String)
                       ' Nodes come in pairs: the even one holds the line and the next one its
                       ' label.
                       For i = 0 To nodes.Length - 1 Step 2
                           Dim line As LineStripGraphics = nodes(i).Item(1)
                           Dim label As TextGraphics = nodes(i + 1).Item(1)
                           labels.Add(label.Text)
                           ' The line's length is in centimetres and the label is in millimetres,
                           ' so a 12 cm line must read "120"; rounding to six places absorbs
                           ' floating-point noise.
                           Assert.Equal(CDbl(label.Text), Math.Round(line.CoordinateSet(1).DistanceTo(line.CoordinateSet(2)) * 10, 6))
                       Next
                       ' Labels follow the table's upper triangle row by row with C–N skipped:
                       ' A–B, A–C, A–N, A–柜, B–C, B–N, B–柜, C–柜, N–柜.
                       Assert.Equal({"120", "250", "260", "10", "120", "130", "140", "270", "280"}, labels)

                       ' The touching pair C–N is highlighted with the two bars.
                       Dim cn As HighlightSet = doc.HighlightSets(7)
                       Assert.Equal({"C:1", "N:1"}, cn.Cast(Of ComponentOccurrence)().Select(Function(o) o.Name))

                       ' Closing must undo the drawing: both the client graphics and their data
                       ' sets go back to zero.
                       form.Close()
                       Assert.Equal(0, doc.ComponentDefinition.ClientGraphicsCollection.Count)
                       Assert.Equal(0, doc.GraphicsDataSetsCollection.Count)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub Without_N_bars_the_N_row_and_column_show_a_dash()
        Ui.Run(Sub()
                   Using host As New TestHost("phases/NoN.iam")
                       host.Click("SafeDisCmd")
                       Dim form = TestHost.Forms(Of DALVEVIO.SafeDistance)().Single()
                       Dim red As List(Of String) = Nothing

                       ' With no N bars, every cell in N's row and column is a dash, including N
                       ' against the cabinet.
                       Assert.Equal({({"A", "-", "120", "250", "-", "10"}),
                                     ({"B", "120", "-", "120", "-", "140"}),
                                     ({"C", "250", "120", "-", "-", "270"}),
                                     ({"N", "-", "-", "-", "-", "-"})}, Table(form, red))
                       ' C–N no longer exists, so only A against the cabinet (10) stays red.
                       Assert.Equal({"A柜"}, red)
                       Assert.Empty(host.Dialogs.Messages)
                   End Using
               End Sub)
    End Sub

    ''' <summary>The suppressed A bar cannot be measured: each of its four pairs reports the error and shows a dash, the others keep their cells.</summary>
    <Fact>
    Public Sub A_pair_that_cannot_be_measured_keeps_its_place_in_the_table()
        Ui.Run(Sub()
                   Using host As New TestHost("phases/Suppressed.iam")
                       host.Click("SafeDisCmd")
                       Dim form = TestHost.Forms(Of DALVEVIO.SafeDistance)().Single()
                       Dim red As List(Of String) = Nothing

                       ' Every cell in A's row and column is a dash, while B, C and N keep the
                       ' same values as the full assembly.
                       Assert.Equal({({"A", "-", "-", "-", "-", "-"}),
                                     ({"B", "-", "-", "120", "130", "140"}),
                                     ({"C", "-", "120", "-", "0", "270"}),
                                     ({"N", "-", "130", "0", "-", "280"})}, Table(form, red))
                       Assert.Equal({"CN", "NC"}, red)
                       ' One message for each pair that involves A: A–B, A–C, A–N and A–柜.
                       Assert.Equal(4, host.Dialogs.Messages.Count)
                       Assert.All(host.Dialogs.Messages, Sub(m) Assert.StartsWith("检查错误：", m))
                   End Using
               End Sub)
    End Sub

End Class
