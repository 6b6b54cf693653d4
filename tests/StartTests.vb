''' <summary>
''' Checks that a shown Form1 carries the version title and the eight tap-table headers in order,
''' before any input is decoded.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub WindowOpensWithTitleAndTapTableHeaders()
        Using form As New Form1()
            form.Show()
            Assert.Equal("Docsis Pre-eq Decoder Version 1.5.0.2", form.Text)
            Dim headers = CType(form.Controls("listview_taps"), ListView).Columns.Cast(Of ColumnHeader).Select(Function(c) c.Text)
            Assert.Equal({"Tap #", "Real", "Img", "Real (Val)", "Img (Val)", "Real (RelPwr)", "Img (RelPwr)", "Energy (db)"}, headers)
        End Using
    End Sub
End Class
