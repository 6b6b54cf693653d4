''' <summary>
''' Decodes a 200-character hex string holding 24 complex equalizer taps into signed 16-bit values,
''' derives energy ratios, a spectral ripple figure and a reflection distance from them, and shows
''' the results in a text box, a tap list and two charts. Button1_Click validates and parses the
''' string into the shared pre_eq_data, then calls calcula. calcula computes the metrics, refills
''' the list through atualiza_listview_taps and runs fft_stockam for the frequency chart.
''' Double-clicking a hex cell opens an overlay text box. When that box loses focus, the edited tap
''' is written back into pre_eq_data and calcula runs again.
''' </summary>
Public Class Form1

    ''' <summary>
    ''' Set by the double-click handler and read again when the overlay loses focus, so between
    ''' those two events it names the cell being edited.
    ''' </summary>
    Dim hitinfo As ListViewHitTestInfo
    Public taps_per_symbol, main_tap_location, num_taps As Integer
    Public string_len As Integer

    ''' <summary>
    ''' Complex number used as the element type of the FFT input and output buffers.
    ''' </summary>
    Public Structure complex_value
        Public real As Double
        Public imag As Double

    End Structure


    ''' <summary>
    ''' Holds the decoded header, the per-tap data and the derived metrics. Energies are sums of
    ''' squared raw tap values, the ratio fields are in dB, and the peak fields describe the FFT
    ''' magnitude curve by bin index.
    ''' </summary>
    Public Structure pre_eq_struct
        Public main_tap_location As Integer
        Public taps_per_symbol As Integer
        Public num_taps As Integer
        Public tap_info() As tap_data
        Public MTNA, MTNE As Double
        Public PreMTE, PostMTE, TTE As Double
        Public MTC, MTR As Double
        Public NMTER As Double
        Public PREMTTER, POSTMTTER As Double
        Public PPESR As Double
        Public MRL As Double
        Public max_peak As Double
        Public max_peak_pos As Double
        Public min_peak As Double
        Public min_peak_pos As Double

    End Structure
    ''' <summary>
    ''' One tap as read from the input: the 4-digit hex text kept for display and editing, its
    ''' two's-complement value, the values scaled by the main tap's nominal amplitude, and their
    ''' magnitude in dB.
    ''' </summary>
    Public Structure tap_data
        Public real_txt As String
        Public imag_txt As String
        Public real As Int16
        Public imag As Int16
        Public rel_pwr_real As Double
        Public rel_pwr_imag As Double
        Public rel_pwr_mag As Double  'relative Power of the tap, (in dB)
        ''' <summary>
        ''' Declared without a type, so it is an Object; both writers store a Double equal to real
        ''' squared plus imag squared.
        ''' </summary>
        Public TE   'Total Energy
    End Structure

    ''' <summary>
    ''' Single shared record: Button1_Click fills it, the edit handler patches single taps, and
    ''' calcula reads the taps and writes every metric back into it.
    ''' </summary>
    Private pre_eq_data As pre_eq_struct


    ''' <summary>
    ''' The overlay editor starts hidden, and the list gets its headers before any data exists.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TextBox_edit.Hide()
        TextBox_edit.Focus()
        listview_taps.FullRowSelect = True
        initialize_listview_taps()
        Me.Text += " Version 1.5.0.2"

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' Layout is an 8-character header followed by 24 taps of 8 characters each (4 real, 4
        ' imag), so 8 + 24 * 8 = 200. Characters 6 and 7 of the header are never read.
        string_len = TextBox1.TextLength
        If string_len <> 200 Then
            MessageBox.Show("Error: input string must have 200 chars. Actual size is  " & string_len.ToString)
            Exit Sub
        End If
        If Not TextBox1.Text.All(AddressOf Uri.IsHexDigit) Then
            MessageBox.Show("Error: input string must hold hex digits only")
            Exit Sub
        End If


        ' Header fields are 2-digit hex bytes: main tap location at chars 0-1, taps per symbol at
        ' 2-3 and tap count at 4-5.
        pre_eq_data.main_tap_location = Convert.ToInt16(TextBox1.Text.Substring(0, 2), 16)
        pre_eq_data.num_taps = Convert.ToInt16(TextBox1.Text.Substring(4, 2), 16)
        pre_eq_data.taps_per_symbol = Convert.ToInt16(TextBox1.Text.Substring(2, 2), 16)

        ' Only the layout with the main tap at position 8 of 24 taps, one per symbol, is decoded.
        ' Any other layout is rejected here.
        If pre_eq_data.main_tap_location <> 8 Or pre_eq_data.taps_per_symbol <> 1 Or pre_eq_data.num_taps <> 24 Then
            MessageBox.Show("Error: invalid data. Will work only for modems with main tap at position #8 and 24 taps")
            Exit Sub
        End If

        ' ReDim with num_taps gives indices 0 to 24; only 0 to 23 are filled and read.
        ReDim pre_eq_data.tap_info(pre_eq_data.num_taps)

        ' i steps by 2, so i * 4 advances 8 characters per tap and i / 2 is the tap index. For
        ' example, i = 2 reads real from chars 16-19 and imag from 20-23 into tap 1, and the last
        ' pass, i = 46, ends at char 199.
        For i = 0 To (pre_eq_data.num_taps - 1) * 2 Step 2
            Dim temp_str_real As String = TextBox1.Text.Substring(8 + i * 4, 4)
            Dim temp_str_imag As String = TextBox1.Text.Substring(12 + i * 4, 4)
            Dim real, imag As Int16
            Dim Energy_Real As Double, Energy_Imag As Double
            ' Four hex digits are read as two's complement, so "FFFF" gives -1 and "8000" gives
            ' -32768.
            real = converte_hex(temp_str_real)
            imag = converte_hex(temp_str_imag)
            pre_eq_data.tap_info(i / 2).real_txt = temp_str_real
            pre_eq_data.tap_info(i / 2).real = real
            pre_eq_data.tap_info(i / 2).imag_txt = temp_str_imag
            pre_eq_data.tap_info(i / 2).imag = imag
            ' Squaring is done in Double, so 32768 squared cannot overflow Int16; the zero
            ' branches give the same result as squaring.
            If real = 0 Then
                Energy_Real = 0
            Else
                Energy_Real = Convert.ToDouble(real) * Convert.ToDouble(real)
            End If
            If imag = 0 Then
                Energy_Imag = 0
            Else
                Energy_Imag = Convert.ToDouble(imag) * Convert.ToDouble(imag)
            End If

            pre_eq_data.tap_info(i / 2).TE = Energy_Real + Energy_Imag
        Next

        initialize_listview_taps()
        calcula()

    End Sub

    ''' <summary>
    ''' Recomputes every metric from tap_info and rewrites TextBox2, the list and both charts. It
    ''' reads TE, real and imag for taps 0 to num_taps - 1, so it only works after a successful
    ''' parse has filled them.
    ''' </summary>
    Sub calcula()
        TextBox2.Clear()
        TextBox2.Text = "String Len = " & string_len.ToString & " chars" & vbCrLf & "Main tap location = " & pre_eq_data.main_tap_location.ToString & vbCrLf & "Taps per symbol = " & pre_eq_data.taps_per_symbol.ToString & vbCrLf & "Number of taps  = " & pre_eq_data.num_taps.ToString & vbCrLf

        Dim i As Integer
        '' Calcula potencia do canal ate um simbolo antes do main_tap         
        pre_eq_data.PreMTE = 0
        ' The location is 1-based, so the main tap sits at index 7; this sums indices 0 to 6, the
        ' 7 taps before it.
        For i = 0 To pre_eq_data.main_tap_location - 2
            pre_eq_data.PreMTE += pre_eq_data.tap_info(i).TE
        Next

        TextBox2.Text += "Pre MTE = " & pre_eq_data.PreMTE & vbCrLf


        '' Calcula potencia do canal a partir de um simbolo depois do main_tap
        pre_eq_data.PostMTE = 0
        ' Sums indices 8 to 23, the 16 taps after the main tap.
        For i = pre_eq_data.main_tap_location To pre_eq_data.num_taps - 1
            pre_eq_data.PostMTE += pre_eq_data.tap_info(i).TE
        Next
        TextBox2.Text += "Post MTE = " & pre_eq_data.PostMTE & vbCrLf


        '' Potencia total do canal = Pre+Pos+MainTap
        pre_eq_data.TTE = pre_eq_data.PreMTE + pre_eq_data.tap_info(pre_eq_data.main_tap_location - 1).TE + pre_eq_data.PostMTE
        TextBox2.Text += "Total Tap Energy (TTE) = " & pre_eq_data.TTE & vbCrLf

        ' Smallest 2^k - 1 at or above the main tap amplitude. For example, real 1900 and imag 0
        ' give log2(1900) ≈ 10.89, ceil 11, so MTNA = 2047; an amplitude of 3000 gives 4095.
        pre_eq_data.MTNA = 2 ^ Math.Ceiling(Math.Log(Math.Sqrt(pre_eq_data.tap_info(pre_eq_data.main_tap_location - 1).TE)) / Math.Log(2)) - 1

        pre_eq_data.MTNE = pre_eq_data.MTNA * pre_eq_data.MTNA
        TextBox2.Text += "Main tap nominal amplitude (MTNA) = " & pre_eq_data.MTNA & vbCrLf


        '' Calcula compressao do Main_Tap. 0dB significa que nao há compressao e o maintap é o de maior energia. Número positivo significa que o MT é mais fraco que algum outro tap.
        pre_eq_data.MTC = (10.0 * Math.Log10((pre_eq_data.TTE / pre_eq_data.tap_info(pre_eq_data.main_tap_location - 1).TE)))
        TextBox2.Text += "Main Tap Compression (MTC) = " & Format(pre_eq_data.MTC, "##0.####") & vbCrLf

        ''Calcula a razao entre energia do Main tap e a energia do resto do canal.
        pre_eq_data.MTR = (10.0 * Math.Log10((pre_eq_data.tap_info(pre_eq_data.main_tap_location - 1).TE / (pre_eq_data.PreMTE + pre_eq_data.PostMTE))))
        TextBox2.Text += "Main Tap Ratio (MTR) = " & Format(pre_eq_data.MTR, "##0.####") & vbCrLf

        ''Calcula a distorcao do canal 0db significa que todo o canal foi energiazado a partir do main tap.
        pre_eq_data.NMTER = 10.0 * (Math.Log10((pre_eq_data.PreMTE + pre_eq_data.PostMTE) / pre_eq_data.TTE))
        TextBox2.Text += "Non-Main Tap to Total Energy Ratio (Distortion Metric) = " & Format(pre_eq_data.NMTER, "##0.####") & vbCrLf

        ''Calcula a distorcao do canal a partir do periodo pre cursor 0db significa que todo o canal foi energiazado a partir do main tap.
        pre_eq_data.PREMTTER = 10.0 * (Math.Log10(pre_eq_data.PreMTE / pre_eq_data.TTE))
        TextBox2.Text += "Pre-Main Tap to Total Energy Ratio = " & Format(pre_eq_data.PREMTTER, "##0.####") & vbCrLf

        ''Calcula a distorcao do canal a partir do periodo pos cursor 0db significa que todo o canal foi energiazado a partir do main tap.
        pre_eq_data.POSTMTTER = 10.0 * (Math.Log10(pre_eq_data.PostMTE / pre_eq_data.TTE))
        TextBox2.Text += "Post-Main Tap to Total Energy Ratio = " & Format(pre_eq_data.POSTMTTER, "##0.####") & vbCrLf

        ''Calula simetria de energia entre periodo pre cursor e pos cursor. 0db significa igualdade entre os periods. -30db pre cursor 30db pos cursor significa que pos é  Png menor do pre.
        pre_eq_data.PPESR = 10.0 * (Math.Log10(pre_eq_data.PreMTE / pre_eq_data.PostMTE))
        TextBox2.Text += "Pre-Post Energy Symmetry Ratio = " & Format(pre_eq_data.PPESR, "##0.####") & vbCrLf


        Dim ii As Integer
        For ii = 0 To pre_eq_data.num_taps - 1
            ' Scaling by MTNA makes a tap equal to MTNA read 1.0 and 0 dB. A main tap of 1900 over
            ' 2047 gives about -0.65 dB. All-zero taps get a -100 floor because Log10(0) is
            ' -Infinity.
            pre_eq_data.tap_info(ii).rel_pwr_real = pre_eq_data.tap_info(ii).real / pre_eq_data.MTNA
            pre_eq_data.tap_info(ii).rel_pwr_imag = pre_eq_data.tap_info(ii).imag / pre_eq_data.MTNA
            If pre_eq_data.tap_info(ii).rel_pwr_real = 0 And pre_eq_data.tap_info(ii).rel_pwr_imag = 0 Then
                pre_eq_data.tap_info(ii).rel_pwr_mag = -100
            Else
                pre_eq_data.tap_info(ii).rel_pwr_mag = 10 * Math.Log10(pre_eq_data.tap_info(ii).rel_pwr_real * pre_eq_data.tap_info(ii).rel_pwr_real + pre_eq_data.tap_info(ii).rel_pwr_imag * pre_eq_data.tap_info(ii).rel_pwr_imag)
            End If

        Next

        atualiza_listview_taps()

        ' Series are recreated on every run, so repeated calcula calls replace the points instead
        ' of appending to them. Chart1's series keeps the default chart type.
        Chart1.Series.Clear()
        Chart2.Series.Clear()
        Chart1.Series.Add("Power")
        Chart2.Series.Add("FreqAmp")

        Chart2.Series("FreqAmp").ChartType = DataVisualization.Charting.SeriesChartType.Line
        Chart2.Series("FreqAmp").Color = Color.Black

        For ii = 0 To pre_eq_data.num_taps - 1
            Chart1.Series("Power").Points.AddXY(ii + 1, pre_eq_data.tap_info(ii).rel_pwr_mag)

        Next

        '' FFT
        Dim N As Integer
        ' The 24 taps are zero-padded to 128 points for a finer frequency grid; each bin is 1/128
        ' of the normalized band.
        N = 2 ^ 7
        Dim a(), b() As complex_value
        Dim Freq_Resolution As Double
        ' ReDim(N) gives 129 elements, but fft_stockam uses only 0 to N-1.
        ReDim a(N)
        ReDim b(N)
        Freq_Resolution = 1 / N

        ' Taps land in b(8) through b(31) and the rest stay zero; the offset of 8 changes only the
        ' phase of the spectrum, not its magnitude.
        For ii = 0 To pre_eq_data.num_taps - 1
            b(ii + 8).real = pre_eq_data.tap_info(ii).rel_pwr_real
            b(ii + 8).imag = pre_eq_data.tap_info(ii).rel_pwr_imag
        Next

        ' With flag 1 and n2 1, all 7 stages run with exp(-i·angle) twiddles; the result is
        ' written into a with its halves exchanged.
        fft_stockam(b, N, 1, 1, a)

        ' Calcula potencia em dB
        Dim dBvalue(N) As Double  '' Potencia  em dB
        Dim freqPos As Double

        ' Because the halves are exchanged, index 0 plots at -0.5 and index 64 at 0, the
        ' zero-frequency bin.
        freqPos = -0.5
        For i = 0 To N - 1
            ' A bin of exactly zero magnitude gives -Infinity here.
            dBvalue(i) = 20 * Math.Log10(Math.Sqrt(a(i).real * a(i).real + a(i).imag * a(i).imag))
            Chart2.Series("FreqAmp").Points.AddXY(freqPos, dBvalue(i))
            freqPos += Freq_Resolution
        Next

        '' Calcula Pico Maximo e Minimo
        pre_eq_data.max_peak = Double.NegativeInfinity
        pre_eq_data.min_peak = Double.PositiveInfinity
        pre_eq_data.max_peak_pos = -1
        pre_eq_data.min_peak_pos = -1
        For i = 0 To N - 1
            If dBvalue(i) > pre_eq_data.max_peak Then
                pre_eq_data.max_peak = dBvalue(i)
                pre_eq_data.max_peak_pos = i
            End If
            If dBvalue(i) < pre_eq_data.min_peak Then
                pre_eq_data.min_peak = dBvalue(i)
                pre_eq_data.min_peak_pos = i
            End If
        Next

        Dim d1, d2 As Double
        ' d1 is the peak-to-dip ripple in dB, and d2 becomes the amplitude ratio 10^(d1/20). For
        ' example, d1 = 6.02 gives d2 ≈ 2, so ((2 - 1) / (2 + 1))^2 = 1/9, or -9.54 dB. A flat
        ' curve gives d1 = 0 and d2 = 1, so Log10(0) yields -Infinity.
        d1 = Math.Abs(pre_eq_data.max_peak - pre_eq_data.min_peak)
        d2 = Math.Sqrt(Math.Pow(10, d1 / 10))
        d2 = 10 * Math.Log10(Math.Pow((d2 - 1) / (d2 + 1), 2))
        pre_eq_data.MRL = d2
        TextBox2.Text += "Microreflection Level (MRLevel) = " & Format(pre_eq_data.MRL, "##0.####") & vbCrLf

        ''Calcula o TDR


        ''Calcula o tap com a maior potencia apos o main tap.

        Dim high_db As Double = -100
        ' Scans the taps after the main tap, indices 8 to 23. Because the start is -100 and the
        ' comparison is strict, taps at the -100 floor never win, and if none beats it the
        ' position stays 0. The displayed value adds 1 to make it 1-based.
        Dim high_db_pos As Integer = 0
        For i = pre_eq_data.main_tap_location To pre_eq_data.num_taps - 1
            If pre_eq_data.tap_info(i).rel_pwr_mag > high_db Then
                high_db = pre_eq_data.tap_info(i).rel_pwr_mag
                high_db_pos = i
            End If
        Next
        TextBox2.Text += "Tap With Highest Reflection = " & Convert.ToString(high_db_pos + 1) & vbCrLf

        Dim TDR As Double

        ' 5.12 is passed as the symbol rate in MHz.
        TDR = calculate_TDR2(5.12, high_db_pos)
        TextBox2.Text += "TDR = " & Format(TDR, "###0.##") & " meters. (6.4MHz channel)" & vbCrLf

    End Sub
    ''' <summary>
    ''' Clearing removes both items and columns. The eight column widths are shares of the control
    ''' width that add up to 100%.
    ''' </summary>
    Private Sub initialize_listview_taps()

        Dim temp_tam_colunas As Integer
        Dim col_0, col_1, col_2, col_3, col_4, col_5, col_6, col_7 As Integer
        listview_taps.Clear()


        listview_taps.View = View.Details

        ' Grid lines follow the form's visibility at the moment of the call.
        listview_taps.GridLines = Me.Visible

        listview_taps.FullRowSelect = True
        temp_tam_colunas = listview_taps.Width
        col_0 = temp_tam_colunas * 0.1
        col_1 = temp_tam_colunas * 0.1
        col_2 = temp_tam_colunas * 0.1
        col_3 = temp_tam_colunas * 0.1
        col_4 = temp_tam_colunas * 0.1
        col_5 = temp_tam_colunas * 0.15
        col_6 = temp_tam_colunas * 0.15
        col_7 = temp_tam_colunas * 0.2

        Dim header_Col0, header_Col1, header_Col2, header_Col3, header_Col4, header_Col5, header_Col6, header_Col7 As ColumnHeader
        header_Col0 = New ColumnHeader
        header_Col1 = New ColumnHeader
        header_Col2 = New ColumnHeader
        header_Col3 = New ColumnHeader
        header_Col4 = New ColumnHeader
        header_Col5 = New ColumnHeader
        header_Col6 = New ColumnHeader
        header_Col7 = New ColumnHeader


        header_Col0.Text = "Tap #"

        listview_taps.Columns.Add(header_Col0)

        listview_taps.Columns(0).Width = col_0
        listview_taps.Columns(0).TextAlign = HorizontalAlignment.Left

        header_Col1.Text = "Real"

        listview_taps.Columns.Add(header_Col1)

        listview_taps.Columns(1).Width = col_1
        listview_taps.Columns(1).TextAlign = HorizontalAlignment.Left
        header_Col2.Text = "Img"

        listview_taps.Columns.Add(header_Col2)

        listview_taps.Columns(2).Width = col_2
        listview_taps.Columns(2).TextAlign = HorizontalAlignment.Left

        header_Col3.Text = "Real (Val)"
        listview_taps.Columns.Add(header_Col3)
        listview_taps.Columns(3).Width = col_3
        listview_taps.Columns(3).TextAlign = HorizontalAlignment.Left

        header_Col4.Text = "Img (Val)"

        listview_taps.Columns.Add(header_Col4)
        listview_taps.Columns(4).Width = col_4
        listview_taps.Columns(4).TextAlign = HorizontalAlignment.Left


        header_Col5.Text = "Real (RelPwr)"

        listview_taps.Columns.Add(header_Col5)

        listview_taps.Columns(5).TextAlign = HorizontalAlignment.Left
        listview_taps.Columns(5).Width = col_5


        header_Col6.Text = "Img (RelPwr)"

        listview_taps.Columns.Add(header_Col6)

        listview_taps.Columns(6).TextAlign = HorizontalAlignment.Left
        listview_taps.Columns(6).Width = col_6


        header_Col7.Text = "Energy (db)"
        listview_taps.Columns.Add(header_Col7)

        listview_taps.Columns(7).TextAlign = HorizontalAlignment.Left
        listview_taps.Columns(7).Width = col_7

    End Sub
    Sub atualiza_listview_taps()
        listview_taps.Clear()
        initialize_listview_taps()
        For i = 0 To pre_eq_data.num_taps - 1
            ' i.ToString + 1 makes VB convert the string back to a number and add, so the label is
            ' the 1-based tap number.
            Dim newitem As New ListViewItem(i.ToString + 1)

            newitem.SubItems.Add(pre_eq_data.tap_info(i).real_txt)
            newitem.SubItems.Add(pre_eq_data.tap_info(i).imag_txt)
            ' The raw Int16 values are added as text through implicit conversion.
            newitem.SubItems.Add(pre_eq_data.tap_info(i).real)
            newitem.SubItems.Add(pre_eq_data.tap_info(i).imag)
            newitem.SubItems.Add(Format(pre_eq_data.tap_info(i).rel_pwr_real, "##0.####"))
            newitem.SubItems.Add(Format(pre_eq_data.tap_info(i).rel_pwr_imag, "##0.####"))
            newitem.SubItems.Add(Format(pre_eq_data.tap_info(i).rel_pwr_mag, "##0.####"))
            listview_taps.Items.Add(newitem)
        Next
    End Sub

    ''' <summary>
    ''' Iterative radix-2 Stockham FFT over n points; n must be a power of two and input_value must
    ''' hold at least n elements. Each pass reads y and writes work_buffer, so no bit-reversal step
    ''' is needed. The result is left in y with its two halves exchanged.
    ''' </summary>
    Sub fft_stockam(ByVal input_value() As complex_value, ByVal n As Integer, ByVal flag As Integer, ByVal n2 As Integer, ByRef y() As complex_value)

        Dim j, i, mmax, stride, k, l, m, p As Integer
        Dim wtemp_r, wtemp_i, temp_r, temp_i As Double
        Dim work_buffer(), swap_buffer() As complex_value


        ' Both buffers get n + 1 elements; only 0 to n - 1 are used.
        ReDim swap_buffer(n)
        ReDim work_buffer(n)

        For j = 0 To n - 1
            work_buffer(j) = input_value(j)
        Next

        ' Stockam Fft
        stride = n / 2
        mmax = n / 2
        k = 1


        ' Each pass halves stride and doubles k, so with n = 128 and n2 = 1 stride runs 64, 32
        ' down to 1 over 7 passes; a larger n2 stops earlier.
        While (stride >= n2)
            ' Three-way rotation: y receives the previous pass output (the input on the first
            ' pass), and work_buffer takes the old y as scratch to be overwritten.
            For j = 0 To n - 1
                swap_buffer(j) = work_buffer(j)
            Next
            For j = 0 To n - 1
                work_buffer(j) = y(j)
            Next
            For j = 0 To n - 1
                y(j) = swap_buffer(j)
            Next
            l = 0
            ' l fills the lower half from 0 and i fills the upper half from n/2; each butterfly
            ' writes one of each, so a pass writes n/2 pairs.
            i = mmax
            For j = 0 To k
                ' Skipping j = k makes the outer loop cover groups 0 to k-1.
                If (j <> k) Then
                    ' Twiddle angle is pi * j / k; flag sets the sign, and flag = 1 gives
                    ' exp(-i·pi·j/k).
                    wtemp_r = Math.Cos(Math.PI * j / k)
                    wtemp_i = -flag * Math.Sin(Math.PI * j / k)

                    ' Group j pairs y(p) in the first half of its 2 * stride block with y(p +
                    ' stride). On the first pass (k = 1, stride = 64), p 0..63 pairs with 64..127.
                    For p = j * (stride + stride) To (j * (stride + stride) + stride - 1)

                        m = p + stride
                        temp_r = wtemp_r * y(m).real - wtemp_i * y(m).imag
                        temp_i = wtemp_r * y(m).imag + wtemp_i * y(m).real
                        work_buffer(l).real = y(p).real + temp_r
                        work_buffer(l).imag = y(p).imag + temp_i
                        work_buffer(i).real = y(p).real - temp_r
                        work_buffer(i).imag = y(p).imag - temp_i
                        l += 1
                        i += 1
                    Next
                End If
            Next


            stride >>= 1
            k <<= 1
        End While

        ' The final pass output sits in work_buffer; copying with the halves exchanged puts bin 0
        ' at index n/2.
        For j = 0 To (n / 2 - 1)
            y(j) = work_buffer(j + n / 2)
            y(j + n / 2) = work_buffer(j)

        Next

    End Sub


    ''' <summary>
    ''' Finds local peaks and dips in a magnitude curve by changes in slope sign, turns the spacing
    ''' of neighbouring peaks into a frequency, and scales the first one by symbol_rate. frMag needs
    ''' at least two elements.
    ''' </summary>
    Public Function calculate_delay(ByVal frMag() As Double, ByVal symbol_rate As Double) As Double


        Dim half As Double = 0.5
        Dim peak_level As Double
        Dim start_pos As Integer

        Dim peaks As New ArrayList(frMag.Length)
        Dim peaksPos As New ArrayList(frMag.Length)
        Dim dips As New ArrayList(frMag.Length)
        Dim dipsPos As New ArrayList(frMag.Length)
        Dim trend As Double


        Dim newtrend As Integer

        trend = Math.Sign(frMag(1) - frMag(0))
        Dim first_pos As Integer = 0
        Dim first_value As Double = frMag(0)
        Dim dist As Integer = -1
        Dim cur As Double = start_pos

        ' Index 0 counts as the first peak whatever the curve's shape.
        peaks.Add(first_value)
        peaksPos.Add(first_pos)

        Dim min_depth As Double = peak_level * half

        ' The last index is skipped because it has no right neighbour to compare with.
        For i = 0 To frMag.Length - 1
            If (i = frMag.Length - 1) Then
                Continue For
            End If
            newtrend = Math.Sign(frMag(i + 1) - frMag(i)) ' Determina se é vale ou pico (trend_sign)

            ' A peak is recorded where the slope turns negative and a dip where it turns positive.
            ' Flat steps (sign 0) leave trend unchanged, so a plateau is recorded at its last
            ' sample.
            If ((trend <> newtrend) And (newtrend < 0)) Then ' trend é diferente do valor de newtrend (pode ser vale ou pico)
                trend = newtrend
                peaks.Add(frMag(i))
                peaksPos.Add(i)
            End If
            If ((trend <> newtrend) And (newtrend > 0)) Then ' trend é diferente do valor de newtrend (pode ser vale ou pico)
                trend = newtrend
                dips.Add(frMag(i))
                dipsPos.Add(i)
            End If

        Next

        Dim peak_index As Integer = 1

        cur = peaks.Item(0)
        dist = 0
        ' Walks the peaks from the second one, pairing peak k with dip k-1 and comparing their
        ' difference with min_depth, which is half of peak_level.
        Do While ((peak_index < peaks.Count) And (peak_index - 1 < dips.Count))

            cur = Math.Min(cur, dips.Item(peak_index - 1))

            If (dips.Item(peak_index - 1) <= cur) Then
                dist = dipsPos.Item(peak_index - 1)
            End If

            ' Elimina picos falsos
            If (Math.Abs(peaks.Item(peak_index) - dips.Item(peak_index - 1)) < min_depth) Then

                peaks.Remove(peak_index)
                peaksPos.Remove(peak_index)
                dips.Remove(peak_index - 1)
                dipsPos.Remove(peak_index - 1)
            Else
                dips.Item(peak_index - 1) = Math.Min((dips.Item(peak_index - 1)), cur)
                Dim dist2 As Double
                If (dips.Item(peak_index - 1) <= cur) Then
                    dist2 = dipsPos.Item(peak_index - 1)
                End If
                dipsPos.Item(peak_index - 1) = dist2
                cur = peaks.Item(0)
                dist = 0
                peak_index += 1
            End If
        Loop

        Dim frequency_value_array As New ArrayList(frMag.Length)

        Dim freq_value As Double = 0
        ' Each neighbouring pair gives length / spacing; for length 128 and peaks at 10 and 42,
        ' that is 128 / 32 = 4. A pair straddling the midpoint is measured the other way round:
        ' peaks at 50 and 80 give 128 / 98 ≈ 1.31.
        For i = 0 To peaks.Count - 1
            If (i = peaks.Count - 1) Then
                Continue For
            End If
            If ((peaksPos.Item(i + 1) > (frMag.Length / 2)) And (peaksPos.Item(i) < (frMag.Length / 2))) Then
                freq_value = frMag.Length / (frMag.Length - Math.Abs((peaksPos.Item(i + 1) - peaksPos.Item(i))))
            Else
                freq_value = frMag.Length / Math.Abs(peaksPos.Item(i + 1) - peaksPos.Item(i))
            End If
            frequency_value_array.Add(freq_value)

        Next

        Dim delay As Double = 0
        ' Only the first spacing is used; with fewer than two peaks the delay stays 0.
        If (frequency_value_array.Count > 0) Then
            delay = (frequency_value_array(0) / symbol_rate) * 1000  ' correção: colocar o tempo em milisegundos (diferente da fonte original em c)

        End If


        Return delay
    End Function


    ''' <summary>
    ''' The distance per tap is half of what the signal covers in one symbol period at velocity
    ''' factor 0.87. With symrate 5.12 (MHz) that is about 25.47 m. The result, in meters, is that
    ''' distance times the number of taps after the main tap; index 9 gives 2 × 25.47 ≈ 50.94 m.
    ''' </summary>
    Public Function calculate_TDR2(ByVal symrate As Double, ByVal tap_pos As Integer) As Double

        Dim velocity_factor, c_vaccum, meters_to_feet, delay_per_tap, delay As Double
        velocity_factor = 0.87
        c_vaccum = 299792458.0
        meters_to_feet = 3.2808399
        delay_per_tap = (c_vaccum * velocity_factor) / symrate / 1000000 / 2.0
        ' tap_pos is a 0-based index, and main_tap_location - 1 is the main tap's index.
        delay = (tap_pos - (pre_eq_data.main_tap_location - 1)) * delay_per_tap
        Return delay

    End Function


    ''' <summary>
    ''' Opens the overlay editor on the double-clicked cell; the LostFocus handler finishes the
    ''' edit.
    ''' </summary>
    Private Sub listview_taps_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles listview_taps.MouseDoubleClick


        Dim subitem_index As Integer
        hitinfo = listview_taps.HitTest(e.X, e.Y)


        If hitinfo.Item IsNot Nothing Then
            subitem_index = hitinfo.Item.SubItems.IndexOf(hitinfo.SubItem)
        End If

        ' Only the two hex text columns can be edited. A miss leaves subitem_index at 0 and exits.
        If subitem_index <> 1 And subitem_index <> 2 Then

            Exit Sub
        End If
        ' SubItem bounds are in list coordinates, so they go to screen and then to form client
        ' coordinates to place the overlay over the cell.
        TextBox_edit.Bounds = RectangleToClient(listview_taps.RectangleToScreen(hitinfo.SubItem.Bounds))
        TextBox_edit.Text = hitinfo.SubItem.Text

        TextBox_edit.Show()
        TextBox_edit.Focus()

    End Sub

    ''' <summary>
    ''' Commits the overlay text to the cell and to the matching tap, recomputes that tap's energy,
    ''' hides the editor and reruns calcula.
    ''' </summary>
    Private Sub TextBox_edit_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_edit.LostFocus
        Dim subitem_index As Integer
        ' An edit that is not 1 to 4 hex digits keeps the cell's previous value.
        If TextBox_edit.TextLength = 0 Or TextBox_edit.TextLength > 4 Or Not TextBox_edit.Text.All(AddressOf Uri.IsHexDigit) Then TextBox_edit.Text = hitinfo.SubItem.Text
        ' The text is stored as typed, without padding; 1 to 3 digits read as positive values, so
        ' "FF" gives 255, and four digits cannot overflow Int16.
        hitinfo.SubItem.Text = TextBox_edit.Text
        If hitinfo.Item IsNot Nothing Then
            subitem_index = hitinfo.Item.SubItems.IndexOf(hitinfo.SubItem)
        End If

        If subitem_index = 1 Then
            pre_eq_data.tap_info(hitinfo.Item.Index).real_txt = TextBox_edit.Text
            pre_eq_data.tap_info(hitinfo.Item.Index).real = converte_hex(TextBox_edit.Text)

        End If
        If subitem_index = 2 Then
            pre_eq_data.tap_info(hitinfo.Item.Index).imag_txt = TextBox_edit.Text
            pre_eq_data.tap_info(hitinfo.Item.Index).imag = converte_hex(TextBox_edit.Text)

        End If
        ' TE is rebuilt from both parts because only one of them changed.
        pre_eq_data.tap_info(hitinfo.Item.Index).TE = pre_eq_data.tap_info(hitinfo.Item.Index).real ^ 2 + pre_eq_data.tap_info(hitinfo.Item.Index).imag ^ 2

        TextBox_edit.Hide()
        calcula()

    End Sub
    ''' <summary>
    ''' Parses hex text as a two's-complement Int16; the callers pass 1 to 4 hex digits.
    ''' </summary>
    Public Function converte_hex(ByVal input_data As String) As Int16
        Return Convert.ToInt16(input_data, 16)
    End Function
End Class
