' Stand-in for System.Windows.Forms.DataVisualization.Charting, whose Chart Mono can't create
' (BeginInit throws NotImplementedException). It holds only the members that Form1 uses, and
' paints each series as a line through its points, with the series' names; nothing more.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace System.Windows.Forms.DataVisualization.Charting

    Public Enum DateTimeIntervalType
        Auto
    End Enum

    Public Enum ScrollBarButtonStyles
        SmallScroll
    End Enum

    Public MustInherit Class ChartNamedElement
        Public Property Name As String
    End Class

    Public Class ChartNamedElementCollection(Of T As ChartNamedElement)
        Inherits Collection(Of T)

        Default Public Overloads ReadOnly Property Item(name As String) As T
            Get
                For Each element As T In Me
                    If element.Name = name Then Return element
                Next
                Throw New ArgumentException("No chart element named " & name)
            End Get
        End Property
    End Class

    Public Class Chart
        Inherits Control
        Implements ISupportInitialize

        Public ReadOnly Property ChartAreas As New ChartNamedElementCollection(Of ChartArea)
        Public ReadOnly Property Legends As New ChartNamedElementCollection(Of Legend)
        Public ReadOnly Property Series As New ChartNamedElementCollection(Of Series)

        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            BackColor = Color.White
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim colors() As Color = {Color.SteelBlue, Color.DarkOrange, Color.SeaGreen, Color.Firebrick}
            Dim plot As New Rectangle(40, 30, Width - 60, Height - 60)
            If plot.Width < 2 OrElse plot.Height < 2 Then Return
            e.Graphics.DrawRectangle(Pens.Gray, plot)
            Dim maxY As Double = 0
            Dim maxCount As Integer = 0
            For Each s As Series In Series
                maxCount = Math.Max(maxCount, s.Points.Count)
                For Each p As DataPoint In s.Points
                    maxY = Math.Max(maxY, p.YValue)
                Next
            Next
            If maxY <= 0 Then maxY = 1
            e.Graphics.DrawString(maxY.ToString(), Font, Brushes.Black, 2, plot.Top)
            For i As Integer = 0 To Series.Count - 1
                Dim s As Series = Series(i)
                Using pen As New Pen(colors(i Mod colors.Length), 2), brush As New SolidBrush(pen.Color)
                    e.Graphics.DrawString(s.Name, Font, brush, plot.Left + 100 * i, 8)
                    Dim points As New List(Of PointF)
                    For n As Integer = 0 To s.Points.Count - 1
                        Dim x As Single = plot.Left + If(maxCount > 1, CSng(plot.Width * n / (maxCount - 1)), plot.Width / 2.0F)
                        points.Add(New PointF(x, CSng(plot.Bottom - plot.Height * s.Points(n).YValue / maxY)))
                    Next
                    If points.Count > 1 Then e.Graphics.DrawLines(pen, points.ToArray())
                    For Each p As PointF In points
                        e.Graphics.FillEllipse(brush, p.X - 3, p.Y - 3, 6, 6)
                    Next
                End Using
            Next
        End Sub
    End Class

    Public Class ChartArea
        Inherits ChartNamedElement

        ''' <summary>
        ''' Holds two axes, where the real ChartArea.Axes holds four (X, Y, X2 and Y2); only AxisX
        ''' is reachable by name here.
        ''' </summary>
        Public ReadOnly Property Axes As Axis() = {New Axis(), New Axis()}
        Public ReadOnly Property AxisX As Axis
            Get
                Return Axes(0)
            End Get
        End Property
        Public ReadOnly Property CursorX As New Cursor
        Public ReadOnly Property CursorY As New Cursor
        Public Property IsSameFontSizeForAllAxes As Boolean
    End Class

    Public Class Cursor
        Public Property IsUserEnabled As Boolean
        Public Property IsUserSelectionEnabled As Boolean
    End Class

    Public Class Axis
        Public Property IsLabelAutoFit As Boolean = True
        Public ReadOnly Property LabelStyle As New LabelStyle
        Public ReadOnly Property ScaleView As New AxisScaleView
        Public ReadOnly Property ScrollBar As New AxisScrollBar
    End Class

    Public Class LabelStyle
        Public Property Angle As Integer
        Public Property Interval As Double
        Public Property IntervalType As DateTimeIntervalType
    End Class

    Public Class AxisScaleView
        Public Property Position As Double

        ''' <summary>Undoes zoom steps; this chart never zooms, so there is nothing to undo.</summary>
        Public Sub ZoomReset(numberOfViews As Integer)
        End Sub
    End Class

    Public Class AxisScrollBar
        Public Property ButtonStyle As ScrollBarButtonStyles
        Public Property Size As Double
    End Class

    Public Class Legend
        Inherits ChartNamedElement
    End Class

    Public Class Series
        Inherits ChartNamedElement

        Public Property ChartArea As String
        Public Property Legend As String
        Public ReadOnly Property Points As New DataPointCollection
    End Class

    ''' <summary>
    ''' The real DataPoint keeps XValue as a Double and its Y values in a YValues array; this stub
    ''' keeps the X as it was passed and a single YValue.
    ''' </summary>
    Public Class DataPoint
        Public Property XValue As Object
        Public Property YValue As Double
    End Class

    Public Class DataPointCollection
        Inherits Collection(Of DataPoint)

        ''' <summary>Adds a point; Y is read as a number, so "00000012" counts as 12.</summary>
        Public Sub AddXY(xValue As Object, yValue As Object)
            ' Unlike the real AddXY, which takes a parameter array of Y values and returns the new
            ' point's index, this takes one Y and returns nothing.
            Add(New DataPoint With {.XValue = xValue, .YValue = Convert.ToDouble(yValue, Globalization.CultureInfo.InvariantCulture)})
        End Sub
    End Class

End Namespace
