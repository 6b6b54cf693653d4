' STAND-IN: Mono does not implement the framework's chart control (System.Windows.Forms.DataVisualization),
' so this file gives Form1 the members it uses under the same names, and hands the drawing to ZedGraph.
' Only the first chart area of a chart is drawn; a strip line is one band (StripLine.Interval is not used).
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports ZedGraph

Namespace Global.System.Windows.Forms.DataVisualization.Charting

    Public Enum SeriesChartType
        Column
        Line
    End Enum

    Public Enum TextOrientation
        Horizontal
        Rotated270
    End Enum

    Public Enum IntervalAutoMode
        VariableCount
    End Enum

    Public Enum DateTimeIntervalType
        Number
    End Enum

    Public Class Chart
        Inherits ZedGraphControl
        Implements ISupportInitialize

        Public ReadOnly Property ChartAreas As New List(Of ChartArea)
        Public ReadOnly Property Titles As New List(Of Title)
        Public ReadOnly Property Series As SeriesCollection

        Public Sub New()
            Series = New SeriesCollection(Me)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        ' The pane is built anew from the chart's model at every paint.
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim pane As GraphPane = GraphPane
            pane.Title.Text = String.Join(vbLf, Titles.ConvertAll(Function(t) t.Text))
            pane.Legend.IsVisible = False
            pane.IsFontsScaled = False
            pane.CurveList.Clear()
            pane.GraphObjList.Clear()
            Dim valueBase As Double = 0
            If ChartAreas.Count > 0 Then
                Dim area As ChartArea = ChartAreas(0)
                pane.Chart.Fill = New Fill(area.BackColor)
                area.AxisX.Apply(pane.XAxis, pane.YAxis)
                area.AxisY.Apply(pane.YAxis, pane.XAxis)
                If Not Double.IsNaN(area.AxisY.Crossing) Then valueBase = area.AxisY.Crossing
                For Each strip As StripLine In area.AxisY.StripLines
                    Dim band As New BoxObj(0, strip.IntervalOffset + strip.StripWidth, 1, strip.StripWidth, Color.Empty, strip.BackColor)
                    band.Location.CoordinateFrame = CoordType.XChartFractionYScale
                    band.Border.IsVisible = False
                    band.ZOrder = ZOrder.E_BehindCurves
                    pane.GraphObjList.Insert(0, band) ' ZedGraph draws the list's first object on top
                Next
            End If
            For Each item As Series In Series
                Dim points As New PointPairList()
                For Each point As DataPoint In item.Points
                    points.Add(point.XValue, point.YValues(0), valueBase)
                Next
                Dim lineColor As Color = If(item.Color.IsEmpty, Color.SteelBlue, item.Color)
                If item.ChartType = SeriesChartType.Line Then
                    pane.AddCurve(item.Name, points, lineColor, SymbolType.None)
                Else
                    ' A column stands on the value axis' crossing, as the framework's chart draws it.
                    pane.AddHiLowBar(item.Name, points, lineColor).Bar.Fill = New Fill(lineColor)
                End If
            Next
            pane.AxisChange(e.Graphics)
            MyBase.OnPaint(e)
        End Sub
    End Class

    Public Class SeriesCollection
        Inherits KeyedCollection(Of String, Series)

        Private ReadOnly owner As Chart

        Friend Sub New(ByVal owner As Chart)
            Me.owner = owner
        End Sub

        Public Overloads Function Add(ByVal name As String) As Series
            Dim item As New Series With {.Name = name}
            Add(item)
            Return item
        End Function

        Protected Overrides Function GetKeyForItem(ByVal item As Series) As String
            Return item.Name
        End Function

        ' Points added after this are drawn by the paint that this asks for.
        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Series)
            MyBase.InsertItem(index, item)
            owner.Invalidate()
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            owner.Invalidate()
        End Sub
    End Class

    Public Class Series
        Public Property Name As String
        Public Property ChartType As SeriesChartType = SeriesChartType.Column
        Public Property Color As Color = Color.Empty
        Public ReadOnly Property Points As New DataPointCollection
    End Class

    Public Class DataPointCollection
        Inherits Collection(Of DataPoint)

        ''' <summary>
        ''' The framework's AddXY returns the new point's index; this stub returns nothing.
        ''' </summary>
        Public Sub AddXY(ByVal xValue As Double, ByVal yValue As Double)
            Add(New DataPoint With {.XValue = xValue, .YValues = {yValue}})
        End Sub
    End Class

    Public Class DataPoint
        Public Property XValue As Double
        Public Property YValues As Double()
    End Class

    Public Class Title
        Public Property Name As String
        Public Property Text As String
    End Class

    Public Class ChartArea
        Public Property Name As String
        Public Property BackColor As Color = Color.White
        Public ReadOnly Property AxisX As New Axis
        Public ReadOnly Property AxisY As New Axis
    End Class

    Public Class Axis
        Public Property Minimum As Double = Double.NaN
        Public Property Maximum As Double = Double.NaN
        Public Property Interval As Double
        Public Property Crossing As Double = Double.NaN
        Public Property Title As String = ""
        Public Property TextOrientation As TextOrientation
        Public Property IntervalAutoMode As IntervalAutoMode
        Public Property LabelAutoFitMaxFontSize As Integer = 10
        Public Property LabelAutoFitMinFontSize As Integer = 6
        Public Property LineColor As Color = Color.Black
        Public ReadOnly Property MinorGrid As New Grid
        Public ReadOnly Property StripLines As New List(Of StripLine)

        ' Sets a ZedGraph axis from this one; Crossing places the other axis, as in the framework's chart.
        Friend Sub Apply(ByVal target As ZedGraph.Axis, ByVal other As ZedGraph.Axis)
            If Not Double.IsNaN(Minimum) Then target.Scale.Min = Minimum
            If Not Double.IsNaN(Maximum) Then target.Scale.Max = Maximum
            If Interval > 0 Then target.Scale.MajorStep = Interval
            If MinorGrid.Interval > 0 Then target.Scale.MinorStep = MinorGrid.Interval
            If Not Double.IsNaN(Crossing) Then other.Cross = Crossing
            target.Title.Text = Title
            target.Color = LineColor
            target.MajorGrid.IsVisible = True
            target.MinorGrid.IsVisible = MinorGrid.Enabled
            ' Labels always take LabelAutoFitMaxFontSize here, and LabelAutoFitMinFontSize,
            ' TextOrientation and IntervalAutoMode are never read, whereas the framework's chart
            ' auto-fits labels between the two sizes and uses the other two.
            target.Scale.FontSpec.Size = LabelAutoFitMaxFontSize
        End Sub
    End Class

    Public Class Grid
        Public Property Enabled As Boolean
        Public Property Interval As Double
    End Class

    Public Class StripLine
        Public Property BackColor As Color
        Public Property IntervalOffset As Double
        Public Property IntervalOffsetType As DateTimeIntervalType
        Public Property IntervalType As DateTimeIntervalType
        Public Property StripWidth As Double
        Public Property StripWidthType As DateTimeIntervalType
    End Class

End Namespace
