''' <summary>
''' Tests drive Form1's mapping grid behind the gate: the row buttons, the calculator opened by
''' double-clicking a hex cell, and drag-and-drop reordering. Each test works on the form's
''' midiMappings list through the FormDriver helpers. After changing that list directly, a test
''' calls Rebind, so the grid rows show the same objects the list holds. The drag test then checks
''' routing by feeding a message through Receive and reading the output monitor through Sent.
''' </summary>
Public Class MappingTableTests
    ''' <summary>Add appends the default row and selects it; Copy appends a copy of the selected row; Remove drops the selected row.</summary>
    <Fact>
    Public Sub RowButtons_AddCopyAndRemoveRows()
        BehindGate(Sub(form)
            Dim grid = Member(Of DataGridView)(form, "dgvMappings")
            Member(Of Button)(form, "btnAddMapping").PerformClick()
            Dim added = Mappings(form).Single()
            Assert.Equal({"90 00 40", "90 00 4F", "B0 07 7F", "", "", "Info"}, {added.InputHexStart, added.InputHexEnd, added.OutputHex, added.PlayoutHex, added.PlayoutHex3, added.FaderBehavior})
            ' Assert.Same checks that the grid's current row is the very object in the list, not
            ' an equal copy.
            Assert.Same(added, grid.CurrentRow.DataBoundItem)

            ' The output is edited on the object so the copy can be seen to carry the edited
            ' value, and the current cell is set because Copy acts on the selected row.
            added.OutputHex = "90 3C 7F"
            grid.CurrentCell = grid.Rows(0).Cells(0)
            Member(Of Button)(form, "btnCopyMapping").PerformClick()
            Dim copy = Mappings(form)(1)
            ' NotSame shows that Copy added a new object rather than the same reference twice.
            Assert.NotSame(added, copy)
            Assert.Equal({"90 00 40", "90 00 4F", "90 3C 7F", "Info"}, {copy.InputHexStart, copy.InputHexEnd, copy.OutputHex, copy.FaderBehavior})

            grid.CurrentCell = grid.Rows(0).Cells(0)
            Member(Of Button)(form, "btnRemoveMapping").PerformClick()
            Assert.Same(copy, Mappings(form).Single())
            Assert.Same(copy, grid.Rows(0).DataBoundItem)
        End Sub)
    End Sub

    ''' <summary>
    ''' A double-click on a hex cell opens the calculator with the cell's message; OK writes the
    ''' composed hex back (data above 127 clamped), Cancel leaves the cell as it was.
    ''' </summary>
    <Fact>
    Public Sub DoubleClickOnAHexCell_OpensTheCalculator_AndOkWritesItsHex()
        BehindGate(Sub(form)
            Dim mapping = Row("B0 00 06", "90 3C 7F")
            ' Data2 FF is above 127, so the calculator clamps it: opening gives B0, 00, min(127,
            ' 255) = 127, and OK writes back "B0 00 7F".
            mapping.InputHexEnd = "B0 00 FF"
            Mappings(form).Add(mapping)
            Rebind(form)
            Dim grid = Member(Of DataGridView)(form, "dgvMappings")
            Dim shown As String = Nothing
            ' Records the dialog's lblHex text before answering, then raises a left double-click
            ' on row 0 of the named column.
            Dim calculate = Sub(column As String, answer As Action(Of Form))
                Dim seen = AnswerDialogs(Sub(dialog)
                    shown = Find(Of Label)(dialog, "lblHex").Text
                    answer(dialog)
                End Sub)
                CallMember(form, "dgvMappings_CellMouseDoubleClick", grid, New DataGridViewCellMouseEventArgs(grid.Columns(column).Index, 0, 1, 1, New MouseEventArgs(MouseButtons.Left, 2, 1, 1, 0)))
                ' The dialog is answered from a timer tick, so the message loop must be pumped
                ' until the answer has run.
                Assert.True(PumpUntil(Function() seen.Count = 1))
            End Sub

            calculate("OutputHex", Click("OK"))
            Assert.Equal("90 3C 7F", shown)
            Assert.Equal("90 3C 7F", mapping.OutputHex)

            calculate("InputHexEnd", Click("OK"))
            Assert.Equal("B0 00 7F", shown)
            Assert.Equal("B0 00 7F", mapping.InputHexEnd)

            ' Data2 is changed before Cancel, so an unchanged OutputHex shows that Cancel discards
            ' the edit.
            calculate("OutputHex", Sub(dialog)
                Find(Of NumericUpDown)(dialog, "numData2").Value = 5
                Click("Cancel")(dialog)
            End Sub)
            Assert.Equal("90 3C 7F", mapping.OutputHex)
        End Sub)
    End Sub

    ''' <summary>
    ''' Dragging a row onto another moves it there, down or up, and routing follows the new order; a
    ''' drop outside the rows changes nothing; a dragged current row whose editor is open leaves
    ''' every other row's values as they were.
    ''' </summary>
    <Fact>
    Public Sub DraggingARowOntoAnother_MovesIt()
        BehindGate(Sub(form)
            ' Row b has an empty start, so it continues whichever row sits above it.
            Dim a = Row("B0 07 00", "90 01 7F"), b = Row("", "90 02 7F"), c = Row("B0 08 00", "90 03 7F")
            Mappings(form).AddRange({a, b, c})
            Rebind(form)
            Dim grid = Member(Of DataGridView)(form, "dgvMappings")
            ' Gives client coordinates; the drop event takes screen coordinates, so the drag
            ' lambda converts the drop point with PointToScreen.
            Dim centreOf = Function(rowIndex As Integer)
                Dim cell = grid.GetCellDisplayRectangle(0, rowIndex, False)
                Return New Point(cell.X + cell.Width \ 2, cell.Y + cell.Height \ 2)
            End Function
            Dim drag = Sub(rowIndex As Integer, dropAt As Point)
                Dim start = centreOf(rowIndex)
                CallMember(form, "dgvMappings_MouseDown", grid, New MouseEventArgs(MouseButtons.Left, 1, start.X, start.Y, 0))
                Dim data As New DataObject(grid.Rows(rowIndex))
                Dim over As New DragEventArgs(data, 1, 0, 0, DragDropEffects.Move, DragDropEffects.None)
                CallMember(form, "dgvMappings_DragOver", grid, over)
                Assert.Equal(DragDropEffects.Move, over.Effect)
                Dim screen = grid.PointToScreen(dropAt)
                CallMember(form, "dgvMappings_DragDrop", grid, New DragEventArgs(data, 0, screen.X, screen.Y, DragDropEffects.Move, DragDropEffects.Move))
            End Sub

            ' Row b dropped onto c gives a, c, b; b now continues c, so "B0 08 40" matches c and
            ' sends c's output followed by b's.
            drag(1, centreOf(2))
            Assert.Equal({a, c, b}, Mappings(form))
            Assert.Same(c, grid.Rows(1).DataBoundItem)
            Receive(form, "B0 08 40")
            Assert.Equal({"90 03 7F", "90 02 7F"}, Sent(form))

            drag(2, centreOf(0))
            Assert.Equal({b, a, c}, Mappings(form))
            ' A point 5 pixels above the grid's bottom edge lies below the three rows, so the drop
            ' hits no row.
            drag(0, New Point(grid.Width \ 2, grid.Height - 5))
            Assert.Equal({b, a, c}, Mappings(form))

            ' Dragging a row while its editor is open must not write the edited value into another
            ' row, which the start values then confirm.
            grid.CurrentCell = grid.Rows(2).Cells(0)
            grid.BeginEdit(False)
            drag(2, centreOf(0))
            Assert.Equal({c, b, a}, Mappings(form))
            Assert.Equal({"B0 08 00", "", "B0 07 00"}, Mappings(form).Select(Function(m) m.InputHexStart))
        End Sub)
    End Sub
End Class
