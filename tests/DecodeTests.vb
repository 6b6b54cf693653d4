Imports System.Windows.Forms.DataVisualization.Charting

''' <summary>
''' Each case below decodes the sample, or a string built by PreEq, through the form as a user
''' would, then reads the tap table, the results box or the charts.
''' </summary>
Public Class DecodeTests
    <Fact>
    Public Sub CalcFillsTableFiguresAndCharts()
        Using form = Decoded(Sample)
            Dim rows = CType(form.Controls("listview_taps"), ListView).Items
            Assert.Equal(24, rows.Count)
            ' Row 7 is the eighth tap: hex 01EE and 0000 show as 494 and 0, and its last column,
            ' the energy in dB, is the value the power chart plots at index 7.
            Assert.Equal({"8", "01EE", "0000", "494", "0", "0.9667", "0", "-0.2939"}, rows(7).SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))
            Dim results = form.Controls("TextBox2").Text
            Assert.Contains("Pre MTE = 986" & vbCrLf & "Post MTE = 17089" & vbCrLf & "Total Tap Energy (TTE) = 262111", results)
            Assert.Contains("Main tap nominal amplitude (MTNA) = 511", results)
            Assert.Contains("Tap With Highest Reflection = 11" & vbCrLf & "TDR = 76.41 meters.", results)
            Dim power = CType(form.Controls("Chart1"), Chart).Series("Power").Points
            Assert.Equal(24, power.Count)
            Assert.Equal(-0.2939, power(7).YValues(0), 4)
            Dim response = CType(form.Controls("Chart2"), Chart).Series("FreqAmp").Points
            ' The 128-point response starts at -0.5, the shifted order that
            ' FftIsForwardWithMinusHalfFirst checks.
            Assert.Equal(128, response.Count)
            Assert.Equal(-0.5, response(0).XValue)
        End Using
    End Sub

    <Fact>
    Public Sub HexFieldsAreSigned16Bit()
        Dim form As New Form1()
        ' Fields are two's complement: FFFF is 65535 - 65536 = -1, and 8000 is the most negative
        ' 16-bit value.
        Assert.Equal(-1S, form.converte_hex("FFFF"))
        Assert.Equal(494S, form.converte_hex("01EE"))
        Assert.Equal(Short.MinValue, form.converte_hex("8000"))
    End Sub

    <Fact>
    Public Sub DistanceCountsTapsAfterTheMainTap()
        Using form = Decoded(Sample)
            ' With the sample decoded, index 7 gives 0 m and index 8 gives 25.47 m for a first
            ' argument of 5.12.
            Assert.Equal(0, form.calculate_TDR2(5.12, 7))
            Assert.Equal(25.47, form.calculate_TDR2(5.12, 8), 2)
        End Using
    End Sub

    <Fact>
    Public Sub FftIsForwardWithMinusHalfFirst()
        Dim n = 8
        ' Declared with upper bound n, each array holds n + 1 elements; only 0 to n - 1 are
        ' filled.
        Dim x(n), y(n) As Form1.complex_value
        For j = 0 To n - 1
            x(j).real = Math.Cos(2 * Math.PI * j / n)
            x(j).imag = Math.Sin(2 * Math.PI * j / n)
        Next
        Call New Form1().fft_stockam(x, n, 1, 1, y)
        ' e^(+i 2 pi j / n) is frequency +1/n, which the shifted output holds at n/2 + 1.
        For k = 0 To n - 1
            Assert.Equal(If(k = n \ 2 + 1, n, 0), Math.Sqrt(y(k).real ^ 2 + y(k).imag ^ 2), 9)
        Next
    End Sub

    <Fact>
    Public Sub MicroreflectionLevelUsesTheResponsesTruePeaks()
        ' Real parts 0x0180 = 384 and 0x0020 = 32 give 20·log10(384 / 32) = 21.5836, the expected
        ' ratio; the level is its negative.
        Using form = Decoded(PreEq(8, "01800000", 10, "00200000"))
            Assert.Contains("Main Tap Ratio (MTR) = 21.5836", form.Controls("TextBox2").Text)
            Assert.Contains("Microreflection Level (MRLevel) = -21.5836", form.Controls("TextBox2").Text)
        End Using
    End Sub

    <Fact>
    Public Sub HighestReflectionComparesExactLevels()
        ' Taps 9 and 10 differ by one unit (48 against 47), so only an exact comparison picks tap
        ' 9, whose 25.47 m matches index 8 above.
        Using form = Decoded(PreEq(8, "01EE0000", 9, "00300000", 10, "002F0000"))
            Assert.Contains("Tap With Highest Reflection = 9" & vbCrLf & "TDR = 25.47 meters.", form.Controls("TextBox2").Text)
        End Using
    End Sub

    <Theory>
    <InlineData(199, "08011800")>
    <InlineData(200, "08021800")>
    <InlineData(200, "08O11800")>
    Public Sub BadInputShowsMessageAndDecodesNothing(ByVal length As Integer, ByVal header As String)
        Dim shown As Form = Nothing
        ' A Windows Forms timer ticks on the UI thread even while a modal message box runs, so the
        ' handler can close any form that is not a Form1; shown stays Nothing if none appears.
        Using closer As New Timer() With {.Interval = 100}
            AddHandler closer.Tick, Sub()
                                        shown = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) TypeOf f IsNot Form1)
                                        If shown IsNot Nothing Then shown.Close()
                                    End Sub
            closer.Start()
            ' 199 is one character short of the 200-character sample; the other cases change the
            ' header or put the letter O in it.
            Using form = Decoded((header & Sample.Substring(8)).Substring(0, length))
                Assert.NotNull(shown)
                Assert.Equal(0, CType(form.Controls("listview_taps"), ListView).Items.Count)
                Assert.Equal("", form.Controls("TextBox2").Text)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub DelayFollowsTheRippleSpacing()
        Dim ripple(127) As Double
        For i = 0 To 127
            ripple(i) = Math.Cos(2 * Math.PI * i / 16)
        Next
        Assert.Equal(1562.5, New Form1().calculate_delay(ripple, 5.12), 6)
    End Sub
End Class
