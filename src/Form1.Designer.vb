<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim ChartArea2 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Title2 As System.Windows.Forms.DataVisualization.Charting.Title = New System.Windows.Forms.DataVisualization.Charting.Title()
        Dim ChartArea3 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim StripLine1 As System.Windows.Forms.DataVisualization.Charting.StripLine = New System.Windows.Forms.DataVisualization.Charting.StripLine()
        Dim StripLine2 As System.Windows.Forms.DataVisualization.Charting.StripLine = New System.Windows.Forms.DataVisualization.Charting.StripLine()
        Dim Title3 As System.Windows.Forms.DataVisualization.Charting.Title = New System.Windows.Forms.DataVisualization.Charting.Title()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.listview_taps = New System.Windows.Forms.ListView()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Chart1 = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.Chart2 = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.TextBox_edit = New System.Windows.Forms.TextBox()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Chart2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(23, 18)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(902, 20)
        Me.TextBox1.TabIndex = 0
        Me.TextBox1.Text = "08011800FFFF000000000001FFFEFFFD00030004FFFAFFFB00080009FFF0FFEA01EE0000FFEFFFEC0038FFD80055FFD7FFE20003001FFFE5FFFCFFFA0001FFFE0001FFF7FFFE0002FFFFFFFDFFFF000000000000FFFF0000000000000000000000000000"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(850, 54)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "Calc"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'listview_taps
        '
        Me.listview_taps.Location = New System.Drawing.Point(23, 44)
        Me.listview_taps.Name = "listview_taps"
        Me.listview_taps.Size = New System.Drawing.Size(591, 238)
        Me.listview_taps.TabIndex = 2
        Me.listview_taps.UseCompatibleStateImageBehavior = False
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(630, 95)
        Me.TextBox2.Multiline = True
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.ReadOnly = True
        Me.TextBox2.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextBox2.Size = New System.Drawing.Size(352, 187)
        Me.TextBox2.TabIndex = 3
        '
        'Chart1
        '
        ChartArea2.AxisX.Interval = 1.0R
        ChartArea2.AxisX.Maximum = 24.0R
        ChartArea2.AxisX.Minimum = 1.0R
        ChartArea2.AxisX.TextOrientation = System.Windows.Forms.DataVisualization.Charting.TextOrientation.Horizontal
        ChartArea2.AxisX.Title = "TAP"
        ChartArea2.AxisY.Crossing = -60.0R
        ChartArea2.AxisY.Interval = 10.0R
        ChartArea2.AxisY.IntervalAutoMode = System.Windows.Forms.DataVisualization.Charting.IntervalAutoMode.VariableCount
        ChartArea2.AxisY.LabelAutoFitMaxFontSize = 8
        ChartArea2.AxisY.Maximum = 0.0R
        ChartArea2.AxisY.Minimum = -60.0R
        ChartArea2.AxisY.TextOrientation = System.Windows.Forms.DataVisualization.Charting.TextOrientation.Rotated270
        ChartArea2.AxisY.Title = "Energy"
        ChartArea2.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        ChartArea2.Name = "ChartArea1"
        Me.Chart1.ChartAreas.Add(ChartArea2)
        Me.Chart1.Location = New System.Drawing.Point(23, 300)
        Me.Chart1.Name = "Chart1"
        Me.Chart1.Size = New System.Drawing.Size(469, 208)
        Me.Chart1.TabIndex = 4
        Me.Chart1.Text = "Chart1"
        Title2.Name = "Title1"
        Title2.Text = "TAP Energy Distribution"
        Me.Chart1.Titles.Add(Title2)
        '
        'Chart2
        '
        ChartArea3.AxisX.LineColor = System.Drawing.Color.DarkSeaGreen
        ChartArea3.AxisX.Maximum = 0.5R
        ChartArea3.AxisX.Minimum = -0.5R
        ChartArea3.AxisX.MinorGrid.Enabled = True
        ChartArea3.AxisX.MinorGrid.Interval = 0.1R
        ChartArea3.AxisX.Title = "Frequency Offset"
        ChartArea3.AxisY.Interval = 1.0R
        ChartArea3.AxisY.LabelAutoFitMinFontSize = 5
        ChartArea3.AxisY.LineColor = System.Drawing.Color.DarkSeaGreen
        ChartArea3.AxisY.Maximum = 5.0R
        ChartArea3.AxisY.Minimum = -5.0R
        StripLine1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        StripLine1.IntervalOffset = -2.0R
        StripLine1.IntervalOffsetType = System.Windows.Forms.DataVisualization.Charting.DateTimeIntervalType.Number
        StripLine1.IntervalType = System.Windows.Forms.DataVisualization.Charting.DateTimeIntervalType.Number
        StripLine1.StripWidth = 4.0R
        StripLine1.StripWidthType = System.Windows.Forms.DataVisualization.Charting.DateTimeIntervalType.Number
        StripLine2.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        StripLine2.IntervalOffset = -1.0R
        StripLine2.IntervalOffsetType = System.Windows.Forms.DataVisualization.Charting.DateTimeIntervalType.Number
        StripLine2.IntervalType = System.Windows.Forms.DataVisualization.Charting.DateTimeIntervalType.Number
        StripLine2.StripWidth = 2.0R
        ChartArea3.AxisY.StripLines.Add(StripLine1)
        ChartArea3.AxisY.StripLines.Add(StripLine2)
        ChartArea3.AxisY.Title = "Magnitude (dB)"
        ChartArea3.BackColor = System.Drawing.Color.NavajoWhite
        ChartArea3.Name = "ChartArea1"
        Me.Chart2.ChartAreas.Add(ChartArea3)
        Me.Chart2.Location = New System.Drawing.Point(516, 300)
        Me.Chart2.Name = "Chart2"
        Me.Chart2.Size = New System.Drawing.Size(466, 208)
        Me.Chart2.TabIndex = 5
        Me.Chart2.Text = "Chart2"
        Title3.Name = "Title1"
        Title3.Text = "Frequency Response"
        Me.Chart2.Titles.Add(Title3)
        '
        'TextBox_edit
        '
        Me.TextBox_edit.Location = New System.Drawing.Point(644, 45)
        Me.TextBox_edit.Name = "TextBox_edit"
        Me.TextBox_edit.Size = New System.Drawing.Size(100, 20)
        Me.TextBox_edit.TabIndex = 6
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(20, 521)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(120, 13)
        Me.LinkLabel1.TabIndex = 7
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "www.tapanalyzer.example"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1005, 543)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.TextBox_edit)
        Me.Controls.Add(Me.Chart2)
        Me.Controls.Add(Me.Chart1)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.listview_taps)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.TextBox1)
        Me.Name = "Form1"
        Me.Text = "Docsis Pre-eq Decoder"
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Chart2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents listview_taps As System.Windows.Forms.ListView
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Chart1 As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents Chart2 As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents TextBox_edit As System.Windows.Forms.TextBox
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel

End Class
