''' <summary>
''' Every AddValues call adds one index shared by all series: it is the X value, the Y array index
''' and the key of the x-axis label that holds the timestamp. Series i belongs to m_Trends(i).
''' </summary>
Public Class CTrendCurve

#Region "Declarations"

    ' background color of the control
    Private DEFAULT_BACKCOLOR As Color = System.Drawing.Color.White

    ' default minumum value of y axis
    Private Const Y_AXIS_MIN_DEFAULT As Double = 0.0

    ' default maximum value of y axis
    Private Const Y_AXIS_MAX_DEFAULT As Double = 18.0

    ' default value for no of visible trend values
    Private Const NO_OF_VISIBLE_VALUES_DEFAULT As Integer = 20

    ' field to indicate unit within text
    Private Const UNIT_REPLACE_STRING As String = "UNIT"

    ''' <summary>
    ''' Describes the trend state, like its name and the color of the curve.
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure TrendInfo
        Dim Name As String
        Dim Color As Color
        Dim Unit As String
    End Structure

#Region "member variables"

    ''' <summary>
    ''' Informations for the trends to be displayed.
    ''' </summary>
    ''' <remarks></remarks>
    Private m_Trends() As TrendInfo = New TrendInfo() {}

    ''' <summary>
    ''' C1Charts internal Series that have the trend values.
    ''' </summary>
    ''' <remarks></remarks>
    Private m_ChartSeries() As C1.Win.C1Chart.ChartDataSeries = New C1.Win.C1Chart.ChartDataSeries() {}

    ''' <summary>
    ''' maximum number of trend values
    ''' </summary>
    ''' <remarks></remarks>
    Private m_MaxTrendValueNo As Integer = -1

    ''' <summary>
    ''' cursor (as yet there is only one cursor in a trend)
    ''' </summary>
    ''' <remarks></remarks>
    Private m_Cursor As C1.Win.C1Chart.ValueLabel = Nothing

    ''' <summary>
    ''' number of values visible on screen
    ''' </summary>
    ''' <remarks></remarks>
    Private m_NoOfValuesVisible As Integer = NO_OF_VISIBLE_VALUES_DEFAULT

    ''' <summary>
    ''' text of value label
    ''' </summary>
    ''' <remarks></remarks>
    Private m_ValueLabels() As String = New String() {}

    ''' <summary>
    ''' timestamp label of tooltip
    ''' </summary>
    ''' <remarks></remarks>
    Private m_ToolTipTimestampLabel As String = "Timestamp"

    ''' <summary>
    ''' value label of tooltip
    ''' </summary>
    ''' <remarks></remarks>
    Private m_ToolTipValueLabel As String = "Value"

    ''' <summary>
    ''' unit text of y axis
    ''' </summary>
    ''' <remarks></remarks>
    Private m_UnitText As String = "m"

    ''' <summary>
    ''' y axis text
    ''' </summary>
    ''' <remarks></remarks>
    Private m_YAxisText As String = "Values in [UNIT]"

    ''' <summary>
    ''' Indicates whether or not a dot should be shown for each trend value.
    ''' </summary>
    ''' <remarks></remarks>
    Private m_ShowDots As Boolean = False

#End Region

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Initializes a new instance of the CTrendCurve class.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent() Aufruf hinzu.
        MyInitialize()
    End Sub

    ''' <summary>
    ''' Initializes a new instance of the CTrendCurve class.
    ''' </summary>
    ''' <param name="a_Trends">Defines the trends (Infos of each trend that are 
    ''' available and could possibly be shown.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal a_Trends() As TrendInfo)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent() Aufruf hinzu.
        m_Trends = a_Trends
        ' InitializeChart reads m_Trends, so it has to be assigned first; a_Trends must not be
        ' Nothing.
        MyInitialize()

    End Sub

    ''' <summary>
    ''' Initializes the chart.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub MyInitialize()
        InitializeChart()

        ' Store the trend names as value labels.
        For i As Integer = 0 To m_Trends.Length - 1
            ' Grows the array one slot per trend, ending with the same length as m_Trends.
            ReDim Preserve m_ValueLabels(i)
            m_ValueLabels(i) = m_Trends(i).Name
        Next i

    End Sub

    ''' <summary>
    ''' Needed to initalize (or reinitialize) the chart with trends, visible area 
    ''' and ranges.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitializeChart()
        'Clear chart
        Chart1.ChartGroups(0).ChartData.SeriesList.Clear()
        ' This also removes the cursor label, which is why m_Cursor is dropped as well, so
        ' SetPositionCursor creates a new one.
        Chart1.ChartArea.AxisX.ValueLabels.Clear()
        ' -1 means no real value yet, so Count is 0.
        m_MaxTrendValueNo = -1
        m_Cursor = Nothing

        ' Scale 1 shows the whole range; SetScale narrows it only once Count exceeds
        ' NoOfVisibleValues.
        Chart1.ChartArea.AxisX.ScrollBar.Scale = 1
        Chart1.ChartArea.AxisX.ScrollBar.Step = 1

        ' Set scales to base values
        Chart1.BackColor = DEFAULT_BACKCOLOR
        Chart1.ChartArea.Style.BackColor = DEFAULT_BACKCOLOR
        Chart1.BorderStyle = Windows.Forms.BorderStyle.None
        Chart1.Style.Border.BorderStyle = C1.Win.C1Chart.BorderStyleEnum.Solid
        Chart1.ChartArea.Style.Border.BorderStyle = C1.Win.C1Chart.BorderStyleEnum.Solid
        Chart1.ChartArea.Style.Border.Rounding.LeftTop = 0
        Chart1.ChartArea.Style.Border.Rounding.RightTop = 0
        Chart1.ChartArea.Style.Border.Rounding.RightBottom = 0
        Chart1.ChartArea.Style.Border.Rounding.LeftBottom = 0

        ' Initialize the tooltip
        Chart1.ToolTip.Enabled = True
        ' Milliseconds: a tooltip stays up for 20 seconds.
        Chart1.ToolTip.AutoPopDelay = 20000

        'Set the x-axis to show the current times. 
        'The ValueLabel property on the X-Axis will be set new with each new value (AddValue()).
        Chart1.ChartArea.AxisX.Text = ""
        Chart1.ChartArea.AxisX.AnnoMethod = C1.Win.C1Chart.AnnotationMethodEnum.ValueLabels
        ' Count is 0 here, so this placeholder label sits at index 0; the first AddValues replaces
        ' its text instead of adding a label.
        Chart1.ChartArea.AxisX.ValueLabels.Add(Count, Date.Now.ToString("HH:mm:ss"))
        Chart1.ChartArea.AxisX.NoAnnoOverlap = True 'only annotations which do not overlap are displayed
        Chart1.ChartArea.AxisX.ScrollBar.Visible = True
        Chart1.ChartArea.AxisX.ScrollBar.Alignment = StringAlignment.Near
        Chart1.ChartArea.AxisX.ScrollBar.Buttons = C1.Win.C1Chart.AxisScrollBarButtonFlags.AllowRight
        Chart1.ChartArea.AxisX.TickMinor = C1.Win.C1Chart.TickMarksEnum.None

        'Set the y-axis to show the units. This must be done before the axis size is calculated.
        Chart1.ChartArea.AxisY.VerticalText = True
        Chart1.ChartArea.AxisY.Alignment = StringAlignment.Far
        ' Clear shows the configured text again, with the unit.
        YAxisText = m_YAxisText

        'Set the scale of the y-axis based on a fixed minimum and calculable maximum.
        Chart1.ChartArea.AxisY.Min = Y_AXIS_MIN_DEFAULT
        ' Clear also discards limits set by AutoScale, YMin or YMax.
        Chart1.ChartArea.AxisY.Max = Y_AXIS_MAX_DEFAULT

        'Generate new series
        ReDim m_ChartSeries(m_Trends.Length - 1)

        For i As Integer = 0 To m_Trends.Length - 1
            ' Add series to chartseries
            m_ChartSeries(i) = Chart1.ChartGroups(0).ChartData.SeriesList.AddNewSeries()
            ' Label is Name [Unit], e.g. Level [m]. The tooltip finds a series by this text.
            m_ChartSeries(i).Label = m_Trends(i).Name + " [" + m_Trends(i).Unit + "]"
            m_ChartSeries(i).LineStyle.Color = m_Trends(i).Color
            ' setting dot show 
            If m_ShowDots Then
                ' Follows the current ShowDot setting, so it survives Clear.
                m_ChartSeries(i).SymbolStyle.Shape = C1.Win.C1Chart.SymbolShapeEnum.Dot
            Else
                m_ChartSeries(i).SymbolStyle.Shape = C1.Win.C1Chart.SymbolShapeEnum.None
            End If
            m_ChartSeries(i).SymbolStyle.Color = m_Trends(i).Color
            m_ChartSeries(i).X.Add(Count)
            ' Placeholder point at index 0 that the first AddValues overwrites. Until then
            ' AutoScale leaves the axis as it is.
            m_ChartSeries(i).Y.Add(-1000000)
        Next i

        'Set the legend to not show.
        Chart1.Legend.Visible = False

    End Sub

    ''' <summary>
    ''' Adds values to the trends curves.
    ''' </summary>
    ''' <param name="a_TimeStamp">timestamp of the given values</param>
    ''' <param name="a_Values">values of the trends</param>
    ''' <remarks></remarks>
    Public Sub AddValues(ByVal a_TimeStamp As Date, ByVal a_Values() As Double)

        ' First value or following value ?
        ' If first value just replace the dummy value
        If m_MaxTrendValueNo = -1 Then
            ' First call: index 0 is updated in place, so the placeholder point and label are not
            ' kept next to the real data.
            m_MaxTrendValueNo += 1
            Chart1.ChartArea.AxisX.ValueLabels(m_MaxTrendValueNo).Text = a_TimeStamp.ToString("HH:mm:ss")
            ' Values map to series by position. More values than trends throws
            ' IndexOutOfRangeException, and series without a value keep the placeholder.
            For i As Integer = 0 To a_Values.Length - 1
                m_ChartSeries(i).Y(m_MaxTrendValueNo) = a_Values(i)
            Next i

        Else
            ' Add new values to trend series
            m_MaxTrendValueNo += 1
            ' After the increment the index equals Count - 1. Label key and X value both use it,
            ' so they stay equal to the Y array position.
            Chart1.ChartArea.AxisX.ValueLabels.Add(m_MaxTrendValueNo, a_TimeStamp.ToString("HH:mm:ss"))
            ' A series without a value in this call gets no point at this index, so its Y array
            ' falls behind the shared index.
            For j As Integer = 0 To a_Values.Length - 1
                m_ChartSeries(j).X.Add(m_MaxTrendValueNo)
                m_ChartSeries(j).Y.Add(a_Values(j))
            Next j

        End If

        ' Adjust scroll scale and step if no of values exceeds count (no of visible values)
        SetScale()

    End Sub

    ''' <summary>
    ''' Moves the scroll bar to the last value.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetScrollbarToLastValue()
        ' On the Step scale used by SetPositionCursor, 1 equals Step times (Count -
        ' NoOfVisibleValues - 1), the start of the window that ends at the last value.
        Chart1.ChartArea.AxisX.ScrollBar.Value = 1
    End Sub

    ''' <summary>
    ''' Updates scale and step size of scroll bar (if no of visible values is below 
    ''' number of values).
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetScale()
        ' -1 or below shows all values; 0 or more sets a window once the Count - 1 index steps
        ' exceed it. Until then the window shows all values.
        If m_NoOfValuesVisible > -1 Then
            If Count > m_NoOfValuesVisible + 1 Then
                ' Count 41 and 20 visible: Scale = 20 / 40 = 0.5 and Step = 1 / 20 = 0.05.
                Chart1.ChartArea.AxisX.ScrollBar.Scale = (1 / (Count - 1)) * m_NoOfValuesVisible
                Chart1.ChartArea.AxisX.ScrollBar.Step = (1 / (Count - m_NoOfValuesVisible - 1))
            Else
                Chart1.ChartArea.AxisX.ScrollBar.Scale = 1
                Chart1.ChartArea.AxisX.ScrollBar.Step = 1
            End If
        Else
            Chart1.ChartArea.AxisX.ScrollBar.Scale = 1
            Chart1.ChartArea.AxisX.ScrollBar.Step = 1
        End If

        Chart1.ChartArea.AxisX.ScrollBar.Min = 0
        ' Scroll range tracks the indexes 0 to Count - 1.
        Chart1.ChartArea.AxisX.ScrollBar.Max = Count - 1
    End Sub

#End Region

#Region "Position Cursor methods"

    ''' <summary>
    ''' Initializes the position cursor.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitializeCursor()
        ' The cursor lives in the x-axis value labels, so Clear removes it together with the
        ' timestamps.
        m_Cursor = Chart1.ChartArea.AxisX.ValueLabels.AddNewLabel()
        m_Cursor.Appearance = C1.Win.C1Chart.ValueLabelAppearanceEnum.Cursor
        m_Cursor.Color = Color.Black
        m_Cursor.GridLine = True
        m_Cursor.MarkerSize = 6

    End Sub

    ''' <summary>
    ''' Sets the position cursor to the given position in the trend curve.
    ''' </summary>
    ''' <param name="a_Position">position index of the needed value</param>
    ''' <remarks></remarks>
    Public Sub SetPositionCursor(ByVal a_Position As Integer)
        If m_Cursor Is Nothing Then
            InitializeCursor()
        End If
        m_Cursor.NumericValue = a_Position
        If m_NoOfValuesVisible > -1 Then
            ' N / 2 is a Double: with 20 visible, positions 0 to 9 keep the bar at 0; position 30
            ' gives Step x 20, which is 1.0 when Step is 0.05.
            If a_Position < m_NoOfValuesVisible / 2 Then
                ' In first half of trendcurve so no slider necessary
                Chart1.ChartArea.AxisX.ScrollBar.Value = 0
            Else
                ' Set slider so that cursor is always in the middle
                Chart1.ChartArea.AxisX.ScrollBar.Value = Chart1.ChartArea.AxisX.ScrollBar.Step * a_Position - Chart1.ChartArea.AxisX.ScrollBar.Step * (m_NoOfValuesVisible / 2)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Resets the position cursor.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ResetPositionCursor()
        If Not m_Cursor Is Nothing Then
            ' Searched by reference because timestamps added later change the cursor's position in
            ' the list. Exit For follows RemoveAt since the indexes shift.
            For i As Integer = 0 To Chart1.ChartArea.AxisX.ValueLabels.Count - 1
                If Chart1.ChartArea.AxisX.ValueLabels(i) Is m_Cursor Then
                    Chart1.ChartArea.AxisX.ValueLabels.RemoveAt(i)
                    m_Cursor = Nothing
                    Exit For
                End If
            Next i
        End If
    End Sub

#End Region

#Region "Public interface"

    ''' <summary>
    ''' Sets new labels for the trendname. Valid if change language or load new trendsetting.
    ''' </summary>
    ''' <param name="a_Names">array with the new Labels</param>
    ''' <remarks></remarks>
    Public Sub SetTrendNames(ByVal a_Names() As String)
        ' Names map to series by position. Units come from m_Trends, not UnitText. m_Trends takes
        ' the new names, so a later UnitText set or Clear keeps them.
        If a_Names.Length <> m_ChartSeries.Length Then
            Throw New ArgumentException("Invalid number of texts passed to SetTrendNames.")
        End If

        For i As Integer = 0 To a_Names.Length - 1
            m_Trends(i).Name = a_Names(i)
            m_ChartSeries(i).Label = a_Names(i) + " [" + m_Trends(i).Unit + "]"
        Next i
    End Sub

    ''' <summary>
    ''' Clears the chart.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Clear()
        ' Re-initialize chart
        InitializeChart()
    End Sub

    ''' <summary>
    ''' Scales the y-axis.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AutoScale()
        ' Both limits start at 0, so the range always includes 0. Values 2 to 15 give Min 0 and
        ' Max 16.5; values -3 to 5 give Min -3 and Max 5.5; all values at or below 0 give Max 0.
        Dim MaxY As Double = 0.0
        Dim MinY As Double = 0.0
        ' Before the first AddValues the series hold only the placeholder point.
        If Count = 0 Then Exit Sub

        ' Loop through all series
        For Each series As C1.Win.C1Chart.ChartDataSeries In m_ChartSeries
            ' Loop thorugh all values in series
            For i As Integer = 0 To series.Y.Length - 1
                ' ElseIf is enough: a value above MaxY (at least 0) cannot also be below MinY (at
                ' most 0).
                If series.Y(i) > MaxY Then
                    MaxY = series.Y(i)
                ElseIf series.Y(i) < MinY Then
                    MinY = series.Y(i)
                End If
            Next i
        Next series

        'Set the scale of the y-axis based on the maximum and minimum y-values.
        Chart1.ChartArea.AxisY.Min = MinY
        Chart1.ChartArea.AxisY.Max = MaxY + (MaxY * 0.1)

    End Sub

    ''' <summary>
    ''' Returns number of values shown in curve.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Count() As Integer
        Get
            ' 0 before the first AddValues, although each series already holds the placeholder
            ' point.
            Return m_MaxTrendValueNo + 1
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the minimum Y-Value.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property YMin() As Double
        Get
            Return Chart1.ChartArea.AxisY.Min
        End Get
        Set(ByVal a_Value As Double)
            Chart1.ChartArea.AxisY.Min = a_Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the maximum Y-Value.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property YMax() As Double
        Get
            Return Chart1.ChartArea.AxisY.Max
        End Get
        Set(ByVal a_Value As Double)
            Chart1.ChartArea.AxisY.Max = a_Value
        End Set
    End Property

    ''' <summary>
    ''' Reads and modifies number of trend values that are visible in trendcurve
    ''' (simulates zooming).
    ''' </summary>
    ''' <value>Number of visible trend values.</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property NoOfVisibleValues() As Integer
        Get
            Return m_NoOfValuesVisible
        End Get
        Set(ByVal a_NumberOfValues As Integer)
            m_NoOfValuesVisible = a_NumberOfValues
            ' Reapplies the scroll window at once; see SetScale.
            SetScale()
        End Set
    End Property

    ''' <summary>
    ''' Reads and modifiesif dots with each trend value are to be drawn.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ShowDot() As Boolean
        Get
            Return m_ShowDots
        End Get
        Set(ByVal a_ShowDot As Boolean)
            m_ShowDots = a_ShowDot
            If a_ShowDot Then
                For i As Integer = 0 To m_Trends.Length - 1
                    m_ChartSeries(i).SymbolStyle.Shape = C1.Win.C1Chart.SymbolShapeEnum.Dot
                Next i
            Else
                For i As Integer = 0 To m_Trends.Length - 1
                    m_ChartSeries(i).SymbolStyle.Shape = C1.Win.C1Chart.SymbolShapeEnum.None
                Next i
            End If

        End Set
    End Property

    ''' <summary>
    ''' Reads and modifies if the legend of the trendcurve should be visible.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LegendVisible() As Boolean
        Get
            Return Chart1.Legend.Visible
        End Get
        Set(ByVal a_lgvisible As Boolean)
            Chart1.Legend.Visible = a_lgvisible
        End Set
    End Property

    ''' <summary>
    ''' Reads and modifies the y-axis text.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property YAxisText() As String
        Get
            Return m_YAxisText
        End Get
        Set(ByVal a_YAxisText As String)
            m_YAxisText = a_YAxisText
            ' IIf evaluates both branches. Empty UnitText removes [UNIT] with its brackets;
            ' otherwise only UNIT is replaced, so Values in [UNIT] with m becomes Values in [m]. A
            ' later UnitText change does not update this text.
            Chart1.ChartArea.AxisY.Text = IIf(String.IsNullOrEmpty(UnitText), m_YAxisText.Replace("[UNIT]", ""), m_YAxisText.Replace(UNIT_REPLACE_STRING, UnitText))
        End Set
    End Property

    ''' <summary>
    ''' Reads and modifies y-axis text alignment.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property YAxisTextAlignment() As StringAlignment
        Get
            Return Chart1.ChartArea.AxisY.Alignment
        End Get
        Set(ByVal a_Alignment As StringAlignment)
            Chart1.ChartArea.AxisY.Alignment = a_Alignment
        End Set
    End Property

    ''' <summary>
    ''' Reads and modifies orientation of y-axis text. If set to be horizontal text is
    ''' drawn from bottom to top.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property YAxisTextHorizontal() As Boolean
        Get
            ' Any rotation other than Rotate270 reads as horizontal.
            If Chart1.ChartArea.AxisY.Rotation = C1.Win.C1Chart.RotationEnum.Rotate270 Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal a_Horizontal As Boolean)
            If a_Horizontal Then
                Chart1.ChartArea.AxisY.Rotation = C1.Win.C1Chart.RotationEnum.Rotate0
            Else
                Chart1.ChartArea.AxisY.Rotation = C1.Win.C1Chart.RotationEnum.Rotate270
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads and modifies the timestamp text in tool tip.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ToolTipTimestampLabel() As String
        Get
            Return m_ToolTipTimestampLabel
        End Get
        Set(ByVal a_label As String)
            m_ToolTipTimestampLabel = a_label
        End Set
    End Property

    ''' <summary>
    ''' Reads and modifies label text of tool tip.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ToolTipValueLabel() As String
        Get
            Return m_ToolTipValueLabel
        End Get
        Set(ByVal a_label As String)
            m_ToolTipValueLabel = a_label
        End Set
    End Property


    ''' <summary>
    ''' Reads and modifies unit text. For value = m2 UnitText is set to m^2.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property UnitText() As String
        Get
            Return m_UnitText
        End Get
        Set(ByVal a_unittext As String)
            m_UnitText = a_unittext
            ' Replaces every per-trend unit with this one, keeping the names from m_Trends. The
            ' y-axis text is not touched.
            For i As Integer = 0 To m_Trends.Length - 1
                ' rename all series
                m_ChartSeries(i).Label = m_Trends(i).Name + " [" + UnitText + "]"
            Next i
        End Set
    End Property

    ''' <summary>
    ''' Reads and modifies visibility of a single trendcurve (so far not used to 
    ''' preserve layout to configured selection of trends).
    ''' To make this work SubplotMode of the like-name C1Chart property has to be set 
    ''' to SharedAxis.
    ''' </summary>
    ''' <param name="a_Idx"></param>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SingleTrendVisible(ByVal a_Idx As Integer) As Boolean
        Get
            ' Only Hide reads as invisible; a_Idx must be a valid series index.
            If m_ChartSeries(a_Idx).Display = C1.Win.C1Chart.SeriesDisplayEnum.Hide Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal a_visible As Boolean)
            If a_visible Then
                m_ChartSeries(a_Idx).Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
            Else
                m_ChartSeries(a_Idx).Display = C1.Win.C1Chart.SeriesDisplayEnum.Hide
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads the chart control of the CTrend control.
    ''' </summary>
    ''' <value>Reference to the C1 chart control of the CTrend control.</value>
    ''' <returns>Reference to the C1Chart control of the CTrend control.</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Chart() As C1.Win.C1Chart.C1Chart
        Get
            ' Chart properties set in InitializeChart are reset by Clear, even if changed through
            ' this reference.
            Return Chart1
        End Get
    End Property

#End Region


    Private Sub Chart1_ShowTooltip(ByVal sender As Object, ByVal e As C1.Win.C1Chart.ShowTooltipEventArgs) Handles Chart1.ShowTooltip
        If TypeOf sender Is C1.Win.C1Chart.ChartDataSeries Then
            Dim series As C1.Win.C1Chart.ChartDataSeries = DirectCast(sender, C1.Win.C1Chart.ChartDataSeries)

            'Get the location of the mouse cursor
            Dim pos As Point = MousePosition
            ' MousePosition is in screen coordinates; the conversion below works on coordinates
            ' relative to the chart.
            pos = Chart1.PointToClient(pos)

            'Convert the location of the mouse cursor to the data coordinates.
            Dim xValue As Double
            Dim yValue As Double
            If series.Group.CoordToDataCoord(pos.X, pos.Y, xValue, yValue) Then

                ' Implicit Double to Integer conversion rounds to the nearest index, halves to
                ' even: 3.6 gives 4, 2.5 gives 2.
                Dim index As Integer = xValue

                For i As Integer = 0 To m_ChartSeries.Length - 1
                    ' Matched by label text; if two series share a label, the last match in
                    ' m_ChartSeries sets the text.
                    If m_ChartSeries(i).Label = series.Label Then
                        e.TooltipText = series.Label + Chr(13) + Chr(10) _
                            + ToolTipTimestampLabel + ": " + Chr(9) _
                            + Chart1.ChartArea.AxisX.ValueLabels(CDbl(index)).Text + Chr(13) + Chr(10) _
                        + ToolTipValueLabel + ": " + Chr(9) + Chr(9) _
                        + (CDbl(m_ChartSeries(i).Y(index))).ToString("0.000") _
                        + " " + UnitText
                    End If
                Next

            Else
                'Tooltips are always shown. So need to reset text if mouse is outside of chart.
                e.TooltipText = ""
            End If


        End If

    End Sub



End Class
