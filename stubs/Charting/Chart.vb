' Plain stand-in for System.Windows.Forms.DataVisualization.Charting, whose Mono build throws in
' Chart.BeginInit: the types and members that DENS Connect uses. The Chart draws each series'
' points as a line over its first chart area's X range.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace System.Windows.Forms.DataVisualization.Charting

    Public Enum ChartDashStyle
        Solid
    End Enum

    Public Enum SeriesChartType
        Spline
    End Enum

    Public Class Chart
        Inherits Control
        Implements ISupportInitialize

        Public Property BackSecondaryColor As Color
        Public Property BorderlineColor As Color
        Public ReadOnly Property BorderSkin As New BorderSkin
        Public ReadOnly Property ChartAreas As New Collection(Of ChartArea)
        Public ReadOnly Property Series As New Collection(Of Series)
        Public ReadOnly Property Titles As New Collection(Of Title)

        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor Or ControlStyles.ResizeRedraw, True)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        ''' <summary>
        ''' Only the first chart area's back colour and each series as straight line segments are
        ''' drawn here, with Y scaled from 0 to the larger of 1 and the series maximum; Titles,
        ''' BorderSkin, axes and the Spline chart type are not drawn, unlike the library's Chart,
        ''' which renders them.
        ''' </summary>
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            If ChartAreas.Count = 0 Then Exit Sub
            Dim area As ChartArea = ChartAreas(0)
            e.Graphics.FillRectangle(New SolidBrush(area.BackColor), ClientRectangle)
            For Each s As Series In Series
                If s.Points.Count < 2 Then Continue For
                Dim yMax As Double = Math.Max(1, s.Points.Max(Function(p) p.YValues(0)))
                Dim line As PointF() = s.Points.Select(Function(p) New PointF(CSng((p.XValue - area.AxisX.Minimum) / (area.AxisX.Maximum - area.AxisX.Minimum) * (Width - 1)), CSng((1 - p.YValues(0) / yMax) * (Height - 1)))).ToArray()
                e.Graphics.DrawLines(New Pen(s.Color), line)
            Next
        End Sub
    End Class

    Public Class BorderSkin
        Public Property BackColor As Color
        Public Property BackImageTransparentColor As Color
        Public Property BackSecondaryColor As Color
        Public Property BorderColor As Color
        Public Property BorderDashStyle As ChartDashStyle
        Public Property BorderWidth As Integer
    End Class

    Public Class Axis
        Public Property Minimum As Double
        Public Property Maximum As Double
    End Class

    Public Class ChartArea
        Public ReadOnly Property AxisX As New Axis
        Public Property BackColor As Color
        Public Property BorderColor As Color
        Public Property Name As String
    End Class

    Public Class Series
        Public Property ChartArea As String
        Public Property ChartType As SeriesChartType
        Public Property Color As Color
        Public Property Name As String
        Public ReadOnly Property Points As New Collection(Of DataPoint)
    End Class

    Public Class DataPoint
        Public Property XValue As Double
        Public Property YValues As Double()

        Public Sub New(ByVal xValue As Double, ByVal yValue As Double)
            Me.XValue = xValue
            YValues = New Double() {yValue}
        End Sub
    End Class

    Public Class Title
        Public Property Name As String
        Public Property Text As String
    End Class

End Namespace
