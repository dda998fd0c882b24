' Stand-in for the Chart control of System.Windows.Forms.DataVisualization, which is an empty shell
' under Mono. It holds only the members that Form1 uses, and draws the points of its series between
' the axes' Minimum and Maximum (found from the points while unset), with grid lines.
Imports System.Collections.ObjectModel
Imports System.Drawing
Imports System.Linq

Namespace System.Windows.Forms.DataVisualization.Charting

   Public Enum SeriesChartType
      Point
      FastPoint
   End Enum

   Public Enum DateTimeIntervalType
      Number
   End Enum

   Public Enum IntervalAutoMode
      VariableCount
   End Enum

   Public Enum ChartColorPalette
      Bright
   End Enum

   Public Class Grid
      Public Property LineColor As Color = Color.Black
   End Class

   Public Class Axis
      Public Property Minimum As Double = Double.NaN
      Public Property Maximum As Double = Double.NaN
      Public Property Interval As Double
      ''' <summary>
      ''' IntervalType and IntervalAutoMode are only held here. The grid uses Interval alone, or ten
      ''' divisions when it is unset, whereas the real axis picks its own interval.
      ''' </summary>
      Public Property IntervalType As DateTimeIntervalType
      Public Property IntervalAutoMode As IntervalAutoMode
      Public ReadOnly Property MajorGrid As New Grid
   End Class

   Public Class ChartArea
      Public Property Name As String
      Public ReadOnly Property AxisX As New Axis
      Public ReadOnly Property AxisY As New Axis
   End Class

   Public Class Legend
      Public Property Name As String
      Public Property Enabled As Boolean = True
   End Class

   Public Class DataPointCollection
      Inherits Collection(Of PointF)
      Friend Chart As Chart

      Public Sub AddXY(x As Double, y As Double)
         ' Points are kept as single-precision PointF, so X and Y lose precision past about seven
         ' digits, unlike the real DataPoint, which holds Doubles. AddXY also returns nothing here
         ' rather than the new point's index.
         Add(New PointF(CSng(x), CSng(y)))
      End Sub

      Protected Overrides Sub InsertItem(index As Integer, item As PointF)
         MyBase.InsertItem(index, item)
         If Chart IsNot Nothing Then Chart.Invalidate()
      End Sub

      Protected Overrides Sub ClearItems()
         MyBase.ClearItems()
         If Chart IsNot Nothing Then Chart.Invalidate()
      End Sub
   End Class

   Public Class Series
      Public Property Name As String
      Public Property ChartArea As String
      Public Property Legend As String
      Public Property ChartType As SeriesChartType
      Public Property BorderWidth As Integer = 1
      Public Property YValuesPerPoint As Integer = 1
      Public ReadOnly Property Points As New DataPointCollection
   End Class

   Public Class SeriesCollection
      Inherits Collection(Of Series)
      Private ReadOnly owner As Chart

      Friend Sub New(chart As Chart)
         owner = chart
      End Sub

      Protected Overrides Sub InsertItem(index As Integer, item As Series)
         item.Points.Chart = owner
         MyBase.InsertItem(index, item)
      End Sub
   End Class

   Public Class Chart
      Inherits Control
      Implements Global.System.ComponentModel.ISupportInitialize

      Private Shared ReadOnly SeriesColours() As Color = {Color.Green, Color.Blue, Color.Purple, Color.Orange}
      Public ReadOnly Property ChartAreas As New List(Of ChartArea)
      Public ReadOnly Property Legends As New List(Of Legend)
      Public ReadOnly Property Series As SeriesCollection
      ''' <summary>
      ''' Palette is only held here. Series colours come from SeriesColours by series index, and
      ''' ChartType, Legends and every chart area but the first are not drawn, unlike in the real
      ''' chart.
      ''' </summary>
      Public Property Palette As ChartColorPalette
      Public Property BorderlineColor As Color

      Public Sub New()
         Series = New SeriesCollection(Me)
         BackColor = Color.White
         DoubleBuffered = True
         ResizeRedraw = True
      End Sub

      Public Sub BeginInit() Implements Global.System.ComponentModel.ISupportInitialize.BeginInit
      End Sub

      Public Sub EndInit() Implements Global.System.ComponentModel.ISupportInitialize.EndInit
      End Sub

      ' The axis value where it is set, else the lowest or highest point, else the fallback.
      Private Shared Function Bound(value As Double, found As IEnumerable(Of Double), highest As Boolean, fallback As Double) As Double
         If Not Double.IsNaN(value) Then Return value
         If Not found.Any() Then Return fallback
         Return If(highest, found.Max(), found.Min())
      End Function

      Protected Overrides Sub OnPaint(e As PaintEventArgs)
         MyBase.OnPaint(e)
         Dim g As Graphics = e.Graphics
         If BorderlineColor <> Color.Empty Then
            Using border As New Pen(BorderlineColor)
               g.DrawRectangle(border, 0, 0, Width - 1, Height - 1)
            End Using
         End If
         Dim plot As New Rectangle(50, 10, Width - 60, Height - 30)
         If ChartAreas.Count = 0 OrElse plot.Width <= 0 OrElse plot.Height <= 0 Then Return
         Dim area As ChartArea = ChartAreas(0)
         Dim points = Series.SelectMany(Function(s) s.Points).ToList()
         Dim xMin = Bound(area.AxisX.Minimum, points.Select(Function(p) CDbl(p.X)), False, 0)
         Dim xMax = Bound(area.AxisX.Maximum, points.Select(Function(p) CDbl(p.X)), True, xMin + 1)
         Dim yMin = Bound(area.AxisY.Minimum, points.Select(Function(p) CDbl(p.Y)), False, 0)
         Dim yMax = Bound(area.AxisY.Maximum, points.Select(Function(p) CDbl(p.Y)), True, yMin + 1)
         If xMax <= xMin Then xMax = xMin + 1
         If yMax <= yMin Then yMax = yMin + 1
         Dim toX = Function(x As Double) CSng(plot.Left + (x - xMin) * plot.Width / (xMax - xMin))
         Dim toY = Function(y As Double) CSng(plot.Bottom - (y - yMin) * plot.Height / (yMax - yMin))

         ' Grid lines at the axis interval, or ten divisions where none is set.
         Dim xStep = If(area.AxisX.Interval > 0, area.AxisX.Interval, (xMax - xMin) / 10)
         Dim yStep = If(area.AxisY.Interval > 0, area.AxisY.Interval, (yMax - yMin) / 10)
         Using xPen As New Pen(area.AxisX.MajorGrid.LineColor), yPen As New Pen(area.AxisY.MajorGrid.LineColor)
            ' Labels go on every line that leaves them 40 pixels apart.
            Dim xLabels = CInt(Math.Ceiling(40 / (toX(xMin + xStep) - toX(xMin))))
            Dim yLabels = CInt(Math.Ceiling(40 / (toY(yMin) - toY(yMin + yStep))))
            Dim line As Integer = 0
            For x As Double = xMin To xMax + xStep / 1000 Step xStep
               g.DrawLine(xPen, toX(x), plot.Top, toX(x), plot.Bottom)
               If line Mod xLabels = 0 Then g.DrawString(x.ToString("G6"), Font, Brushes.Black, toX(x) - 8, plot.Bottom + 2)
               line += 1
            Next
            line = 0
            For y As Double = yMin To yMax + yStep / 1000 Step yStep
               g.DrawLine(yPen, plot.Left, toY(y), plot.Right, toY(y))
               If line Mod yLabels = 0 Then g.DrawString(y.ToString("G6"), Font, Brushes.Black, 2, toY(y) - 6)
               line += 1
            Next
         End Using
         g.DrawRectangle(Pens.Black, plot)

         For i As Integer = 0 To Series.Count - 1
            Dim size As Integer = Series(i).BorderWidth * 2 + 2
            Using brush As New SolidBrush(SeriesColours(i Mod SeriesColours.Length))
               For Each p As PointF In Series(i).Points
                  g.FillRectangle(brush, toX(p.X) - size \ 2, toY(p.Y) - size \ 2, size, size)
               Next
            End Using
         Next
      End Sub
   End Class

End Namespace
