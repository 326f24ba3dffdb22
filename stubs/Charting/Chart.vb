' Stand-in for System.Windows.Forms.DataVisualization.Charting (Chart, ChartArea, Series, Annotations), whose Mono 6.8 implementation throws; the members src/Oscilloscope and its layout use.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Windows.Forms

Public Enum SeriesChartType
    Point
    Line
    StepLine
    FastLine
End Enum

''' <summary>
''' Only four hit kinds exist here. The library's enum has many more, such as axis labels, gridlines
''' and legend items, and numbers them differently.
''' </summary>
Public Enum ChartElementType
    [Nothing]
    PlottingArea
    DataPoint
    Annotation
End Enum

''' <summary>
''' This stub has no EMF formats, unlike the library. ToImageFormat below writes any value it does
''' not map as PNG.
''' </summary>
Public Enum ChartImageFormat
    Jpeg
    Png
    Bmp
    Tiff
    Gif
End Enum

''' <summary>Anything of the chart whose change redraws it.</summary>
Public MustInherit Class ChartElement
    Friend Parent As ChartElement

    Friend Overridable Sub Changed()
        If Parent IsNot Nothing Then Parent.Changed()
    End Sub
End Class

Public MustInherit Class ChartNamedElement
    Inherits ChartElement
    Friend Chart As Chart

    Public Property Name As String = ""

    Friend Overrides Sub Changed()
        If Chart IsNot Nothing Then Chart.Changed()
    End Sub
End Class

Public Class ChartNamedElementCollection(Of T As ChartNamedElement)
    Inherits Collection(Of T)
    Friend ReadOnly Chart As Chart

    Friend Sub New(owner As Chart)
        Chart = owner
    End Sub

    Default Public Overloads ReadOnly Property Item(name As String) As T
        Get
            Dim found = FindByName(name)
            If found Is Nothing Then Throw New ArgumentException("No chart element named '" & name & "'.")
            Return found
        End Get
    End Property

    Public Function FindByName(name As String) As T
        For Each element In Me
            If element.Name = name Then Return element
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Names are not checked in this stub, so two elements may share one and FindByName returns the
    ''' first. The library throws an ArgumentException when a name is already in use.
    ''' </summary>
    Protected Overrides Sub InsertItem(index As Integer, item As T)
        item.Chart = Chart
        MyBase.InsertItem(index, item)
        Chart.Changed()
    End Sub

    Protected Overrides Sub RemoveItem(index As Integer)
        MyBase.RemoveItem(index)
        Chart.Changed()
    End Sub

    Protected Overrides Sub ClearItems()
        MyBase.ClearItems()
        Chart.Changed()
    End Sub
End Class

Public Class ChartAreaCollection
    Inherits ChartNamedElementCollection(Of ChartArea)
    Friend Sub New(owner As Chart)
        MyBase.New(owner)
    End Sub

    Public Overloads Function Add(name As String) As ChartArea
        Dim area As New ChartArea(name)
        Add(area)
        Return area
    End Function
End Class

Public Class SeriesCollection
    Inherits ChartNamedElementCollection(Of Series)
    Friend Sub New(owner As Chart)
        MyBase.New(owner)
    End Sub

    Public Overloads Function Add(name As String) As Series
        Dim serie As New Series(name)
        Add(serie)
        Return serie
    End Function
End Class

Public Class LegendCollection
    Inherits ChartNamedElementCollection(Of Legend)
    Friend Sub New(owner As Chart)
        MyBase.New(owner)
    End Sub

    Public Overloads Function Add(name As String) As Legend
        Dim item As New Legend With {.Name = name}
        Add(item)
        Return item
    End Function
End Class

Public Class AnnotationCollection
    Inherits ChartNamedElementCollection(Of Annotation)
    Friend Sub New(owner As Chart)
        MyBase.New(owner)
    End Sub
End Class

''' <summary>The chart: its areas (each stacked in its share of the height), their series drawn over the axes' grids, then the annotations.</summary>
Public Class Chart
    Inherits Control
    Implements ISupportInitialize

    ''' <summary>
    ''' A series with no colour of its own takes this stub's eight colours in turn, by its index in
    ''' Series. The library's default BrightPastel palette uses other colours.
    ''' </summary>
    Private Shared ReadOnly Palette() As Color = {Color.RoyalBlue, Color.OrangeRed, Color.ForestGreen, Color.Goldenrod, Color.Purple, Color.Teal, Color.Brown, Color.SlateGray}
    Private Initializing As Boolean
    Private RedrawPending As Boolean

    Public Sub New()
        SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
        BackColor = Color.White
        ChartAreas = New ChartAreaCollection(Me)
        Series = New SeriesCollection(Me)
        Legends = New LegendCollection(Me)
        Annotations = New AnnotationCollection(Me)
    End Sub

    Public ReadOnly Property ChartAreas As ChartAreaCollection
    Public ReadOnly Property Series As SeriesCollection
    Public ReadOnly Property Legends As LegendCollection
    Public ReadOnly Property Annotations As AnnotationCollection

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        Initializing = True
    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit
        Initializing = False
        Changed()
    End Sub

    Friend Sub Changed()
        If RedrawPending Then Return
        RedrawPending = True
        Invalidate()
    End Sub

    Friend Function SeriesColor(serie As Series) As Color
        If Not serie.Color.IsEmpty Then Return serie.Color
        Return Palette(Math.Max(0, Series.IndexOf(serie)) Mod Palette.Length)
    End Function

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        RedrawPending = False
        If Not Initializing Then PaintChart(e.Graphics)
        MyBase.OnPaint(e)
    End Sub

    Private Sub PaintChart(g As Graphics)
        For Each area In ChartAreas
            area.Paint(g)
        Next
        For Each note In Annotations
            note.Paint(g)
        Next
    End Sub

    ''' <summary>What lies at (x, y) in client pixels: an annotation, else the nearest data point within 5 pixels, else the plotting area.</summary>
    Public Function HitTest(x As Integer, y As Integer) As HitTestResult
        Dim result As New HitTestResult
        For i = Annotations.Count - 1 To 0 Step -1
            If Annotations(i).Bounds.Contains(x, y) Then
                result.ChartElementType = ChartElementType.Annotation
                result.Object = Annotations(i)
                Return result
            End If
        Next
        For Each area In ChartAreas
            Dim r = area.PlotRectangle()
            If Not r.Contains(x, y) Then Continue For
            result.ChartElementType = ChartElementType.PlottingArea
            result.ChartArea = area
            result.Object = area
            Dim xMin = area.AxisX.Minimum, xMax = area.AxisX.Maximum, yMin = area.AxisY.Minimum, yMax = area.AxisY.Maximum
            Dim best = 5.0
            For Each serie In area.Members()
                For i = 0 To serie.Points.Count - 1
                    Dim dx = area.AxisX.ToPixel(serie.Points(i).XValue, xMin, xMax, r) - x
                    Dim dy = area.AxisY.ToPixel(serie.Points(i).YValues(0), yMin, yMax, r) - y
                    Dim distance = Math.Sqrt(dx * dx + dy * dy)
                    If distance <= best Then
                        best = distance
                        result.ChartElementType = ChartElementType.DataPoint
                        result.Series = serie
                        result.PointIndex = i
                        result.Object = serie.Points(i)
                    End If
                Next
            Next
            Return result
        Next
        Return result
    End Function

    Public Sub SaveImage(imageFileName As String, format As ChartImageFormat)
        Using image = RenderImage()
            image.Save(imageFileName, ToImageFormat(format))
        End Using
    End Sub

    Public Sub SaveImage(imageStream As Stream, format As ChartImageFormat)
        Using image = RenderImage()
            image.Save(imageStream, ToImageFormat(format))
        End Using
    End Sub

    Private Function RenderImage() As Bitmap
        Dim image As New Bitmap(Math.Max(1, ClientSize.Width), Math.Max(1, ClientSize.Height))
        Using g = Graphics.FromImage(image)
            g.Clear(BackColor)
            PaintChart(g)
        End Using
        Return image
    End Function

    Private Shared Function ToImageFormat(format As ChartImageFormat) As ImageFormat
        Select Case format
            Case ChartImageFormat.Jpeg : Return ImageFormat.Jpeg
            Case ChartImageFormat.Bmp : Return ImageFormat.Bmp
            Case ChartImageFormat.Tiff : Return ImageFormat.Tiff
            Case ChartImageFormat.Gif : Return ImageFormat.Gif
            Case Else : Return ImageFormat.Png
        End Select
    End Function
End Class

Public Class HitTestResult
    Public Property ChartElementType As ChartElementType = ChartElementType.Nothing
    Public Property ChartArea As ChartArea
    Public Property Series As Series
    Public Property PointIndex As Integer = -1
    Public Property [Object] As Object
End Class

Public Class ChartArea
    Inherits ChartNamedElement
    Private _BackColor As Color = Color.Empty

    Public Sub New()
        AxisX = New Axis(Me, True)
        AxisY = New Axis(Me, False)
    End Sub

    Public Sub New(name As String)
        Me.New()
        Me.Name = name
    End Sub

    Public ReadOnly Property AxisX As Axis
    Public ReadOnly Property AxisY As Axis

    Public Property BackColor As Color
        Get
            Return _BackColor
        End Get
        Set(value As Color)
            _BackColor = value : Changed()
        End Set
    End Property

    ''' <summary>The inner plot rectangle in chart pixels: this area's share of the chart, less room for the axis labels when shown.</summary>
    Friend Function PlotRectangle() As Rectangle
        Dim share = Chart.ClientSize.Height \ Math.Max(1, Chart.ChartAreas.Count)
        Dim left = If(AxisY.LabelStyle.Enabled, 45, 0), top = If(AxisY.LabelStyle.Enabled, 8, 0)
        Dim right = If(AxisX.LabelStyle.Enabled, 15, 0), bottom = If(AxisX.LabelStyle.Enabled, 20, 0)
        Return New Rectangle(left, Chart.ChartAreas.IndexOf(Me) * share + top, Chart.ClientSize.Width - left - right - 1, share - top - bottom - 1)
    End Function

    ''' <summary>The enabled series drawn in this area (those naming it, or naming none when it is the first).</summary>
    Friend Iterator Function Members() As IEnumerable(Of Series)
        For Each serie In Chart.Series
            If serie.Enabled AndAlso (serie.ChartArea = Name OrElse (serie.ChartArea = "" AndAlso Chart.ChartAreas.IndexOf(Me) = 0)) Then Yield serie
        Next
    End Function

    Friend Sub Paint(g As Graphics)
        Dim r = PlotRectangle()
        If r.Width <= 0 OrElse r.Height <= 0 Then Return
        Dim xMin = AxisX.Minimum, xMax = AxisX.Maximum, yMin = AxisY.Minimum, yMax = AxisY.Maximum
        If Not BackColor.IsEmpty Then
            Using brush As New SolidBrush(BackColor)
                g.FillRectangle(brush, r)
            End Using
        End If
        AxisX.Paint(g, r, xMin, xMax)
        AxisY.Paint(g, r, yMin, yMax)
        Dim state = g.Save()
        g.SetClip(r)
        For Each serie In Members()
            Dim pts(serie.Points.Count - 1) As PointF
            For i = 0 To pts.Length - 1
                pts(i) = New PointF(OnScreen(AxisX.ToPixel(serie.Points(i).XValue, xMin, xMax, r)), OnScreen(AxisY.ToPixel(serie.Points(i).YValues(0), yMin, yMax, r)))
            Next
            Dim color = Chart.SeriesColor(serie)
            Using pen As New Pen(color, serie.BorderWidth), brush As New SolidBrush(color)
                Select Case serie.ChartType
                    Case SeriesChartType.Point
                        Dim d = serie.BorderWidth + 4
                        For Each p In pts
                            g.FillEllipse(brush, p.X - d / 2.0F, p.Y - d / 2.0F, d, d)
                        Next
                    Case SeriesChartType.StepLine
                        Dim steps As New List(Of PointF)
                        For i = 0 To pts.Length - 1
                            If i > 0 Then steps.Add(New PointF(pts(i).X, pts(i - 1).Y))
                            steps.Add(pts(i))
                        Next
                        If steps.Count > 1 Then g.DrawLines(pen, steps.ToArray())
                    Case Else
                        If pts.Length > 1 Then g.DrawLines(pen, pts)
                End Select
            End Using
        Next
        g.Restore(state)
    End Sub

    ''' <summary>Keeps far-off points within what GDI+ draws.</summary>
    Private Shared Function OnScreen(pixel As Double) As Single
        Return CSng(Math.Max(-100000.0, Math.Min(100000.0, pixel)))
    End Function
End Class

''' <summary>An axis of a chart area: its range (NaN = fitted to the data), its grid interval (0 = a tenth of the range), grid and labels.</summary>
Public Class Axis
    Inherits ChartElement
    Private ReadOnly Area As ChartArea
    Private ReadOnly IsX As Boolean
    Private _Minimum As Double = Double.NaN
    Private _Maximum As Double = Double.NaN
    Private _Interval As Double

    Friend Sub New(owner As ChartArea, horizontal As Boolean)
        Area = owner
        Parent = owner
        IsX = horizontal
        MajorGrid = New Grid With {.Parent = Me}
        LabelStyle = New LabelStyle With {.Parent = Me}
    End Sub

    Public ReadOnly Property MajorGrid As Grid
    Public ReadOnly Property LabelStyle As LabelStyle

    Public Property Minimum As Double
        Get
            Return If(Double.IsNaN(_Minimum), DataLimit(True), _Minimum)
        End Get
        Set(value As Double)
            _Minimum = value : Changed()
        End Set
    End Property

    Public Property Maximum As Double
        Get
            Return If(Double.IsNaN(_Maximum), DataLimit(False), _Maximum)
        End Get
        Set(value As Double)
            _Maximum = value : Changed()
        End Set
    End Property

    Public Property Interval As Double
        Get
            Return _Interval
        End Get
        Set(value As Double)
            _Interval = value : Changed()
        End Set
    End Property

    ''' <summary>The lowest or highest value of the area's series on this axis (0 and 1 without data).</summary>
    Private Function DataLimit(lowest As Boolean) As Double
        ' An automatic range here is exactly the lowest and highest data value, or 0 to 1 without
        ' data. The library rounds automatic ranges out to round values, and by default starts a
        ' value axis from zero.
        Dim low = Double.MaxValue, high = Double.MinValue
        If Area.Chart IsNot Nothing Then
            For Each serie In Area.Members()
                For Each p In serie.Points
                    Dim v = If(IsX, p.XValue, p.YValues(0))
                    low = Math.Min(low, v) : high = Math.Max(high, v)
                Next
            Next
        End If
        If low > high Then low = 0 : high = 1
        If low = high Then high = low + 1
        Return If(lowest, low, high)
    End Function

    Friend Function ToPixel(value As Double, min As Double, max As Double, r As Rectangle) As Double
        If IsX Then Return r.Left + (value - min) / (max - min) * r.Width
        Return r.Bottom - (value - min) / (max - min) * r.Height
    End Function

    Public Function ValueToPixelPosition(axisValue As Double) As Double
        Return ToPixel(axisValue, Minimum, Maximum, Area.PlotRectangle())
    End Function

    Public Function PixelPositionToValue(position As Double) As Double
        Dim r = Area.PlotRectangle(), min = Minimum, max = Maximum
        If IsX Then Return min + (position - r.Left) / r.Width * (max - min)
        Return min + (r.Bottom - position) / r.Height * (max - min)
    End Function

    ''' <summary>Grid lines (vertical for X, horizontal for Y) and their labels at the multiples of the interval.</summary>
    Friend Sub Paint(g As Graphics, r As Rectangle, min As Double, max As Double)
        ' An interval of 0, or one giving more than 1000 lines, becomes a tenth of the range: 0 to
        ' 3 gives lines every 0.3. The library instead picks a round automatic interval.
        Dim stepValue = If(_Interval > 0 AndAlso (max - min) / _Interval <= 1000, _Interval, (max - min) / 10)
        If Not (stepValue > 0) OrElse Not (MajorGrid.Enabled OrElse LabelStyle.Enabled) Then Return
        Dim font = Area.Chart.Font
        Using pen As New Pen(MajorGrid.LineColor), brush As New SolidBrush(Area.Chart.ForeColor)
            For k = Math.Ceiling(min / stepValue - 0.000000001) To Math.Floor(max / stepValue + 0.000000001)
                Dim v = k * stepValue, p = CSng(ToPixel(v, min, max, r))
                Dim text = v.ToString("G4"), size = g.MeasureString(text, font)
                If IsX Then
                    If MajorGrid.Enabled Then g.DrawLine(pen, p, r.Top, p, r.Bottom)
                    If LabelStyle.Enabled Then g.DrawString(text, font, brush, p - size.Width / 2, r.Bottom + 2)
                Else
                    If MajorGrid.Enabled Then g.DrawLine(pen, r.Left, p, r.Right, p)
                    If LabelStyle.Enabled Then g.DrawString(text, font, brush, r.Left - size.Width - 2, p - size.Height / 2)
                End If
            Next
        End Using
    End Sub
End Class

Public Class Grid
    Inherits ChartElement
    Private _Enabled As Boolean = True
    Private _LineColor As Color = Color.Black

    Public Property Enabled As Boolean
        Get
            Return _Enabled
        End Get
        Set(value As Boolean)
            _Enabled = value : Changed()
        End Set
    End Property

    Public Property LineColor As Color
        Get
            Return _LineColor
        End Get
        Set(value As Color)
            _LineColor = value : Changed()
        End Set
    End Property
End Class

Public Class LabelStyle
    Inherits ChartElement
    Private _Enabled As Boolean = True

    Public Property Enabled As Boolean
        Get
            Return _Enabled
        End Get
        Set(value As Boolean)
            _Enabled = value : Changed()
        End Set
    End Property
End Class

''' <summary>
''' Legends only hold a name in this stub and are never drawn, unlike the library, which draws each
''' legend with its series.
''' </summary>
Public Class Legend
    Inherits ChartNamedElement
End Class

''' <summary>A series: its points drawn in its area as lines, points or steps, in its colour and width.</summary>
Public Class Series
    Inherits ChartNamedElement
    Private _ChartType As SeriesChartType = SeriesChartType.Line
    Private _Color As Color = Color.Empty
    Private _BorderWidth As Integer = 1
    Private _Enabled As Boolean = True

    Public Sub New()
        Points = New DataPointCollection(Me)
    End Sub

    Public Sub New(name As String)
        Me.New()
        Me.Name = name
    End Sub

    Public ReadOnly Property Points As DataPointCollection
    Public Property ChartArea As String = ""
    Public Property Legend As String = ""

    Public Property ChartType As SeriesChartType
        Get
            Return _ChartType
        End Get
        Set(value As SeriesChartType)
            _ChartType = value : Changed()
        End Set
    End Property

    Public Property Color As Color
        Get
            Return _Color
        End Get
        Set(value As Color)
            _Color = value : Changed()
        End Set
    End Property

    Public Property BorderWidth As Integer
        Get
            Return _BorderWidth
        End Get
        Set(value As Integer)
            _BorderWidth = value : Changed()
        End Set
    End Property

    Public Property Enabled As Boolean
        Get
            Return _Enabled
        End Get
        Set(value As Boolean)
            _Enabled = value : Changed()
        End Set
    End Property
End Class

Public Class DataPoint
    Public Sub New()
        YValues = {0.0}
    End Sub

    Public Sub New(xValue As Double, yValue As Double)
        Me.XValue = xValue
        YValues = {yValue}
    End Sub

    Public Property XValue As Double
    Public Property YValues As Double()
End Class

Public Class DataPointCollection
    Inherits Collection(Of DataPoint)
    Private ReadOnly Owner As Series

    Friend Sub New(serie As Series)
        Owner = serie
    End Sub

    Public Function AddXY(xValue As Double, yValue As Double) As Integer
        Add(New DataPoint(xValue, yValue))
        Return Count - 1
    End Function

    Protected Overrides Sub InsertItem(index As Integer, item As DataPoint)
        MyBase.InsertItem(index, item)
        Owner.Changed()
    End Sub

    Protected Overrides Sub SetItem(index As Integer, item As DataPoint)
        MyBase.SetItem(index, item)
        Owner.Changed()
    End Sub

    Protected Overrides Sub RemoveItem(index As Integer)
        MyBase.RemoveItem(index)
        Owner.Changed()
    End Sub

    Protected Overrides Sub ClearItems()
        MyBase.ClearItems()
        Owner.Changed()
    End Sub
End Class

''' <summary>An annotation anchored at (AnchorX, AnchorY): axis values when its AxisX/AxisY are set, else percents of the chart.</summary>
Public MustInherit Class Annotation
    Inherits ChartNamedElement
    Friend Bounds As RectangleF

    Public Property AnchorX As Double
    Public Property AnchorY As Double
    Public Property AxisX As Axis
    Public Property AxisY As Axis
    Public Property ForeColor As Color = Color.Black

    Protected Function AnchorPoint() As PointF
        Dim x = If(AxisX IsNot Nothing, AxisX.ValueToPixelPosition(AnchorX), AnchorX * Chart.ClientSize.Width / 100)
        Dim y = If(AxisY IsNot Nothing, AxisY.ValueToPixelPosition(AnchorY), AnchorY * Chart.ClientSize.Height / 100)
        Return New PointF(CSng(x), CSng(y))
    End Function

    Friend MustOverride Sub Paint(g As Graphics)
End Class

''' <summary>A text whose bottom centre sits on the anchor.</summary>
Public Class TextAnnotation
    Inherits Annotation

    Public Property Text As String = ""

    Friend Overrides Sub Paint(g As Graphics)
        Dim size = g.MeasureString(Text, Chart.Font), anchor = AnchorPoint()
        Bounds = New RectangleF(anchor.X - size.Width / 2, anchor.Y - size.Height, size.Width, size.Height)
        PaintFrame(g)
        Using brush As New SolidBrush(ForeColor)
            g.DrawString(Text, Chart.Font, brush, Bounds.Location)
        End Using
    End Sub

    Protected Overridable Sub PaintFrame(g As Graphics)
    End Sub
End Class

''' <summary>A text in a frame.</summary>
Public Class RectangleAnnotation
    Inherits TextAnnotation

    Public Property BackColor As Color = Color.Empty
    Public Property LineColor As Color = Color.Black

    Protected Overrides Sub PaintFrame(g As Graphics)
        If Not BackColor.IsEmpty Then
            Using brush As New SolidBrush(BackColor)
                g.FillRectangle(brush, Bounds)
            End Using
        End If
        Using pen As New Pen(LineColor)
            g.DrawRectangle(pen, Bounds.X, Bounds.Y, Bounds.Width, Bounds.Height)
        End Using
    End Sub
End Class
