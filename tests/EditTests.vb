''' <summary>
''' Tests in-place editing of the tap table: a double-click on a hex cell shows TextBox_edit over it
''' with the cell's text, and moving focus away commits the edit, recomputing the row and the
''' results. DoubleClickCell raises the protected OnMouseDoubleClick 3 pixels inside the cell, then
''' finds the editor by asking which visible child lies there. Application.DoEvents lets the
''' lost-focus handling run before the asserts.
''' </summary>
Public Class EditTests
    ' Double-clicks a cell of the tap table and returns the form's child that lies over that cell.
    Private Shared Function DoubleClickCell(ByVal form As Form1, ByVal row As Integer, ByVal column As Integer) As Control
        Dim list = CType(form.Controls("listview_taps"), ListView)
        Dim inCell = list.Items(row).SubItems(column).Bounds.Location + New Size(3, 3)
        Raise(list, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, inCell.X, inCell.Y, 0))
        Return form.GetChildAtPoint(form.PointToClient(list.PointToScreen(inCell)), GetChildAtPointSkip.Invisible)
    End Function

    <Fact>
    Public Sub EditedTapIsRecomputed()
        Using form = Decoded(Sample)
            Dim editor = DoubleClickCell(form, 8, 1)
            Assert.Same(form.Controls("TextBox_edit"), editor)
            Assert.Equal("FFEF", editor.Text)
            editor.Text = "0100"
            Assert.True(editor.Focused)
            form.Controls("TextBox1").Focus()
            Application.DoEvents()
            Dim row = CType(form.Controls("listview_taps"), ListView).Items(8).SubItems
            ' 0x0100 = 256 replaces -17, and the relative power and energy columns follow.
            Assert.Equal({"0100", "256", "0.501", "-5.9772"}, {row(1).Text, row(3).Text, row(5).Text, row(7).Text})
            Assert.Contains("Post MTE = 82336", form.Controls("TextBox2").Text)
        End Using
    End Sub

    <Fact>
    Public Sub TextThatIsNotHexKeepsTheTap()
        Using form = Decoded(Sample)
            DoubleClickCell(form, 8, 1).Text = "XYZ"
            form.Controls("TextBox1").Focus()
            Application.DoEvents()
            Dim row = CType(form.Controls("listview_taps"), ListView).Items(8).SubItems
            Assert.Equal({"FFEF", "-17"}, {row(1).Text, row(3).Text})
            Assert.Contains("Post MTE = 17089", form.Controls("TextBox2").Text)
        End Using
    End Sub

    <Fact>
    Public Sub OnlyHexColumnsOpenTheEditor()
        Using form = Decoded(Sample)
            ' Column 3 holds a decimal value, so no editor opens and the list itself lies at the
            ' point.
            Assert.Same(form.Controls("listview_taps"), DoubleClickCell(form, 8, 3))
        End Using
        Using form As New Form1()
            form.Show()
            ' Before Calc the table has no rows, so this double-click hits no cell.
            Raise(form.Controls("listview_taps"), "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, 20, 40, 0))
            Assert.False(form.Controls("TextBox_edit").Visible)
        End Using
    End Sub
End Class
