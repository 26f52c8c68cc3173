' Stand-in for the ComponentOne chart control C1.Win.C1Chart, which no registry serves. It holds the
' chart model that the controls of CommonCtrls fill and read back, converts between data and pixel
' coordinates, raises ChartChanged, PaintPlotArea and ShowTooltip, and paints the series plainly.
' Only the members those controls call are here.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

#Region "Enumerations"
Public Enum BorderStyleEnum
    None
    Solid
End Enum

Public Enum Chart2DTypeEnum
    XYPlot
    Bar
    Gantt
End Enum

Public Enum AnnotationMethodEnum
    Values
    ValueLabels
End Enum

<Flags()> Public Enum AxisScrollBarButtonFlags
    NoButtons = 0
    AllowLeft = 1
    AllowRight = 2
    ScrollButtons = 3
End Enum

Public Enum TickMarksEnum
    None
    Outside
End Enum

Public Enum RotationEnum
    Rotate0
    Rotate90
    Rotate180
    Rotate270
End Enum

Public Enum SymbolShapeEnum
    None
    Dot
End Enum

Public Enum SeriesDisplayEnum
    Show
    Hide
End Enum

Public Enum ValueLabelAppearanceEnum
    Standard
    Cursor
    TriangleMarker
End Enum

Public Enum AttachMethodEnum
    Coordinate
    DataCoordinate
End Enum

Public Enum LabelCompassEnum
    North
    East
    South
    West
End Enum

Public Enum AlignHorzEnum
    Near
    Center
    Far
End Enum

Public Enum AlarmZoneShapeEnum
    Rectangle
End Enum
#End Region

''' <summary>Base of every part of the model: a change repaints the chart that owns it.</summary>
Public MustInherit Class ChartPart
    Friend Owner As C1Chart

    Friend Sub New(ByVal a_Owner As C1Chart)
        Owner = a_Owner
    End Sub

    Protected Sub Changed()
        If Owner IsNot Nothing Then Owner.ModelChanged()
    End Sub
End Class

''' <summary>A list of parts of the chart: a change to it repaints the chart.</summary>
Public MustInherit Class ChartPartList(Of T)
    Inherits ChartPart
    Friend ReadOnly Items As New List(Of T)

    Friend Sub New(ByVal a_Owner As C1Chart)
        MyBase.New(a_Owner)
    End Sub

    Public Sub Clear()
        Items.Clear()
        Changed()
    End Sub

    Protected Function AddItem(ByVal a_Item As T) As T
        Items.Add(a_Item)
        Changed()
        Return a_Item
    End Function

    Public ReadOnly Property Count As Integer
        Get
            Return Items.Count
        End Get
    End Property

    ''' <summary>The item at a position of the list.</summary>
    Default Public ReadOnly Property Item(ByVal a_Index As Integer) As T
        Get
            Return Items(a_Index)
        End Get
    End Property
End Class

#Region "Styles"
Public Class Rounding
    Public Property LeftTop As Integer
    Public Property RightTop As Integer
    Public Property RightBottom As Integer
    Public Property LeftBottom As Integer
End Class

''' <summary>
''' Neither the border nor its rounded corners are ever drawn in this stub, whereas the library's
''' chart paints them.
''' </summary>
Public Class Border
    Public Property BorderStyle As BorderStyleEnum = BorderStyleEnum.Solid
    Public ReadOnly Property Rounding As New Rounding
End Class

Public Class Style
    Public Property BackColor As Color = Color.Transparent
    Public Property ForeColor As Color = Color.Black
    Public Property HorizontalAlignment As AlignHorzEnum = AlignHorzEnum.Center
    Public ReadOnly Property Border As New Border
End Class

Public Class LineStyle
    Public Property Color As Color = Color.Blue
End Class

Public Class SymbolStyle
    Public Property Shape As SymbolShapeEnum = SymbolShapeEnum.None
    Public Property Color As Color = Color.Blue
End Class

Public Class FillStyle
    Public Property Color1 As Color = Color.Blue
    Public Property Color2 As Color = Color.Blue
    Public Property OutlineColor As Color = Color.Blue
End Class

Public Class Interaction
    Public Property Enabled As Boolean
    Public Property RotateData As String = ""
    Public Property ScaleData As String = ""
    Public Property TranslationData As String = ""
    Public Property ZoomData As String = ""
End Class

Public Class ChartToolTip
    Public Property Enabled As Boolean
    Public Property AutoPopDelay As Integer = 5000
End Class

Public Class Legend
    Inherits ChartPart
    Private m_Visible As Boolean

    Friend Sub New(ByVal a_Owner As C1Chart)
        MyBase.New(a_Owner)
    End Sub

    Public Property Visible As Boolean
        Get
            Return m_Visible
        End Get
        Set(ByVal value As Boolean)
            m_Visible = value
            Changed()
        End Set
    End Property
End Class
#End Region

#Region "Data"
''' <summary>The values of one coordinate of a series.</summary>
Public Class ChartDataArray
    Inherits ChartPart
    Private ReadOnly m_Values As New List(Of Double)

    Friend Sub New(ByVal a_Owner As C1Chart)
        MyBase.New(a_Owner)
    End Sub

    Public Sub Add(ByVal a_Value As Double)
        m_Values.Add(a_Value)
        Changed()
    End Sub

    Default Public Property Item(ByVal a_Index As Integer) As Double
        Get
            Return m_Values(a_Index)
        End Get
        Set(ByVal value As Double)
            m_Values(a_Index) = value
            Changed()
        End Set
    End Property

    Public ReadOnly Property Length As Integer
        Get
            Return m_Values.Count
        End Get
    End Property
End Class

Public Class ChartDataSeries
    Inherits ChartPart
    Private m_Display As SeriesDisplayEnum = SeriesDisplayEnum.Show
    Public Property Label As String = ""
    Public ReadOnly Property LineStyle As New LineStyle
    Public ReadOnly Property SymbolStyle As New SymbolStyle
    Public ReadOnly Property FillStyle As New FillStyle
    Public ReadOnly Property X As ChartDataArray
    Public ReadOnly Property Y As ChartDataArray
    Public ReadOnly Property Y1 As ChartDataArray
    ''' <summary>The chart group whose series list holds this series.</summary>
    Public Property Group As ChartGroup

    Public Sub New()
        MyBase.New(Nothing)
        X = New ChartDataArray(Nothing)
        Y = New ChartDataArray(Nothing)
        Y1 = New ChartDataArray(Nothing)
    End Sub

    Friend Sub Attach(ByVal a_Group As ChartGroup)
        Group = a_Group
        Owner = a_Group.Owner
        X.Owner = Owner
        Y.Owner = Owner
        Y1.Owner = Owner
    End Sub

    Public Property Display As SeriesDisplayEnum
        Get
            Return m_Display
        End Get
        Set(ByVal value As SeriesDisplayEnum)
            m_Display = value
            Changed()
        End Set
    End Property
End Class

Public Class ChartDataSeriesCollection
    Inherits ChartPartList(Of ChartDataSeries)
    Private ReadOnly m_Group As ChartGroup

    Friend Sub New(ByVal a_Group As ChartGroup)
        MyBase.New(a_Group.Owner)
        m_Group = a_Group
    End Sub

    Public Sub Add(ByVal a_Series As ChartDataSeries)
        a_Series.Attach(m_Group)
        AddItem(a_Series)
    End Sub

    Public Function AddNewSeries() As ChartDataSeries
        Dim l_Series As New ChartDataSeries
        Add(l_Series)
        Return l_Series
    End Function
End Class

Public Class ChartData
    Public ReadOnly Property SeriesList As ChartDataSeriesCollection

    Friend Sub New(ByVal a_Group As ChartGroup)
        SeriesList = New ChartDataSeriesCollection(a_Group)
    End Sub
End Class

Public Class ChartGroup
    Inherits ChartPart
    Private m_ChartType As Chart2DTypeEnum = Chart2DTypeEnum.XYPlot
    Public ReadOnly Property ChartData As ChartData

    Friend Sub New(ByVal a_Owner As C1Chart)
        MyBase.New(a_Owner)
        ChartData = New ChartData(Me)
    End Sub

    Public Property ChartType As Chart2DTypeEnum
        Get
            Return m_ChartType
        End Get
        Set(ByVal value As Chart2DTypeEnum)
            m_ChartType = value
            Changed()
        End Set
    End Property

    ''' <summary>Converts a data point to pixels of the chart control; False without a plot area.</summary>
    Public Function DataCoordToCoord(ByVal a_X As Double, ByVal a_Y As Double, ByRef a_PixelX As Single, ByRef a_PixelY As Single) As Boolean
        Dim l_Plot As Rectangle = Owner.PlotRectangle
        If l_Plot.Width <= 0 OrElse l_Plot.Height <= 0 Then Return False
        Dim l_FX As Double = Owner.ChartArea.AxisX.Fraction(a_X)
        Dim l_FY As Double = Owner.ChartArea.AxisY.Fraction(a_Y)
        If Owner.ChartArea.Inverted Then
            a_PixelX = CSng(l_Plot.Left + l_FY * l_Plot.Width)
            a_PixelY = CSng(l_Plot.Bottom - l_FX * l_Plot.Height)
        Else
            a_PixelX = CSng(l_Plot.Left + l_FX * l_Plot.Width)
            a_PixelY = CSng(l_Plot.Bottom - l_FY * l_Plot.Height)
        End If
        Return True
    End Function

    ''' <summary>Converts pixels of the chart control to data; False outside the plot area.</summary>
    Public Function CoordToDataCoord(ByVal a_PixelX As Integer, ByVal a_PixelY As Integer, ByRef a_X As Double, ByRef a_Y As Double) As Boolean
        Dim l_Plot As Rectangle = Owner.PlotRectangle
        If Not l_Plot.Contains(a_PixelX, a_PixelY) Then Return False
        Dim l_FH As Double = (a_PixelX - l_Plot.Left) / l_Plot.Width
        Dim l_FV As Double = (l_Plot.Bottom - a_PixelY) / l_Plot.Height
        If Owner.ChartArea.Inverted Then
            a_X = Owner.ChartArea.AxisX.ValueAt(l_FV)
            a_Y = Owner.ChartArea.AxisY.ValueAt(l_FH)
        Else
            a_X = Owner.ChartArea.AxisX.ValueAt(l_FH)
            a_Y = Owner.ChartArea.AxisY.ValueAt(l_FV)
        End If
        Return True
    End Function
End Class

Public Class ChartGroupsCollection
    Private ReadOnly m_Groups() As ChartGroup

    Friend Sub New(ByVal a_Owner As C1Chart)
        m_Groups = New ChartGroup() {New ChartGroup(a_Owner), New ChartGroup(a_Owner)}
    End Sub

    Default Public ReadOnly Property Item(ByVal a_Index As Integer) As ChartGroup
        Get
            Return m_Groups(a_Index)
        End Get
    End Property
End Class
#End Region

#Region "Axes"
Public Class AxisScrollBar
    Inherits ChartPart
    Private m_Value As Double = 0
    Private m_Scale As Double = 1
    Private m_Min As Double = 0
    Private m_Max As Double = 0
    Public Property [Step] As Double = 1
    Public Property Visible As Boolean
    Public Property Alignment As StringAlignment = StringAlignment.Center
    Public Property Buttons As AxisScrollBarButtonFlags = AxisScrollBarButtonFlags.ScrollButtons

    Friend Sub New(ByVal a_Owner As C1Chart)
        MyBase.New(a_Owner)
    End Sub

    ''' <summary>
    ''' Position of the visible window, 0 at the start of the range and 1 at its end; a value beyond
    ''' either end stands at that end.
    ''' </summary>
    Public Property Value As Double
        Get
            Return m_Value
        End Get
        Set(ByVal value As Double)
            value = Math.Max(0, Math.Min(1, value))
            If value <> m_Value Then
                m_Value = value
                Changed()
                Owner.RaiseChartChanged()
            End If
        End Set
    End Property

    ''' <summary>The visible share of the range, 1 showing all of it.</summary>
    Public Property Scale As Double
        Get
            Return m_Scale
        End Get
        Set(ByVal value As Double)
            If value <> m_Scale Then
                m_Scale = value
                Changed()
                Owner.RaiseChartChanged()
            End If
        End Set
    End Property

    Public Property Min As Double
        Get
            Return m_Min
        End Get
        Set(ByVal value As Double)
            m_Min = value
            Changed()
        End Set
    End Property

    Public Property Max As Double
        Get
            Return m_Max
        End Get
        Set(ByVal value As Double)
            m_Max = value
            Changed()
        End Set
    End Property
End Class

Public Class ValueLabel
    Inherits ChartPart
    Private m_Text As String = ""
    Private m_NumericValue As Double
    Public Property Appearance As ValueLabelAppearanceEnum = ValueLabelAppearanceEnum.Standard
    Public Property Color As Color = Color.Black
    Public Property GridLine As Boolean
    Public Property MarkerSize As Integer = 5

    Friend Sub New(ByVal a_Owner As C1Chart)
        MyBase.New(a_Owner)
    End Sub

    Public Property Text As String
        Get
            Return m_Text
        End Get
        Set(ByVal value As String)
            m_Text = value
            Changed()
        End Set
    End Property

    Public Property NumericValue As Double
        Get
            Return m_NumericValue
        End Get
        Set(ByVal value As Double)
            m_NumericValue = value
            Changed()
        End Set
    End Property
End Class

Public Class ValueLabelsCollection
    Inherits ChartPartList(Of ValueLabel)

    Friend Sub New(ByVal a_Owner As C1Chart)
        MyBase.New(a_Owner)
    End Sub

    Public Function Add(ByVal a_Value As Double, ByVal a_Text As String) As ValueLabel
        Dim l_Label As ValueLabel = AddNewLabel()
        l_Label.NumericValue = a_Value
        l_Label.Text = a_Text
        Return l_Label
    End Function

    Public Function AddNewLabel() As ValueLabel
        Return AddItem(New ValueLabel(Owner))
    End Function

    Public Sub RemoveAt(ByVal a_Index As Integer)
        Items.RemoveAt(a_Index)
        Changed()
    End Sub

    ''' <summary>The first label whose numeric value is the one given, or Nothing.</summary>
    Default Public Overloads ReadOnly Property Item(ByVal a_NumericValue As Double) As ValueLabel
        Get
            Return Items.Find(Function(l) l.NumericValue = a_NumericValue)
        End Get
    End Property
End Class

Public Class Axis
    Inherits ChartPart
    Private ReadOnly m_IsX As Boolean
    Private m_Min As Double = Double.NaN
    Private m_Max As Double = Double.NaN
    Private m_Text As String = ""
    Public Property AnnoMethod As AnnotationMethodEnum = AnnotationMethodEnum.Values
    Public Property NoAnnoOverlap As Boolean
    ''' <summary>
    ''' This stub draws no tick marks, major or minor, whatever this is set to; the library draws
    ''' them.
    ''' </summary>
    Public Property TickMinor As TickMarksEnum = TickMarksEnum.Outside
    Public Property VerticalText As Boolean
    Public Property Alignment As StringAlignment = StringAlignment.Center
    Public Property Reversed As Boolean
    Public Property Rotation As RotationEnum = RotationEnum.Rotate0
    Public Property Visible As Boolean = True
    Public ReadOnly Property ValueLabels As ValueLabelsCollection
    Public ReadOnly Property ScrollBar As AxisScrollBar

    Friend Sub New(ByVal a_Owner As C1Chart, ByVal a_IsX As Boolean)
        MyBase.New(a_Owner)
        m_IsX = a_IsX
        ValueLabels = New ValueLabelsCollection(a_Owner)
        ScrollBar = New AxisScrollBar(a_Owner)
    End Sub

    Public Property Text As String
        Get
            Return m_Text
        End Get
        Set(ByVal value As String)
            m_Text = value
            Changed()
        End Set
    End Property

    ''' <summary>The set minimum; unset, the start of the scroll range or of the data.</summary>
    Public Property Min As Double
        Get
            Return RangeStart()
        End Get
        Set(ByVal value As Double)
            m_Min = value
            Changed()
        End Set
    End Property

    ''' <summary>The set maximum; unset, the end of the scroll range or of the data.</summary>
    Public Property Max As Double
        Get
            Return RangeEnd()
        End Get
        Set(ByVal value As Double)
            m_Max = value
            Changed()
        End Set
    End Property

    Private ReadOnly Property HasScrollRange As Boolean
        Get
            Return ScrollBar.Max > ScrollBar.Min
        End Get
    End Property

    Private Function RangeStart() As Double
        If Not Double.IsNaN(m_Min) Then Return m_Min
        If HasScrollRange Then Return ScrollBar.Min
        Return DataExtent(True)
    End Function

    Private Function RangeEnd() As Double
        If Not Double.IsNaN(m_Max) Then Return m_Max
        If HasScrollRange Then Return ScrollBar.Max
        Return DataExtent(False)
    End Function

    Private Function DataExtent(ByVal a_Low As Boolean) As Double
        Dim l_Values As New List(Of Double)
        For l_Group As Integer = 0 To 1
            Dim l_List As ChartDataSeriesCollection = Owner.ChartGroups(l_Group).ChartData.SeriesList
            For l_Idx As Integer = 0 To l_List.Count - 1
                ' A Gantt chart has one row per series, half a row either side of its index.
                If m_IsX AndAlso Owner.ChartGroups(l_Group).ChartType = Chart2DTypeEnum.Gantt Then l_Values.AddRange({l_Idx - 0.5, l_Idx + 0.5})
                Dim l_Arrays() As ChartDataArray = If(m_IsX, {l_List(l_Idx).X}, {l_List(l_Idx).Y, l_List(l_Idx).Y1})
                For Each l_Array As ChartDataArray In l_Arrays
                    For i As Integer = 0 To l_Array.Length - 1
                        l_Values.Add(l_Array(i))
                    Next
                Next
            Next
        Next
        If l_Values.Count = 0 Then Return If(a_Low, 0, 1)
        Return If(a_Low, l_Values.Min(), l_Values.Max())
    End Function

    ''' <summary>
    ''' The visible part of the range: it starts at Value*(Max-Min)*(1-Scale) past Min and spans
    ''' Scale*(Max-Min).
    ''' </summary>
    Public ReadOnly Property VisibleMin As Double
        Get
            Return RangeStart() + ScrollBar.Value * (RangeEnd() - RangeStart()) * (1 - ScrollBar.Scale)
        End Get
    End Property

    Public ReadOnly Property VisibleMax As Double
        Get
            Return VisibleMin + ScrollBar.Scale * (RangeEnd() - RangeStart())
        End Get
    End Property

    ''' <summary>Where a value lies in the visible part, 0 at its start and 1 at its end.</summary>
    Friend Function Fraction(ByVal a_Value As Double) As Double
        Dim l_Span As Double = VisibleMax - VisibleMin
        Dim l_Fraction As Double = If(l_Span = 0, 0, (a_Value - VisibleMin) / l_Span)
        Return If(Reversed, 1 - l_Fraction, l_Fraction)
    End Function

    Friend Function ValueAt(ByVal a_Fraction As Double) As Double
        If Reversed Then a_Fraction = 1 - a_Fraction
        Return VisibleMin + a_Fraction * (VisibleMax - VisibleMin)
    End Function
End Class

Public Class AlarmZone
    Public Property BackColor As Color = Color.Transparent
    Public Property ForeColor As Color = Color.Black
    Public Property Shape As AlarmZoneShapeEnum = AlarmZoneShapeEnum.Rectangle
    Public Property LowerExtent As Double
    Public Property UpperExtent As Double
    Public Property NearExtent As Double
    Public Property FarExtent As Double
    Public Property Visible As Boolean
    Public Property PatternStyle As HatchStyle = HatchStyle.BackwardDiagonal
    Public Property PatternVisible As Boolean
End Class

Public Class AlarmZonesCollection
    Inherits ChartPartList(Of AlarmZone)

    Friend Sub New(ByVal a_Owner As C1Chart)
        MyBase.New(a_Owner)
    End Sub

    Public Function AddNewZone() As AlarmZone
        Return AddItem(New AlarmZone)
    End Function
End Class

Public Class PlotArea
    Private ReadOnly m_Owner As C1Chart
    Public ReadOnly Property AlarmZones As AlarmZonesCollection

    Friend Sub New(ByVal a_Owner As C1Chart)
        m_Owner = a_Owner
        AlarmZones = New AlarmZonesCollection(a_Owner)
    End Sub

    Public ReadOnly Property Size As Size
        Get
            Return m_Owner.PlotRectangle.Size
        End Get
    End Property
End Class

Public Class Area
    Inherits ChartPart
    Private m_Inverted As Boolean
    Public ReadOnly Property Style As New Style
    Public ReadOnly Property PlotArea As PlotArea
    Public ReadOnly Property AxisX As Axis
    Public ReadOnly Property AxisY As Axis
    ''' <summary>
    ''' This stub neither scales nor draws the second Y axis, unlike the library, which shows it on
    ''' the right of the plot area.
    ''' </summary>
    Public ReadOnly Property AxisY2 As Axis

    Friend Sub New(ByVal a_Owner As C1Chart)
        MyBase.New(a_Owner)
        PlotArea = New PlotArea(a_Owner)
        AxisX = New Axis(a_Owner, True)
        AxisY = New Axis(a_Owner, False)
        AxisY2 = New Axis(a_Owner, False)
    End Sub

    ''' <summary>True puts the X axis upright and the Y axis across.</summary>
    Public Property Inverted As Boolean
        Get
            Return m_Inverted
        End Get
        Set(ByVal value As Boolean)
            m_Inverted = value
            Changed()
        End Set
    End Property
End Class
#End Region

#Region "Chart labels"
Public Class AttachMethodData
    Public Property GroupIndex As Integer
    Public Property X As Double
    Public Property Y As Double
End Class

Public Class Label
    Public Property AttachMethod As AttachMethodEnum = AttachMethodEnum.Coordinate
    Public ReadOnly Property AttachMethodData As New AttachMethodData
    Public Property Compass As LabelCompassEnum = LabelCompassEnum.North
    Public Property Offset As Integer
    Public Property Text As String = ""
    Public ReadOnly Property Style As New Style
    Public Property Visible As Boolean
    Public Property Size As Size = Size.Empty
    Public Property Image As Image
    ''' <summary>
    ''' Ignored by this stub. In the library, a connected label is drawn with a line from the label
    ''' to its attach point.
    ''' </summary>
    Public Property Connected As Boolean
    Public Property TooltipText As String = ""
End Class

Public Class LabelsCollection
    Inherits ChartPartList(Of Label)

    Friend Sub New(ByVal a_Owner As C1Chart)
        MyBase.New(a_Owner)
    End Sub

    Public Function AddNewLabel() As Label
        Return AddItem(New Label)
    End Function
End Class

Public Class ChartLabels
    Public ReadOnly Property LabelsCollection As LabelsCollection

    Friend Sub New(ByVal a_Owner As C1Chart)
        LabelsCollection = New LabelsCollection(a_Owner)
    End Sub
End Class
#End Region

Public Class ShowTooltipEventArgs
    Inherits EventArgs
    Public Property TooltipText As String = ""
    ''' <summary>The index of the point of the series that the mouse rests near.</summary>
    Public Property PointIndex As Integer
End Class

Public Delegate Sub ShowTooltipEventHandler(ByVal sender As Object, ByVal e As ShowTooltipEventArgs)

''' <summary>The chart control.</summary>
Public Class C1Chart
    Inherits Control
    Implements ISupportInitialize

    Private Const MARGIN_LEFT As Integer = 60
    Private Const MARGIN_RIGHT As Integer = 20
    Private Const MARGIN_TOP As Integer = 20
    Private Const MARGIN_BOTTOM As Integer = 45
    Private Const TOOLTIP_DISTANCE As Integer = 6

    Private m_BorderStyle As BorderStyle = BorderStyle.None
    Private m_Painting As Boolean
    Private ReadOnly m_ToolTipWindow As New System.Windows.Forms.ToolTip
    Private m_ToolTipShown As String = ""

    ''' <summary>
    ''' In the library, PropBag carries the chart's saved settings as text, and assigning it
    ''' rebuilds the chart from them. This stub only stores the string, so assigning it changes
    ''' nothing.
    ''' </summary>
    Public Property PropBag As String = ""
    ''' <summary>
    ''' The library lets the mouse rotate, zoom and move the chart when Enabled is set; this stub
    ''' only keeps these values and reacts to no mouse input for them.
    ''' </summary>
    Public ReadOnly Property Interaction As New Interaction
    Public ReadOnly Property Style As New Style
    Public ReadOnly Property ToolTip As New ChartToolTip
    Public ReadOnly Property Legend As Legend
    Public ReadOnly Property ChartGroups As ChartGroupsCollection
    Public ReadOnly Property ChartArea As Area
    Public ReadOnly Property ChartLabels As ChartLabels

    Public Event ChartChanged As EventHandler
    Public Event PaintPlotArea As PaintEventHandler
    Public Event ShowTooltip As ShowTooltipEventHandler

    Public Sub New()
        Legend = New Legend(Me)
        ChartGroups = New ChartGroupsCollection(Me)
        ChartArea = New Area(Me)
        ChartLabels = New ChartLabels(Me)
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw, True)
    End Sub

    ''' <summary>
    ''' Setting this only triggers a repaint, because OnPaint draws no control border. The library's
    ''' chart draws the chosen border.
    ''' </summary>
    Public Property BorderStyle As BorderStyle
        Get
            Return m_BorderStyle
        End Get
        Set(ByVal value As BorderStyle)
            m_BorderStyle = value
            Invalidate()
        End Set
    End Property

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit
    End Sub

    Friend Sub ModelChanged()
        If Not m_Painting Then Invalidate()
    End Sub

    Friend Sub RaiseChartChanged()
        RaiseEvent ChartChanged(Me, EventArgs.Empty)
    End Sub

    ''' <summary>The plot area in pixels of the control, inside the room for axes and scroll bars.</summary>
    Friend ReadOnly Property PlotRectangle As Rectangle
        Get
            Return New Rectangle(MARGIN_LEFT, MARGIN_TOP, Math.Max(0, Width - MARGIN_LEFT - MARGIN_RIGHT), Math.Max(0, Height - MARGIN_TOP - MARGIN_BOTTOM))
        End Get
    End Property

#Region "Painting"
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        m_Painting = True
        Try
            Dim g As Graphics = e.Graphics
            g.Clear(BackColor)
            Dim l_Plot As Rectangle = PlotRectangle
            If l_Plot.Width <= 0 OrElse l_Plot.Height <= 0 Then Return
            If ChartArea.Style.BackColor.A > 0 Then
                Using l_Brush As New SolidBrush(ChartArea.Style.BackColor)
                    g.FillRectangle(l_Brush, l_Plot)
                End Using
            End If
            PaintAlarmZones(g)
            Dim l_Clip As Region = g.Clip
            g.SetClip(l_Plot)
            For l_Group As Integer = 0 To 1
                Dim l_List As ChartDataSeriesCollection = ChartGroups(l_Group).ChartData.SeriesList
                For i As Integer = 0 To l_List.Count - 1
                    If l_List(i).Display = SeriesDisplayEnum.Show Then PaintSeries(g, ChartGroups(l_Group), l_List(i), i)
                Next
            Next
            g.Clip = l_Clip
            g.DrawRectangle(Pens.Black, l_Plot)
            PaintAxes(g, l_Plot)
            PaintLabels(g)
            If Legend.Visible Then PaintLegend(g, l_Plot)
            RaiseEvent PaintPlotArea(Me, e)
        Finally
            m_Painting = False
        End Try
        MyBase.OnPaint(e)
    End Sub

    Private Function ToPixel(ByVal a_Group As ChartGroup, ByVal a_X As Double, ByVal a_Y As Double) As PointF
        Dim l_X, l_Y As Single
        a_Group.DataCoordToCoord(a_X, a_Y, l_X, l_Y)
        Return New PointF(l_X, l_Y)
    End Function

    Private Function DataRectangle(ByVal a_Group As ChartGroup, ByVal a_X1 As Double, ByVal a_Y1 As Double, ByVal a_X2 As Double, ByVal a_Y2 As Double) As RectangleF
        Dim l_P1 As PointF = ToPixel(a_Group, a_X1, a_Y1)
        Dim l_P2 As PointF = ToPixel(a_Group, a_X2, a_Y2)
        Return RectangleF.FromLTRB(Math.Min(l_P1.X, l_P2.X), Math.Min(l_P1.Y, l_P2.Y), Math.Max(l_P1.X, l_P2.X), Math.Max(l_P1.Y, l_P2.Y))
    End Function

    Private Sub PaintSeries(ByVal g As Graphics, ByVal a_Group As ChartGroup, ByVal a_Series As ChartDataSeries, ByVal a_Index As Integer)
        Select Case a_Group.ChartType
            Case Chart2DTypeEnum.Gantt
                ' One row per series: bars from Y to Y1 at the row of the series.
                Using l_Brush As New SolidBrush(a_Series.FillStyle.Color1)
                    For i As Integer = 0 To Math.Min(a_Series.Y.Length, a_Series.Y1.Length) - 1
                        Dim l_Row As Double = If(i < a_Series.X.Length, a_Series.X(i), a_Index)
                        g.FillRectangle(l_Brush, DataRectangle(a_Group, l_Row - 0.3, a_Series.Y(i), l_Row + 0.3, a_Series.Y1(i)))
                    Next
                End Using
            Case Chart2DTypeEnum.Bar
                Using l_Brush As New SolidBrush(a_Series.FillStyle.Color1)
                    Dim l_Count As Integer = Math.Min(a_Series.X.Length, a_Series.Y.Length)
                    For i As Integer = 0 To l_Count - 1
                        Dim l_Width As Double = If(l_Count > 1, Math.Abs(a_Series.X(Math.Min(i + 1, l_Count - 1)) - a_Series.X(Math.Max(i - 1, 0))) / 4, 0.4)
                        g.FillRectangle(l_Brush, DataRectangle(a_Group, a_Series.X(i) - l_Width, 0, a_Series.X(i) + l_Width, a_Series.Y(i)))
                    Next
                End Using
            Case Else
                Dim l_Points As New List(Of PointF)
                For i As Integer = 0 To Math.Min(a_Series.X.Length, a_Series.Y.Length) - 1
                    l_Points.Add(ToPixel(a_Group, a_Series.X(i), a_Series.Y(i)))
                Next
                If l_Points.Count > 1 Then
                    Using l_Pen As New Pen(a_Series.LineStyle.Color)
                        g.DrawLines(l_Pen, l_Points.ToArray())
                    End Using
                End If
                If a_Series.SymbolStyle.Shape = SymbolShapeEnum.Dot Then
                    Using l_Brush As New SolidBrush(a_Series.SymbolStyle.Color)
                        For Each l_Point As PointF In l_Points
                            g.FillEllipse(l_Brush, l_Point.X - 3, l_Point.Y - 3, 6, 6)
                        Next
                    End Using
                End If
        End Select
    End Sub

    Private Sub PaintAlarmZones(ByVal g As Graphics)
        For Each l_Zone As AlarmZone In ChartArea.PlotArea.AlarmZones.Items
            If Not l_Zone.Visible Then Continue For
            Dim l_Rect As RectangleF = DataRectangle(ChartGroups(0), l_Zone.NearExtent, l_Zone.LowerExtent, l_Zone.FarExtent, l_Zone.UpperExtent)
            l_Rect.Intersect(PlotRectangle)
            If l_Rect.Width <= 0 OrElse l_Rect.Height <= 0 Then Continue For
            If l_Zone.PatternVisible Then
                Using l_Brush As New HatchBrush(l_Zone.PatternStyle, l_Zone.ForeColor, l_Zone.BackColor)
                    g.FillRectangle(l_Brush, l_Rect)
                End Using
            Else
                Using l_Pen As New Pen(l_Zone.ForeColor)
                    g.DrawRectangle(l_Pen, l_Rect.X, l_Rect.Y, l_Rect.Width, l_Rect.Height)
                End Using
            End If
        Next
    End Sub

    Private Sub PaintAxes(ByVal g As Graphics, ByVal a_Plot As Rectangle)
        ' The axis across the bottom is X, or Y when the chart is inverted.
        Dim l_Across As Axis = If(ChartArea.Inverted, ChartArea.AxisY, ChartArea.AxisX)
        Dim l_Upright As Axis = If(ChartArea.Inverted, ChartArea.AxisX, ChartArea.AxisY)
        Dim l_LastRight As Single = Single.MinValue
        For Each l_Anno As KeyValuePair(Of Double, String) In Annotations(l_Across)
            Dim l_X As Single = CSng(a_Plot.Left + l_Across.Fraction(l_Anno.Key) * a_Plot.Width)
            Dim l_Size As SizeF = g.MeasureString(l_Anno.Value, Font)
            If l_X < a_Plot.Left - 1 OrElse l_X > a_Plot.Right + 1 Then Continue For
            If l_Across.NoAnnoOverlap AndAlso l_X - l_Size.Width / 2 < l_LastRight Then Continue For
            g.DrawString(l_Anno.Value, Font, Brushes.Black, l_X - l_Size.Width / 2, a_Plot.Bottom + 2)
            l_LastRight = l_X + l_Size.Width / 2
        Next
        Dim l_LastTop As Single = Single.MaxValue
        For Each l_Anno As KeyValuePair(Of Double, String) In Annotations(l_Upright)
            Dim l_Y As Single = CSng(a_Plot.Bottom - l_Upright.Fraction(l_Anno.Key) * a_Plot.Height)
            Dim l_Size As SizeF = g.MeasureString(l_Anno.Value, Font)
            If l_Y < a_Plot.Top - 1 OrElse l_Y > a_Plot.Bottom + 1 Then Continue For
            If l_Upright.NoAnnoOverlap AndAlso l_Y + l_Size.Height / 2 > l_LastTop Then Continue For
            g.DrawString(l_Anno.Value, Font, Brushes.Black, Math.Max(0, a_Plot.Left - l_Size.Width - 2), l_Y - l_Size.Height / 2)
            l_LastTop = l_Y - l_Size.Height / 2
        Next
        ' Cursors and markers among the value labels.
        For Each l_Axis As Axis In New Axis() {l_Across, l_Upright}
            For Each l_Label As ValueLabel In l_Axis.ValueLabels.Items
                If l_Label.Appearance = ValueLabelAppearanceEnum.Standard Then Continue For
                Dim l_F As Single = CSng(l_Axis.Fraction(l_Label.NumericValue))
                If l_F < 0 OrElse l_F > 1 Then Continue For
                Using l_Pen As New Pen(l_Label.Color), l_Brush As New SolidBrush(l_Label.Color)
                    If l_Axis Is l_Across Then
                        Dim l_X As Single = a_Plot.Left + l_F * a_Plot.Width
                        If l_Label.GridLine Then g.DrawLine(l_Pen, l_X, a_Plot.Top, l_X, a_Plot.Bottom)
                        g.FillPolygon(l_Brush, New PointF() {New PointF(l_X, a_Plot.Bottom), New PointF(l_X - l_Label.MarkerSize, a_Plot.Bottom + l_Label.MarkerSize), New PointF(l_X + l_Label.MarkerSize, a_Plot.Bottom + l_Label.MarkerSize)})
                    Else
                        Dim l_Y As Single = a_Plot.Bottom - l_F * a_Plot.Height
                        If l_Label.GridLine Then g.DrawLine(l_Pen, a_Plot.Left, l_Y, a_Plot.Right, l_Y)
                    End If
                End Using
            Next
        Next
        ' The axis texts and the scroll bars' thumbs.
        g.DrawString(l_Across.Text, Font, Brushes.Black, a_Plot.Left + AlignedOffset(l_Across.Alignment, a_Plot.Width - g.MeasureString(l_Across.Text, Font).Width), a_Plot.Bottom + 16)
        If l_Upright.VerticalText OrElse l_Upright.Rotation = RotationEnum.Rotate270 Then
            ' Turned to read from bottom to top, left of the axis numbers.
            Dim l_State As GraphicsState = g.Save()
            g.TranslateTransform(2, a_Plot.Bottom - AlignedOffset(l_Upright.Alignment, a_Plot.Height - g.MeasureString(l_Upright.Text, Font).Width))
            g.RotateTransform(-90)
            g.DrawString(l_Upright.Text, Font, Brushes.Black, 0, 0)
            g.Restore(l_State)
        Else
            g.DrawString(l_Upright.Text, Font, Brushes.Black, 2, a_Plot.Top)
        End If
        If l_Across.ScrollBar.Visible AndAlso l_Across.ScrollBar.Scale < 1 Then
            Dim l_Start As Single = CSng(a_Plot.Left + l_Across.ScrollBar.Value * (1 - l_Across.ScrollBar.Scale) * a_Plot.Width)
            g.FillRectangle(Brushes.Gray, l_Start, a_Plot.Bottom + 34, CSng(l_Across.ScrollBar.Scale * a_Plot.Width), 6)
        End If
    End Sub

    Private Shared Function AlignedOffset(ByVal a_Alignment As StringAlignment, ByVal a_Room As Single) As Single
        Select Case a_Alignment
            Case StringAlignment.Near : Return 0
            Case StringAlignment.Far : Return Math.Max(0, a_Room)
            Case Else : Return Math.Max(0, a_Room / 2)
        End Select
    End Function

    ''' <summary>The texts an axis shows: its value labels, or five numbers over the visible part.</summary>
    Private Function Annotations(ByVal a_Axis As Axis) As List(Of KeyValuePair(Of Double, String))
        Dim l_Result As New List(Of KeyValuePair(Of Double, String))
        If a_Axis.AnnoMethod = AnnotationMethodEnum.ValueLabels Then
            For Each l_Label As ValueLabel In a_Axis.ValueLabels.Items
                If l_Label.Appearance = ValueLabelAppearanceEnum.Standard Then l_Result.Add(New KeyValuePair(Of Double, String)(l_Label.NumericValue, l_Label.Text))
            Next
        Else
            For i As Integer = 0 To 4
                Dim l_Value As Double = a_Axis.VisibleMin + i * (a_Axis.VisibleMax - a_Axis.VisibleMin) / 4
                l_Result.Add(New KeyValuePair(Of Double, String)(l_Value, l_Value.ToString("0.##")))
            Next
        End If
        Return l_Result
    End Function

    ''' <summary>Where a chart label is drawn: its attach point moved by the compass and offset.</summary>
    Friend Function LabelBounds(ByVal g As Graphics, ByVal a_Label As Label) As RectangleF
        Dim l_Point As PointF
        If a_Label.AttachMethod = AttachMethodEnum.DataCoordinate Then
            l_Point = ToPixel(ChartGroups(a_Label.AttachMethodData.GroupIndex), a_Label.AttachMethodData.X, a_Label.AttachMethodData.Y)
        Else
            l_Point = New PointF(CSng(a_Label.AttachMethodData.X), CSng(a_Label.AttachMethodData.Y))
        End If
        Dim l_Size As SizeF = a_Label.Size
        If l_Size.IsEmpty Then l_Size = If(a_Label.Image IsNot Nothing, CType(a_Label.Image.Size, SizeF), g.MeasureString(a_Label.Text, Font))
        Select Case a_Label.Compass
            Case LabelCompassEnum.North : Return New RectangleF(l_Point.X - l_Size.Width / 2, l_Point.Y - a_Label.Offset - l_Size.Height, l_Size.Width, l_Size.Height)
            Case LabelCompassEnum.South : Return New RectangleF(l_Point.X - l_Size.Width / 2, l_Point.Y + a_Label.Offset, l_Size.Width, l_Size.Height)
            Case LabelCompassEnum.East : Return New RectangleF(l_Point.X + a_Label.Offset, l_Point.Y - l_Size.Height / 2, l_Size.Width, l_Size.Height)
            Case Else : Return New RectangleF(l_Point.X - a_Label.Offset - l_Size.Width, l_Point.Y - l_Size.Height / 2, l_Size.Width, l_Size.Height)
        End Select
    End Function

    Private Sub PaintLabels(ByVal g As Graphics)
        For Each l_Label As Label In ChartLabels.LabelsCollection.Items
            If Not l_Label.Visible Then Continue For
            Dim l_Bounds As RectangleF = LabelBounds(g, l_Label)
            If l_Label.Image IsNot Nothing Then
                g.DrawImage(l_Label.Image, l_Bounds)
            Else
                If l_Label.Style.BackColor.A > 0 Then
                    Using l_Brush As New SolidBrush(l_Label.Style.BackColor)
                        g.FillRectangle(l_Brush, l_Bounds)
                    End Using
                End If
                Using l_Brush As New SolidBrush(l_Label.Style.ForeColor)
                    g.DrawString(l_Label.Text, Font, l_Brush, l_Bounds.Location)
                End Using
            End If
        Next
    End Sub

    Private Sub PaintLegend(ByVal g As Graphics, ByVal a_Plot As Rectangle)
        Dim l_Y As Single = a_Plot.Top + 4
        For Each l_Series As ChartDataSeries In AllSeries()
            If l_Series.Display <> SeriesDisplayEnum.Show OrElse l_Series.Label = "" Then Continue For
            Dim l_Width As Single = g.MeasureString(l_Series.Label, Font).Width
            Using l_Brush As New SolidBrush(l_Series.LineStyle.Color)
                g.FillRectangle(l_Brush, a_Plot.Right - l_Width - 20, l_Y + 4, 10, 6)
            End Using
            g.DrawString(l_Series.Label, Font, Brushes.Black, a_Plot.Right - l_Width - 6, l_Y)
            l_Y += Font.Height
        Next
    End Sub

    Private Function AllSeries() As List(Of ChartDataSeries)
        Dim l_Result As New List(Of ChartDataSeries)
        For l_Group As Integer = 0 To 1
            For i As Integer = 0 To ChartGroups(l_Group).ChartData.SeriesList.Count - 1
                l_Result.Add(ChartGroups(l_Group).ChartData.SeriesList(i))
            Next
        Next
        Return l_Result
    End Function
#End Region

#Region "Tooltips"
    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        If Not ToolTip.Enabled Then Return
        Dim l_Text As String = TooltipTextAt(e.Location)
        If l_Text <> m_ToolTipShown Then
            m_ToolTipShown = l_Text
            m_ToolTipWindow.AutoPopDelay = ToolTip.AutoPopDelay
            If l_Text = "" Then m_ToolTipWindow.Hide(Me) Else m_ToolTipWindow.Show(l_Text, Me, e.X + 12, e.Y + 12, ToolTip.AutoPopDelay)
        End If
    End Sub

    ''' <summary>
    ''' The tooltip at a pixel: that of a chart label under it, else the text that the ShowTooltip
    ''' handler leaves for the nearest point of a shown series within a few pixels.
    ''' </summary>
    Public Function TooltipTextAt(ByVal a_Location As Point) As String
        Using g As Graphics = CreateGraphics()
            For Each l_Label As Label In ChartLabels.LabelsCollection.Items
                If l_Label.Visible AndAlso l_Label.TooltipText <> "" AndAlso LabelBounds(g, l_Label).Contains(a_Location) Then Return l_Label.TooltipText
            Next
        End Using
        Dim l_Best As ChartDataSeries = Nothing
        Dim l_BestIndex As Integer = -1
        Dim l_BestDistance As Double = TOOLTIP_DISTANCE
        For Each l_Series As ChartDataSeries In AllSeries()
            If l_Series.Display <> SeriesDisplayEnum.Show Then Continue For
            For i As Integer = 0 To Math.Min(l_Series.X.Length, l_Series.Y.Length) - 1
                Dim l_Point As PointF = ToPixel(l_Series.Group, l_Series.X(i), l_Series.Y(i))
                ' Bars answer anywhere along their height, lines near their points.
                Dim l_DY As Double = If(l_Series.Group.ChartType = Chart2DTypeEnum.Bar AndAlso a_Location.Y >= l_Point.Y AndAlso a_Location.Y <= PlotRectangle.Bottom, 0, a_Location.Y - l_Point.Y)
                Dim l_Distance As Double = Math.Sqrt((a_Location.X - l_Point.X) ^ 2 + l_DY ^ 2)
                If l_Distance <= l_BestDistance Then
                    l_Best = l_Series
                    l_BestIndex = i
                    l_BestDistance = l_Distance
                End If
            Next
        Next
        If l_Best Is Nothing Then Return ""
        Dim l_Args As New ShowTooltipEventArgs With {.PointIndex = l_BestIndex}
        RaiseEvent ShowTooltip(l_Best, l_Args)
        Return l_Args.TooltipText
    End Function
#End Region

End Class
