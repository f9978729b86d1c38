' Stand-in for System.Windows.Forms.DataVisualization.Charting: Mono's Chart throws
' NotImplementedException (BeginInit, ChartAreas.Add, Series.Add, SaveImage) and no package
' registry serves that assembly. It holds only the types and members the form uses, and plots
' plainly: each series' points in its colour (lines for Line and FastLine, dots for Point) in a
' frame scaled to the points' range, with the chart's title and the axis titles. SaveImage writes
' the same picture.
Imports System.ComponentModel
Imports System.Drawing.Imaging

Namespace Global.System.Windows.Forms.DataVisualization.Charting

    Public Enum BorderSkinStyle
        Sunken
    End Enum

    Public Enum ChartColorPalette
        Bright
    End Enum

    Public Enum ChartDashStyle
        NotSet
        Solid
    End Enum

    Public Enum ChartValueType
        Int32
    End Enum

    Public Enum DateTimeIntervalType
        Number
    End Enum

    ''' <summary>
    ''' Only three chart types exist here, and Zeichnen draws dots of 4 pixels for Point and a
    ''' polyline for every other type, so Line and FastLine look the same.
    ''' </summary>
    Public Enum SeriesChartType
        Point
        Line
        FastLine
    End Enum

    Public Class BorderSkin
        Public Property BackColor As Color
        Public Property BorderColor As Color
        Public Property SkinStyle As BorderSkinStyle
    End Class

    ''' <summary>
    ''' Grid lines and tick marks of an axis; the settings are kept, not drawn.
    ''' </summary>
    Public Class Grid
        Public Property Enabled As Boolean = True
        Public Property LineDashStyle As ChartDashStyle
        Public Property Interval As Double
        Public Property IntervalOffset As Double
        Public Property IntervalType As DateTimeIntervalType
        Public Property IntervalOffsetType As DateTimeIntervalType
    End Class

    Public Class LabelStyle
        Inherits Grid
        Public Property IsEndLabelVisible As Boolean = True
    End Class

    Public Class Axis
        Public Property Title As String = ""
        Public Property TitleFont As Font = Control.DefaultFont
        Public Property LabelAutoFitMaxFontSize As Integer
        Public ReadOnly Property MajorGrid As New Grid
        Public ReadOnly Property MajorTickMark As New Grid
        Public ReadOnly Property LabelStyle As New LabelStyle
        Public Property Crossing As Double
        Public Property Interval As Double
        Public Property IntervalType As DateTimeIntervalType
        Public Property IntervalOffsetType As DateTimeIntervalType
        Public Property IsMarginVisible As Boolean = True
        Public Property IsMarksNextToAxis As Boolean = True
        Public Property IsStartedFromZero As Boolean = True
    End Class

    Public Class ChartArea
        Public Property Name As String
        Public ReadOnly Property AxisX As New Axis
        Public ReadOnly Property AxisY As New Axis
        Public Property BorderDashStyle As ChartDashStyle
    End Class

    Public Class Title
        Public Property Name As String
        Public Property Text As String = ""
        Public Property Font As Font = Control.DefaultFont
    End Class

    Public Class DataPoint
        Public Property XValue As Double
        Public Property YValues As Double()
    End Class

    ''' <summary>
    ''' The points of a series; each change asks the chart to draw itself again.
    ''' </summary>
    Public Class DataPointCollection
        Inherits ObjectModel.Collection(Of DataPoint)

        Friend Chart As Chart

        ''' <summary>
        ''' This is a Sub here, while the library's AddXY returns the index of the new point.
        ''' </summary>
        Public Sub AddXY(ByVal xValue As Double, ByVal yValue As Double)
            Add(New DataPoint With {.XValue = xValue, .YValues = New Double() {yValue}})
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As DataPoint)
            SyncLock Me
                MyBase.InsertItem(index, item)
            End SyncLock
            If Chart IsNot Nothing Then Chart.Invalidate()
        End Sub

        Protected Overrides Sub ClearItems()
            SyncLock Me
                MyBase.ClearItems()
            End SyncLock
            If Chart IsNot Nothing Then Chart.Invalidate()
        End Sub
    End Class

    Public Class Series
        Public Property Name As String
        Public Property ChartArea As String
        Public Property ChartType As SeriesChartType
        Public Property Color As Color
        Public Property Font As Font
        Public Property Legend As String
        Public Property BorderWidth As Integer = 1
        Public Property XValueType As ChartValueType
        Public Property YValueType As ChartValueType
        Public ReadOnly Property Points As New DataPointCollection
    End Class

    ''' <summary>
    ''' Series by name or index.
    ''' </summary>
    Public Class SeriesCollection
        Inherits ObjectModel.KeyedCollection(Of String, Series)

        Private ReadOnly Chart As Chart

        Friend Sub New(ByVal Chart As Chart)
            Me.Chart = Chart
        End Sub

        Protected Overrides Function GetKeyForItem(ByVal item As Series) As String
            Return item.Name
        End Function

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Series)
            item.Points.Chart = Chart
            MyBase.InsertItem(index, item)
        End Sub
    End Class

    Public Class Chart
        Inherits Control
        Implements ISupportInitialize

        Public ReadOnly Property BorderSkin As New BorderSkin
        Public Property BorderlineDashStyle As ChartDashStyle
        Public Property Palette As ChartColorPalette
        Public ReadOnly Property ChartAreas As New List(Of ChartArea)
        Public ReadOnly Property Titles As New List(Of Title)
        Public ReadOnly Property Series As SeriesCollection

        Public Sub New()
            Series = New SeriesCollection(Me)
            SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.ResizeRedraw, True)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Public Sub SaveImage(ByVal imageFileName As String, ByVal format As ImageFormat)
            Using Bild As New Bitmap(Width, Height)
                Using g As Graphics = Graphics.FromImage(Bild)
                    Zeichnen(g)
                End Using
                Bild.Save(imageFileName, format)
            End Using
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Zeichnen(e.Graphics)
        End Sub

        Private Sub Zeichnen(ByVal g As Graphics)
            g.Clear(BackColor)
            Dim Rahmen As New Rectangle(70, 35, Math.Max(Width - 90, 1), Math.Max(Height - 85, 1))
            For Each t As Title In Titles
                g.DrawString(t.Text, t.Font, Brushes.Black, (Width - g.MeasureString(t.Text, t.Font).Width) / 2, 8)
            Next
            If ChartAreas.Count > 0 Then
                Dim x As Axis = ChartAreas(0).AxisX, y As Axis = ChartAreas(0).AxisY
                g.DrawString(x.Title, x.TitleFont, Brushes.Black, Rahmen.Left + (Rahmen.Width - g.MeasureString(x.Title, x.TitleFont).Width) / 2, Rahmen.Bottom + 22)
                Dim Zustand As Drawing2D.GraphicsState = g.Save()
                g.TranslateTransform(8, Rahmen.Top + (Rahmen.Height + g.MeasureString(y.Title, y.TitleFont).Width) / 2)
                g.RotateTransform(-90)
                g.DrawString(y.Title, y.TitleFont, Brushes.Black, 0, 0)
                g.Restore(Zustand)
            End If
            g.DrawRectangle(Pens.Black, Rahmen)

            ' The frame spans the finite points of all series.
            Dim Punkte As New List(Of DataPoint())
            For Each s As Series In Series
                SyncLock s.Points
                    Punkte.Add(s.Points.Where(Function(p) Not (Double.IsNaN(p.XValue) OrElse Double.IsInfinity(p.XValue) OrElse Double.IsNaN(p.YValues(0)) OrElse Double.IsInfinity(p.YValues(0)))).ToArray())
                End SyncLock
            Next
            Dim Alle = Punkte.SelectMany(Function(p) p)
            If Not Alle.Any() Then Return
            Dim xMin As Double = Alle.Min(Function(p) p.XValue), xMax As Double = Alle.Max(Function(p) p.XValue)
            ' The Y range runs from the smallest to the largest finite value, so IsStartedFromZero
            ' is ignored; the library's Chart, with IsStartedFromZero True, widens the axis to
            ' include zero.
            Dim yMin As Double = Alle.Min(Function(p) p.YValues(0)), yMax As Double = Alle.Max(Function(p) p.YValues(0))
            If xMax = xMin Then xMax = xMin + 1
            If yMax = yMin Then yMax = yMin + 1
            Dim Schrift As Font = Control.DefaultFont
            ' Only the two ends of each axis get a label, and the Grid, Interval and Crossing
            ' settings play no part, unlike the library's axes.
            g.DrawString(xMin.ToString("G6"), Schrift, Brushes.Black, Rahmen.Left, Rahmen.Bottom + 3)
            Dim Text As String = xMax.ToString("G6")
            g.DrawString(Text, Schrift, Brushes.Black, Rahmen.Right - g.MeasureString(Text, Schrift).Width, Rahmen.Bottom + 3)
            Text = yMax.ToString("G6")
            g.DrawString(Text, Schrift, Brushes.Black, Rahmen.Left - g.MeasureString(Text, Schrift).Width, Rahmen.Top)
            Text = yMin.ToString("G6")
            g.DrawString(Text, Schrift, Brushes.Black, Rahmen.Left - g.MeasureString(Text, Schrift).Width, Rahmen.Bottom - Schrift.Height)

            g.SetClip(Rahmen)
            For i As Integer = 0 To Series.Count - 1
                Dim Farbe As Color = Series(i).Color
                ' Palette is ignored. A series without a colour is drawn RoyalBlue at even
                ' positions and OrangeRed at odd ones, not in the colours of the Bright palette.
                If Farbe.IsEmpty Then Farbe = If(i Mod 2 = 0, Color.RoyalBlue, Color.OrangeRed)
                Dim Orte As PointF() = Punkte(i).Select(Function(p) New PointF(CSng(Rahmen.Left + (p.XValue - xMin) / (xMax - xMin) * Rahmen.Width), CSng(Rahmen.Bottom - (p.YValues(0) - yMin) / (yMax - yMin) * Rahmen.Height))).ToArray()
                If Series(i).ChartType = SeriesChartType.Point Then
                    Using Pinsel As New SolidBrush(Farbe)
                        For Each o As PointF In Orte
                            g.FillEllipse(Pinsel, o.X - 2, o.Y - 2, 4, 4)
                        Next
                    End Using
                ElseIf Orte.Length > 1 Then
                    Using Stift As New Pen(Farbe, Series(i).BorderWidth)
                        g.DrawLines(Stift, Orte)
                    End Using
                End If
            Next
            g.ResetClip()
        End Sub
    End Class

End Namespace
