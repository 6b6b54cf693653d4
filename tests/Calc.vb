Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Drives Form1 as the program joins it: the string in the top box, then Calc.
Friend Module Calc
    Public Const Sample As String = "08011800FFFF000000000001FFFEFFFD00030004FFFAFFFB00080009FFF0FFEA01EE0000FFEFFFEC0038FFD80055FFD7FFE20003001FFFE5FFFCFFFA0001FFFE0001FFF7FFFE0002FFFFFFFDFFFF000000000000FFFF0000000000000000000000000000"

    ' Header 08011800 and 24 zero taps, but for the taps (1-based) given with their 8 hex digits.
    Function PreEq(ParamArray taps() As Object) As String
        Dim text As New Text.StringBuilder("08011800")
        For tap = 1 To 24
            Dim i = Array.IndexOf(taps, tap)
            text.Append(If(i >= 0, taps(i + 1), "00000000"))
        Next
        Return text.ToString()
    End Function

    Function Decoded(ByVal text As String) As Form1
        Dim form As New Form1()
        form.Show()
        form.Controls("TextBox1").Text = text
        CType(form.Controls("Button1"), Button).PerformClick()
        Return form
    End Function

    ' Raises a protected event raiser (OnMouseDoubleClick, OnLostFocus) as the user's mouse would.
    Sub Raise(ByVal control As Control, ByVal name As String, ByVal e As EventArgs)
        GetType(Control).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, {e})
    End Sub
End Module
