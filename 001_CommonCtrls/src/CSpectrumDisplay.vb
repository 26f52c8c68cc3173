' Shows a measured spectrum as a bar chart on a C1Chart, with a magenta threshold line, hatched
' marker zones and triangle markers for the maximum and corrected peaks. DrawSpectrum is the
' central routine. It keeps the given data, clears the chart through ClearChart and
' CreateNewSeries, fills the bars, rescales the axes, then adds the zones and pixel-placed labels.
' The X axis shows either raw indices or distances, using GetDistanceScale and its inverse
' GetIndexByDistance. Property setters, resizing and chart changes all redraw from the kept data,
' and m_DrawSpectrumRunning stops chart changes made during a draw from starting another draw. The
' tooltip handler builds per-bar text from the same kept data.
Imports C1.Win.C1Chart
Public Class CSpectrumDisplay

#Region "Inner class TSpectrumData"
    ''' <summary>
    ''' Holds one measurement for DrawSpectrum: the amplitudes, the index limits of the zones and
    ''' peaks, and the constants that GetDistanceScale uses to turn an index into a distance.
    ''' </summary>
    Public Class TSpectrumData
        Public Property vcoScaleFact As Double
        Public Property actualGain As Integer
        ''' <summary>
        ''' Gives one bar per element, so its length sets how many points DrawSpectrum plots; it
        ''' must be set before drawing.
        ''' </summary>
        Public Property sigField As Integer()
        Public Property spcBlockIndex As Integer
        Public Property spcStartIndex As Integer
        Public Property spcStopIndex As Integer
        Public Property spcPlausMin As Integer
        Public Property spcPlausMax As Integer
        Public Property spcMaxPeakIndex As Integer
        ''' <summary>
        ''' Is a Double, so the corrected peak may fall between two indices; the tooltips show it
        ''' rounded with "#" or "F2".
        ''' </summary>
        Public Property spcCorrPeakIndex As Double
        Public Property spcThreshold As Integer
        Public Property vcoStartFreq As Double
        Public Property vcoStopFreq As Double
        Public Property valDistance As Double
        Public Property CorrOffset As Double
        Public Property CorrFactor As Double
        Public Property PipeDiameter As Double
        Public Property PipeHeight As Double
        Public Property FloatOffset As Double
        Public Property ReferenceOffset As Double
        Public Property UnitText As String = "m"
        ''' <summary>
        ''' Is the speed of light in m/s; GetDistanceScale multiplies the mean VCO frequency by
        ''' 1E+09 before using it next to this value.
        ''' </summary>
        Public Property CelerityOfLight As Double = 299792458
        ''' <summary>
        ''' Is checked against exactly -1 in ScaleXAxis: -1 gives the X range a 10% margin above
        ''' PipeHeight, and any other value extends the range to PipeHeight plus this value.
        ''' </summary>
        Public Property AdditionalDistanceValue As Double = -1
    End Class
#End Region

#Region "Declarations"
    ' Standard-Hintergrundfarbe einstellen (weiß)
    Private DEFAULT_BACKCOLOR As Color = Color.White
    Private CHART_COLOR As Color = Color.Blue
    ''' <summary>
    ''' Sets the number of zero bars ClearChart plots when there is no data, and the first X
    ''' scrollbar Max (127).
    ''' </summary>
    Private Const INITIAL_NO_OF_ITEMS As Integer = 128
    ''' <summary>
    ''' Is the pixel edge of the marker bitmaps and labels, and also the upward shift of the
    ''' corrected-peak marker.
    ''' </summary>
    Private Const PEAK_TRIANGLE_SIZE As Integer = 9
    ''' <summary>
    ''' With LengthInMeters the X values are distances from GetDistanceScale; with SpectrumLines
    ''' they are raw sigField indices.
    ''' </summary>
    Public Enum SpectrumXAxisOptions
        LengthInMeters
        SpectrumLines
    End Enum
    Private m_SpectrumSeries As ChartDataSeries = Nothing
    Private m_ThresholdSeries As ChartDataSeries = Nothing
    Private m_XAxisOption As SpectrumXAxisOptions = SpectrumXAxisOptions.LengthInMeters
    ''' <summary>
    ''' Keeps the last data passed to DrawSpectrum, so that DrawSpectrum(Nothing) can redraw;
    ''' Nothing means there is nothing to draw.
    ''' </summary>
    Private m_SpectrumData As TSpectrumData = Nothing
    Private m_TooltipMaximumPeak As String = "Maximum peak"
    Private m_TooltipCorrectedPeak As String = "Corrected peak"
    Private m_TooltipPlausibleWindow As String = "Plausible window"
    Private m_TooltipGain As String = "Gain"
    Private m_TooltipIndex As String = "Index"
    Private m_TooltipAmplitude As String = "Amplitude"
    Private m_TooltipDistance As String = "Distance"
    Private m_TooltipCorrectedLevelIndex As String = "Corrected level index"
    Private m_TooltipCorrectedDistnace As String = "Corrected Distance"
    Private m_TooltipThreshold As String = "Threshold"
    ' Dieser Member steuert, ob die Ansicht sich aktualisiert,
    ' d. h. Funktion DrawSpectrum wird aufgerufen (oder nicht)
    Private m_DrawSpectrumRunning As Boolean = False
    ''' <summary>
    ''' Is rebuilt on every draw; its pixel X also becomes zoneX, the left limit for showing the
    ''' peak markers.
    ''' </summary>
    Private m_Threshold As C1.Win.C1Chart.Label
    Private m_MaximumPeak As C1.Win.C1Chart.Label
    Private m_CorrectedPeak As C1.Win.C1Chart.Label

#End Region


#Region "Constructor / Destructor / Initialization"
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Must run after InitializeComponent, because that call creates Chart1.
        MyInitialize()
    End Sub
    ''' <summary>
    ''' Sets neutral styling and the scrollbar ranges, then ends with ClearChart so that a new
    ''' control shows 128 empty bars before any data arrives.
    ''' </summary>
    Private Sub MyInitialize()
        ' Hintergrundfarbe einstellen
        Chart1.BackColor = DEFAULT_BACKCOLOR
        Chart1.ChartArea.Style.BackColor = DEFAULT_BACKCOLOR

        ' Den Rand führt man auf ChartPart zurück.
        Me.Chart1.BorderStyle = Windows.Forms.BorderStyle.None
        Chart1.Style.Border.BorderStyle = BorderStyleEnum.None

        Chart1.ChartArea.Style.Border.BorderStyle = BorderStyleEnum.None
        Chart1.ChartArea.Style.Border.Rounding.LeftTop = 0
        Chart1.ChartArea.Style.Border.Rounding.RightTop = 0
        Chart1.ChartArea.Style.Border.Rounding.RightBottom = 0
        Chart1.ChartArea.Style.Border.Rounding.LeftBottom = 0

        Chart1.ChartArea.AxisX.Min = 0
        Chart1.ChartArea.AxisX.ScrollBar.Visible = True
        ' Fits the initial 128 points; ScaleXAxis replaces this once data is drawn.
        Chart1.ChartArea.AxisX.ScrollBar.Max = INITIAL_NO_OF_ITEMS - 1
        Chart1.ChartArea.AxisX.ScrollBar.Alignment = StringAlignment.Near

        Chart1.ToolTip.Enabled = True
        ' Keeps a tooltip open for 20 s, since the spectrum tooltips can run to several lines.
        Chart1.ToolTip.AutoPopDelay = 20000
        
        ' Group 0 holds the spectrum bars; group 1 holds only the threshold line added in
        ' DrawSpectrum.
        Chart1.ChartGroups(0).ChartType = Chart2DTypeEnum.Bar

        ' X-Achse anzeigen
        Chart1.ChartArea.AxisX.Alignment = StringAlignment.Far
        Chart1.ChartArea.AxisY.Text = ""
        Chart1.ChartArea.AxisY.Min = 0
        Chart1.ChartArea.AxisY.ScrollBar.Visible = True
        Chart1.ChartArea.AxisY.ScrollBar.Max = 100
        Chart1.ChartArea.AxisY.ScrollBar.Alignment = StringAlignment.Far

        ' Y2 is hidden, but its scrollbar is kept equal to AxisY in Chart1_ChartChanged, because
        ' C1Chart plots group 1 (the threshold line) against Y2.
        Chart1.ChartArea.AxisY2.Visible = False
        Chart1.ChartArea.AxisY2.Min = 0
        Chart1.ChartArea.AxisY2.ScrollBar.Visible = True
        Chart1.ChartArea.AxisY2.ScrollBar.Max = 100

        ClearChart(False)
    End Sub
#End Region

#Region "Method CrateNewSeries"
    ''' <summary>
    ''' Clears every series of group 0 and adds one new series, stored in m_SpectrumSeries.
    ''' Chart1_ShowTooltip compares the sender with this reference, so the field must always point
    ''' at the live series.
    ''' </summary>
    Public Sub CreateNewSeries()
        ' In chart area #0 add the SpectrumSeries
        Chart1.ChartGroups(0).ChartData.SeriesList.Clear()
        m_SpectrumSeries = Chart1.ChartGroups(0).ChartData.SeriesList.AddNewSeries()
        With m_SpectrumSeries
            .FillStyle.Color1 = CHART_COLOR
            .FillStyle.Color2 = CHART_COLOR
            .LineStyle.Color = CHART_COLOR
            .FillStyle.OutlineColor = CHART_COLOR
        End With
    End Sub
#End Region

#Region "Sub ClearChart"
    ''' <summary>
    ''' Removes the zones, labels, value labels and threshold series, then rebuilds the spectrum
    ''' series with 128 zero points. Passing True also drops the kept data, so a later
    ''' DrawSpectrum(Nothing) only clears the chart.
    ''' </summary>
    Public Sub ClearChart(Optional ByVal a_ResetAllCpectrumData As Boolean = False)
        If a_ResetAllCpectrumData Then m_SpectrumData = Nothing
        ' Clear the series
        Chart1.ChartArea.PlotArea.AlarmZones.Clear()
        Chart1.ChartLabels.LabelsCollection.Clear()
        Chart1.ChartArea.AxisX.ValueLabels.Clear()
        Chart1.ChartArea.AxisY.ValueLabels.Clear()
        ' The threshold series in group 1 is added again by DrawSpectrum after each clear.
        Chart1.ChartGroups(1).ChartData.SeriesList.Clear()

        ' CreateNewSeries
        CreateNewSeries()

        ' Add empty data to the spectrum series (X = 0..127, Y = 0)
        For idx As Integer = 0 To INITIAL_NO_OF_ITEMS - 1
            m_SpectrumSeries.X.Add(idx)
            m_SpectrumSeries.Y.Add(0)
        Next
    End Sub
#End Region

#Region "ScaleXAxis, GetMaxY"
    ''' <summary>
    ''' Sets the X scrollbar Max, which is also the right end of the threshold line and of the last
    ''' zone. Example with PipeHeight 10 in distance mode: the -1 sentinel gives 11, and an
    ''' AdditionalDistanceValue of 2 gives 12. In index mode the same distance is first turned into
    ''' an index. This needs m_SpectrumData to be set.
    ''' </summary>
    Private Sub ScaleXAxis()
        If m_SpectrumData.AdditionalDistanceValue = -1 Then
            If m_XAxisOption = SpectrumXAxisOptions.SpectrumLines Then
                Dim maxIndex As Double = GetIndexByDistance(m_SpectrumData, m_SpectrumData.PipeHeight)
                Chart1.ChartArea.AxisX.ScrollBar.Max = maxIndex + maxIndex * 0.1
            Else
                Chart1.ChartArea.AxisX.ScrollBar.Max = m_SpectrumData.PipeHeight + m_SpectrumData.PipeHeight * 0.1
            End If
        Else
            If m_XAxisOption = SpectrumXAxisOptions.SpectrumLines Then
                Dim maxIndex As Double = GetIndexByDistance(m_SpectrumData, m_SpectrumData.PipeHeight + m_SpectrumData.AdditionalDistanceValue)
                Chart1.ChartArea.AxisX.ScrollBar.Max = maxIndex
            Else
                Chart1.ChartArea.AxisX.ScrollBar.Max = m_SpectrumData.PipeHeight + m_SpectrumData.AdditionalDistanceValue
            End If
        End If
    End Sub
    ''' <summary>
    ''' Starts from 0, so an empty series or one with only negative values yields 0.
    ''' </summary>
    Private Function GetMaxY() As Double
        Dim ys As Double = 0
        For idx As Integer = 0 To m_SpectrumSeries.Y.Length - 1
            If m_SpectrumSeries.Y(idx) > ys Then ys = CDbl(m_SpectrumSeries.Y(idx))
        Next
        Return ys
    End Function
    ''' <summary>
    ''' Adds 5% headroom above the highest bar: for a maximum of 200 both Max values become 210. If
    ''' the threshold is 300, only AxisY is raised to 315 so that the threshold stays visible.
    ''' </summary>
    Private Sub ScaleYAxis()
        Dim ys As Double = GetMaxY()
        Chart1.ChartArea.AxisY.ScrollBar.Max = ys + ys * 0.05
        Chart1.ChartArea.AxisY2.ScrollBar.Max = ys + ys * 0.05
        If Chart1.ChartArea.AxisY.ScrollBar.Max < m_SpectrumData.spcThreshold Then
            Chart1.ChartArea.AxisY.ScrollBar.Max = m_SpectrumData.spcThreshold + m_SpectrumData.spcThreshold * 0.05
        End If
    End Sub
#End Region

#Region "Sub DrawSpectrum"
    ''' <summary>
    ''' Draws the actual spectrum data.
    ''' SpectrumData will be retained, and Actual = Requested
    ''' </summary>
    ''' <param name="a_SpectrumData">Pass a_SpectrumData =Nothing for redrawing with the actual data (e.g. after the diagram's size has changed etc.)</param>
    Public Sub DrawSpectrum(ByVal a_SpectrumData As TSpectrumData)
        ' These four zones are created again on each call, because ClearChart has removed the
        ' earlier ones.
        Dim AlarmZoneBlock, AlarmZonePlausMin, AlarmZonePlausMax, AlarmZoneGainChange As AlarmZone
        ' Holds the pixel X of the threshold marker. Peak markers left of it are hidden; if that
        ' marker is not placed, zoneX stays 0 and nothing is hidden.
        Dim zoneX As Single

        ' Mark that we are on the way to draw the spectrum. The concerned action must not be executed while drawing.
        m_DrawSpectrumRunning = True

        ' 1st check if a_SpectrumData = Nothing
        If ((a_SpectrumData Is Nothing) And (m_SpectrumData Is Nothing)) Then
            'If no data is present, exit sub
            ClearChart()
            ' Nothing is given and nothing is kept, so only the empty 128-bar chart remains.
            Exit Sub
        ElseIf ((a_SpectrumData Is Nothing) And (Not (m_SpectrumData Is Nothing))) Then
            'Redraw with the data already present
        Else
            ' Stores a reference to the caller's object, so later changes to it show up on the
            ' next redraw.
            m_SpectrumData = a_SpectrumData
        End If

        ' Reset Chart & Create new Series
        ClearChart()
        ' ClearChart has just filled a series with 128 zeros; creating it again discards them, so
        ' the series holds only the sigField values.
        CreateNewSeries()

        ' Add data to the spectrum series
        For i As Integer = 0 To m_SpectrumData.sigField.Length - 1
            If (m_XAxisOption = SpectrumXAxisOptions.SpectrumLines) Then
                m_SpectrumSeries.X.Add(i)
            Else
                ' In distance mode each bar's X is the distance of its index, so the bars are
                ' spaced by GetDistanceScale rather than by 1.
                m_SpectrumSeries.X.Add(GetDistanceScale(m_SpectrumData, i))
            End If
            m_SpectrumSeries.Y.Add(m_SpectrumData.sigField(i))
        Next

        ' A scale of 1 means the Y axis is not zoomed, so both axes may be rescaled freely.
        ' Otherwise X follows the axis mode and data, and Y is touched only when data would
        ' exceed the current Max.
        If Chart1.ChartArea.AxisY.ScrollBar.Scale = 1 Then
            'No zoom is applied --> ScaleXAxis() and ScaleYAxis() are called in order to apply a new scale
            ScaleXAxis()
            ' Runs after ScaleXAxis and after the series is filled, because GetMaxY reads the new
            ' bar values.
            ScaleYAxis()
        Else
            'A manual scale is applied
            ScaleXAxis()
            'If the actual max-value of the series-data is greater than the visible values, the y-axis is scaled by the ScaleYAxis()-Function and then scaled back to the actual scale
            If GetMaxY() > Chart1.ChartArea.AxisY.ScrollBar.Max Then
                ' Example: Max 200, Scale 0.5 and Value 0.4 give a visible range of 100 and 40
                ' hidden below it. If ScaleYAxis then sets Max to 420, Scale becomes 100/420 ≈
                ' 0.238 and Value becomes 40/320 = 0.125. The view still shows 40 to 140, now with
                ' the taller data reachable by scrolling.
                Dim visibleRange As Double = Chart1.ChartArea.AxisY.ScrollBar.Max * Chart1.ChartArea.AxisY.ScrollBar.Scale 'Visible Range of the y-Axis
                Dim invisibleRange As Double = (Chart1.ChartArea.AxisY.ScrollBar.Max - visibleRange) * Chart1.ChartArea.AxisY.ScrollBar.Value 'Invisible Range at the start of the y-Axis

                ScaleYAxis()

                'The recalculated visible and invisible ranges are calculated and the scale and value of the chart is adapted to it.
                Dim scale As Double = visibleRange / Chart1.ChartArea.AxisY.ScrollBar.Max
                Dim value As Double = invisibleRange / (Chart1.ChartArea.AxisY.ScrollBar.Max - visibleRange)
                Chart1.ChartArea.AxisY.ScrollBar.Scale = scale
                Chart1.ChartArea.AxisY.ScrollBar.Value = value
            End If
        End If

        ' Create the threshold line (a horizontal line)
        m_ThresholdSeries = Chart1.ChartGroups(1).ChartData.SeriesList.AddNewSeries()
        With m_ThresholdSeries
            .SymbolStyle.Shape = SymbolShapeEnum.None
            .LineStyle.Color = Color.Magenta
            ' Create dummy data
            .X.Add(0)
            .Y.Add(m_SpectrumData.spcThreshold)
            .X.Add(Chart1.ChartArea.AxisX.ScrollBar.Max)
            .Y.Add(m_SpectrumData.spcThreshold)
        End With
        ' Forces the chart to lay out with the new data and ranges before DataCoordToCoord turns
        ' data values into pixels for the labels below.
        Chart1.Update()

        '------------------------------------------------------------------------------------------------------------
        ' AreaFromGain	
        '------------------------------------------------------------------------------------------------------------
        AlarmZoneGainChange = Chart1.ChartArea.PlotArea.AlarmZones.AddNewZone()
        With AlarmZoneGainChange
            .BackColor = Color.Transparent
            .ForeColor = Color.Blue
            .Shape = AlarmZoneShapeEnum.Rectangle

            .LowerExtent = 0
            .UpperExtent = Chart1.ChartArea.AxisY.Max

            If (m_XAxisOption = SpectrumXAxisOptions.SpectrumLines) Then
                .NearExtent = m_SpectrumData.spcStartIndex
                .FarExtent = m_SpectrumData.spcStopIndex
            Else
                .NearExtent = GetDistanceScale(m_SpectrumData, m_SpectrumData.spcStartIndex)
                .FarExtent = GetDistanceScale(m_SpectrumData, m_SpectrumData.spcStopIndex)
            End If

            .Visible = True
        End With

        '------------------------------------------------------------------------------------------------------------
        ' AreaBlock (from 0 to spcBlockIndex)	
        '------------------------------------------------------------------------------------------------------------
        AlarmZoneBlock = Chart1.ChartArea.PlotArea.AlarmZones.AddNewZone()
        With AlarmZoneBlock
            .BackColor = Color.Transparent
            .ForeColor = Color.LightGray
            .PatternStyle = Drawing.Drawing2D.HatchStyle.BackwardDiagonal
            .PatternVisible = True
            .Shape = AlarmZoneShapeEnum.Rectangle

            .LowerExtent = 0
            .UpperExtent = Chart1.ChartArea.AxisY.Max

            .NearExtent = 0
            If (m_XAxisOption = SpectrumXAxisOptions.SpectrumLines) Then
                .FarExtent = m_SpectrumData.spcBlockIndex
            Else
                .FarExtent = GetDistanceScale(m_SpectrumData, m_SpectrumData.spcBlockIndex)
            End If

            .Visible = True
        End With

        '------------------------------------------------------------------------------------------------------------
        ' Area Plausmin to PlausMax
        '------------------------------------------------------------------------------------------------------------
        AlarmZonePlausMin = Chart1.ChartArea.PlotArea.AlarmZones.AddNewZone()
        With AlarmZonePlausMin
            .BackColor = Color.Transparent
            .ForeColor = Color.Orange
            .PatternStyle = Drawing.Drawing2D.HatchStyle.Percent20
            .PatternVisible = True
            .Shape = AlarmZoneShapeEnum.Rectangle

            .LowerExtent = 0
            .UpperExtent = Chart1.ChartArea.AxisY.Max

            If (m_XAxisOption = SpectrumXAxisOptions.SpectrumLines) Then
                .NearExtent = m_SpectrumData.spcPlausMin
                .FarExtent = m_SpectrumData.spcPlausMax
            Else
                .NearExtent = GetDistanceScale(m_SpectrumData, m_SpectrumData.spcPlausMin)
                .FarExtent = GetDistanceScale(m_SpectrumData, m_SpectrumData.spcPlausMax)
            End If

            .Visible = True
        End With

        '------------------------------------------------------------------------------------------------------------
        ' Area StopIndex to the end of the X-axis	
        '------------------------------------------------------------------------------------------------------------
        AlarmZonePlausMax = Chart1.ChartArea.PlotArea.AlarmZones.AddNewZone()
        With AlarmZonePlausMax
            .BackColor = Color.Transparent
            .ForeColor = Color.LightGray
            .PatternStyle = Drawing.Drawing2D.HatchStyle.BackwardDiagonal
            .PatternVisible = True
            .Shape = AlarmZoneShapeEnum.Rectangle

            .LowerExtent = 0
            .UpperExtent = Chart1.ChartArea.AxisY.Max

            If (m_XAxisOption = SpectrumXAxisOptions.SpectrumLines) Then
                .NearExtent = m_SpectrumData.spcStopIndex
            Else
                .NearExtent = GetDistanceScale(m_SpectrumData, m_SpectrumData.spcStopIndex)
            End If
            ' Is already in X-axis units, so it needs no conversion in either mode.
            .FarExtent = Chart1.ChartArea.AxisX.ScrollBar.Max

            .Visible = True
        End With

        ' At the end place the purple threshold-value Box
        Dim xs, ys As Single
        ' The X argument works out to Value*Max*(1-Scale), the left edge of the visible X window.
        ' For example, Max 100, Scale 0.5 and Value 1 give 50, so the marker stays at the left
        ' edge at threshold height. The label is added only when the conversion returns True.
        If Chart1.ChartGroups(1).DataCoordToCoord(Chart1.ChartArea.AxisX.ScrollBar.Value * Chart1.ChartArea.AxisX.ScrollBar.Max - Chart1.ChartArea.AxisX.ScrollBar.Value * Chart1.ChartArea.AxisX.ScrollBar.Max / (1 / Chart1.ChartArea.AxisX.ScrollBar.Scale), _
                                    m_SpectrumData.spcThreshold, _
                                    xs, ys) = True Then
            zoneX = xs
            m_Threshold = Chart1.ChartLabels.LabelsCollection.AddNewLabel()
            With m_Threshold
                .Size = New Size(PEAK_TRIANGLE_SIZE, PEAK_TRIANGLE_SIZE)
                ' Uses an east-pointing triangle with Compass West, so the marker sits left of the
                ' point and points along the line.
                .Image = GetTriangleEast(m_ThresholdSeries.LineStyle.Color, PEAK_TRIANGLE_SIZE)
                .Style.ForeColor = Color.Transparent
                .AttachMethod = AttachMethodEnum.Coordinate
                .Visible = True
                .AttachMethodData.GroupIndex = 1 ' is the most robust. The index does not work here.
                .AttachMethodData.X = xs
                .AttachMethodData.Y = ys
                .Connected = False
                .Offset = 0
                .Compass = LabelCompassEnum.West
                .TooltipText = m_TooltipThreshold & " = " & m_SpectrumData.spcThreshold.ToString
            End With
        End If

        ' Draw the maximum peak
        Dim myDataIndex As Double
        ' Converts the peak into the same X units as the bars, so the pixel conversion matches the
        ' plotted data.
        If (m_XAxisOption = SpectrumXAxisOptions.SpectrumLines) Then
            myDataIndex = m_SpectrumData.spcMaxPeakIndex
        Else
            myDataIndex = GetDistanceScale(m_SpectrumData, m_SpectrumData.spcMaxPeakIndex)
        End If
        ' Uses AxisY.Max as the Y value, so the marker sits on the top edge of the plot and points
        ' down toward the peak.
        If Chart1.ChartGroups(0).DataCoordToCoord(myDataIndex, _
                                    Chart1.ChartArea.AxisY.Max, _
                                    xs, ys) = True Then
            m_MaximumPeak = Chart1.ChartLabels.LabelsCollection.AddNewLabel()
            With m_MaximumPeak
                .Size = New Size(PEAK_TRIANGLE_SIZE, PEAK_TRIANGLE_SIZE)
                .Image = GetTriangleSouth(Color.Blue, PEAK_TRIANGLE_SIZE)
                .Style.ForeColor = Color.Transparent
                .AttachMethod = AttachMethodEnum.Coordinate
                .Visible = True
                .AttachMethodData.GroupIndex = 0 ' is the most robust. The index does not work here.
                .AttachMethodData.X = xs
                .AttachMethodData.Y = ys
                .Connected = False
                .Offset = 0
                .Compass = LabelCompassEnum.North
                If m_XAxisOption = SpectrumXAxisOptions.LengthInMeters Then
                    .TooltipText = m_TooltipMaximumPeak & " = " & GetDistanceScale(m_SpectrumData, m_SpectrumData.spcMaxPeakIndex).ToString("#.###") & m_SpectrumData.UnitText
                Else
                    .TooltipText = m_TooltipMaximumPeak & " = " & m_SpectrumData.spcMaxPeakIndex.ToString("#")
                End If

                ' Hides the marker when it lies left of the threshold marker.
                If (xs < zoneX) Then
                    .Visible = False
                Else
                    .Visible = True
                End If
            End With
        End If

        ' Draw the corrected peak
        If m_XAxisOption = SpectrumXAxisOptions.SpectrumLines Then
            myDataIndex = m_SpectrumData.spcCorrPeakIndex
        Else
            myDataIndex = GetDistanceScale(m_SpectrumData, m_SpectrumData.spcCorrPeakIndex)
        End If
        If Chart1.ChartGroups(0).DataCoordToCoord(myDataIndex, _
                                    Chart1.ChartArea.AxisY.Max, _
                                    xs, ys) = True Then
            m_CorrectedPeak = Chart1.ChartLabels.LabelsCollection.AddNewLabel()
            With m_CorrectedPeak
                .Size = New Size(PEAK_TRIANGLE_SIZE, PEAK_TRIANGLE_SIZE)
                .Image = GetTriangleSouth(Color.Orange, PEAK_TRIANGLE_SIZE)
                .Style.ForeColor = Color.Transparent
                .AttachMethod = AttachMethodEnum.Coordinate
                .Visible = True
                .AttachMethodData.GroupIndex = 0 ' is the most robust. The index does not work here.
                .AttachMethodData.X = xs
                ' Lifts the marker by one triangle height, so it sits above the maximum-peak
                ' marker when both peaks fall at the same index.
                .AttachMethodData.Y = ys - PEAK_TRIANGLE_SIZE
                .Connected = False
                .Offset = 0
                .Compass = LabelCompassEnum.North
                .TooltipText = m_TooltipCorrectedPeak
                If m_XAxisOption = SpectrumXAxisOptions.LengthInMeters Then
                    .TooltipText = m_TooltipCorrectedPeak & " = " & GetDistanceScale(m_SpectrumData, m_SpectrumData.spcCorrPeakIndex).ToString("#.###") & m_SpectrumData.UnitText
                Else
                    .TooltipText = m_TooltipCorrectedPeak & " = " & m_SpectrumData.spcCorrPeakIndex.ToString("#")
                End If
                If (xs < zoneX) Then
                    .Visible = False
                Else
                    .Visible = True
                End If
            End With
        End If

        ' Draw finished, so set the mark that we are no longer in drawing.
        m_DrawSpectrumRunning = False
    End Sub
    ''' <summary>
    ''' Draws a downward triangle: the full top edge with its tip at the bottom centre. a_size/2 is
    ''' a Double that becomes an Integer coordinate, so for 9 the value 4.5 rounds to 4. The caller
    ''' gets the bitmap undisposed.
    ''' </summary>
    Private Function GetTriangleSouth(ByVal a_color As Color, ByVal a_size As Integer) As Image
        Dim myTriangleBMP As Bitmap = New Bitmap(a_size, a_size)
        Dim grGraphics As Graphics = Graphics.FromImage(myTriangleBMP)
        Dim SolidBrush As New SolidBrush(a_color)
        Dim pts() As Point = {New Point(0, 0), _
                            New Point(a_size - 1, 0), _
                            New Point(a_size / 2, a_size - 1)}
        grGraphics.FillPolygon(SolidBrush, pts)
        grGraphics.Dispose()
        SolidBrush.Dispose()
        Return myTriangleBMP
    End Function
    ''' <summary>
    ''' Draws the same triangle pointing right: its tip is at the middle of the right edge and its
    ''' base runs down the left edge.
    ''' </summary>
    Private Function GetTriangleEast(ByVal a_color As Color, ByVal a_size As Integer) As Image
        Dim myTriangleBMP As Bitmap = New Bitmap(a_size, a_size)
        Dim grGraphics As Graphics = Graphics.FromImage(myTriangleBMP)
        Dim SolidBrush As New SolidBrush(a_color)
        Dim pts() As Point = {New Point(0, 0), _
                            New Point(a_size - 1, a_size / 2), _
                            New Point(0, a_size - 1)}
        grGraphics.FillPolygon(SolidBrush, pts)
        grGraphics.Dispose()
        SolidBrush.Dispose()
        Return myTriangleBMP
    End Function

    ''' <summary>
    ''' Computes (vcoScaleFact*idx − CorrOffset)*CorrFactor*√(1−(c/(1.7*PipeDiameter*fc*1E9))²) +
    ''' FloatOffset + ReferenceOffset, where fc is the mean VCO frequency. Example: factor 0.1, idx
    ''' 50, CorrOffset 1, CorrFactor 1, diameter 0.1, fc 10 and zero offsets give 4*0.9843 ≈ 3.937.
    ''' When the ratio is 1 or more, or the diameter is 0, the square root gives NaN.
    ''' </summary>
    Private Function GetDistanceScale(ByVal a_SpectrumData As TSpectrumData, ByVal a_Idx As Double) As Double
        Dim Dist As Double
        Dim tmp As Double
        Dim VCOCenterFreq As Double
        With a_SpectrumData
            VCOCenterFreq = (.vcoStartFreq + .vcoStopFreq) / 2
            Dist = (.vcoScaleFact * a_Idx - .CorrOffset) * .CorrFactor
            tmp = (.CelerityOfLight / (1.7 * .PipeDiameter * VCOCenterFreq * 1E+09))
            tmp = tmp * tmp
            tmp = Math.Sqrt(1 - tmp)
            Dist = Dist * tmp
            Dist = Dist + .FloatOffset + .ReferenceOffset
        End With
        Return Dist
    End Function
    ''' <summary>
    ''' Undoes GetDistanceScale step by step in reverse: remove the offsets, divide by the
    ''' square-root factor and CorrFactor, add CorrOffset, then divide by vcoScaleFact. In the
    ''' example 3.937 maps back to 50. A zero CorrFactor or vcoScaleFact gives Infinity or NaN
    ''' instead of raising an error.
    ''' </summary>
    Private Function GetIndexByDistance(ByVal a_SpectrumData As TSpectrumData, ByVal a_DistanceValue As Double) As Double
        Dim Dist As Double
        Dim VCOCenterFreq As Double
        Dist = a_DistanceValue
        With a_SpectrumData
            VCOCenterFreq = (.vcoStartFreq + .vcoStopFreq) / 2
            Dist = Dist - .FloatOffset - .ReferenceOffset
            Dist = Dist / Math.Sqrt(1 - (.CelerityOfLight / (1.7 * .PipeDiameter * VCOCenterFreq * 1.0E+09)) * (.CelerityOfLight / (1.7 * .PipeDiameter * VCOCenterFreq * 1.0E+9)))
            Dist = ((Dist / .CorrFactor) + .CorrOffset) / .vcoScaleFact
        End With
        Return Dist
    End Function

    ''' <summary>
    ''' Undoes all zooming and scrolling. Scale 1 makes the next DrawSpectrum rescale both axes from
    ''' the data.
    ''' </summary>
    Public Sub ResetScale()
        Chart1.ChartArea.AxisX.ScrollBar.Value = 0
        Chart1.ChartArea.AxisX.ScrollBar.Scale = 1
        Chart1.ChartArea.AxisY.ScrollBar.Value = 0
        Chart1.ChartArea.AxisY.ScrollBar.Scale = 1

        Chart1.ChartArea.AxisY2.ScrollBar.Value = 0
        Chart1.ChartArea.AxisY2.ScrollBar.Scale = 1
    End Sub
#End Region

#Region "XAxisOption Property"
    Public Property XAxisOption() As SpectrumXAxisOptions
        Get
            Return m_XAxisOption
        End Get
        Set(ByVal Value As SpectrumXAxisOptions)
            m_XAxisOption = Value
            ' Redraws at once, because the bar X values, zones and markers all depend on the axis
            ' mode.
            DrawSpectrum(Nothing)
        End Set
    End Property

    ''' <summary>
    ''' Only the axis caption changes, so no redraw is needed.
    ''' </summary>
    Public Property XAxisText() As String
        Get
            Return Chart1.ChartArea.AxisX.Text
        End Get
        Set(ByVal Value As String)
            Chart1.ChartArea.AxisX.Text = Value
        End Set
    End Property
#End Region

#Region "Tooltip-Properties"

    ''' <summary>
    ''' Each tooltip setter redraws from the kept data, so the label tooltips built during
    ''' DrawSpectrum pick up the new text.
    ''' </summary>
    Public Property TooltipMaximumPeak() As String
        Get
            Return m_TooltipMaximumPeak
        End Get
        Set(ByVal Value As String)
            m_TooltipMaximumPeak = Value
            DrawSpectrum(Nothing)
        End Set
    End Property
    Public Property TooltipCorrectedPeak() As String
        Get
            Return m_TooltipCorrectedPeak
        End Get
        Set(ByVal Value As String)
            m_TooltipCorrectedPeak = Value
            DrawSpectrum(Nothing)
        End Set
    End Property
    Public Property TooltipPlausibleWindow() As String
        Get
            Return m_TooltipPlausibleWindow
        End Get
        Set(ByVal Value As String)
            m_TooltipPlausibleWindow = Value
            DrawSpectrum(Nothing)
        End Set
    End Property
    Public Property TooltipGain() As String
        Get
            Return m_TooltipGain
        End Get
        Set(ByVal Value As String)
            m_TooltipGain = Value
            DrawSpectrum(Nothing)
        End Set
    End Property
    Public Property TooltipIndex() As String
        Get
            Return m_TooltipIndex
        End Get
        Set(ByVal Value As String)
            m_TooltipIndex = Value
            DrawSpectrum(Nothing)
        End Set
    End Property
    Public Property TooltipAmplitude() As String
        Get
            Return m_TooltipAmplitude
        End Get
        Set(ByVal Value As String)
            m_TooltipAmplitude = Value
            DrawSpectrum(Nothing)
        End Set
    End Property
    Public Property TooltipDistance() As String
        Get
            Return m_TooltipDistance
        End Get
        Set(ByVal Value As String)
            m_TooltipDistance = Value
            DrawSpectrum(Nothing)
        End Set
    End Property
    Public Property TooltipCorrectedLevelIndex() As String
        Get
            Return m_TooltipCorrectedLevelIndex
        End Get
        Set(ByVal Value As String)
            m_TooltipCorrectedLevelIndex = Value
            DrawSpectrum(Nothing)
        End Set
    End Property
    Public Property TooltipCorrectedDistance() As String
        Get
            Return m_TooltipCorrectedDistnace
        End Get
        Set(ByVal Value As String)
            m_TooltipCorrectedDistnace = Value
            DrawSpectrum(Nothing)
        End Set
    End Property
    Public Property TooltipThreshold() As String
        Get
            Return m_TooltipThreshold
        End Get
        Set(ByVal Value As String)
            m_TooltipThreshold = Value
            DrawSpectrum(Nothing)
        End Set
    End Property
#End Region

#Region "Event-Handler Methods"
    ''' <summary>
    ''' Wird ausgelöst, wenn die Größe des UserControls geändert wird.
    ''' Setzt die Einstellungen neu.
    ''' </summary>
    Private Sub CSpectrumDisplay_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Labels are placed in pixels computed at draw time, so a resize needs a full redraw to
        ' move them.
        DrawSpectrum(Nothing)
    End Sub

    ''' <summary>
    ''' Wird ausgelöst, wenn Chart1 geändert wird
    ''' Aktualisiert die Y2-Skalierung und refreshed das Spektrum
    ''' </summary>
    Private Sub Chart1_ChartChanged(sender As Object, e As EventArgs) Handles Chart1.ChartChanged
        'Set the Y2-Axis to the same measurements as the Y1-Axis and then draw the spectrum
        Chart1.ChartArea.AxisY2.ScrollBar.Value = Chart1.ChartArea.AxisY.ScrollBar.Value
        ' Copying the Y zoom and scroll position to Y2 keeps the threshold line of group 1 in step
        ' with the bars after the user zooms.
        Chart1.ChartArea.AxisY2.ScrollBar.Scale = Chart1.ChartArea.AxisY.ScrollBar.Scale

        ' DrawSpectrum itself changes the chart; without this check each of those changes would
        ' start a nested redraw.
        If Not m_DrawSpectrumRunning Then
            DrawSpectrum(Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Wird ausgelöst, wenn der Mauszeiger in das Diagramm geht und der Tooltip angezeigt werden muss
    ''' Ändert den Tooltip-Text
    ''' </summary>
    Private Sub Chart1_ShowTooltip(ByVal sender As Object, ByVal e As C1.Win.C1Chart.ShowTooltipEventArgs) Handles Chart1.ShowTooltip
        ' Only bars of the spectrum series get the custom text; the threshold line and labels keep
        ' their own tooltips.
        If (sender Is m_SpectrumSeries) Then

            Dim pntInx As Integer
            pntInx = e.PointIndex

            Dim pntValue As Integer
            pntValue = m_SpectrumSeries.Y(pntInx)

            Dim distance As Double
            ' Is computed in both axis modes, but is shown only for bars inside the start–stop
            ' window.
            distance = GetDistanceScale(m_SpectrumData, pntInx)


            Dim alarmZonePlausWindowString As String = _
                String.Concat("----------", TooltipPlausibleWindow, "----------", Environment.NewLine)

            Dim unzonedString As String = _
                String.Concat(TooltipGain, " = ", m_SpectrumData.actualGain.ToString(), Environment.NewLine, _
                              TooltipIndex, " = ", pntInx.ToString(), Environment.NewLine, _
                              TooltipAmplitude, " = ", pntValue.ToString(), Environment.NewLine)

            Dim unzonedDistanceString As String = _
                String.Concat(TooltipDistance, " = ", distance.ToString("F3", System.Globalization.CultureInfo.InvariantCulture()), " ", m_SpectrumData.UnitText, Environment.NewLine)


            Dim alarmZonePlausWindowUndString As String = ""

            ' Runs from 0 to Length inclusive, giving Length+1 dashes. With "Plausible window" and
            ' a two-character newline the header has 38 characters, so the underline has 39
            ' dashes.
            For i As Integer = 0 To alarmZonePlausWindowString.Length
                alarmZonePlausWindowUndString += "-"
            Next
            alarmZonePlausWindowUndString += Environment.NewLine

            Dim alarmZonePlausWindowDistanceString As String = _
                String.Concat(TooltipCorrectedLevelIndex, " = ", m_SpectrumData.spcCorrPeakIndex.ToString("F2", System.Globalization.CultureInfo.InvariantCulture()), Environment.NewLine, _
                                      TooltipCorrectedDistance, " = ", m_SpectrumData.valDistance.ToString("F3", System.Globalization.CultureInfo.InvariantCulture()), " ", m_SpectrumData.UnitText)


            ' Add tooltip text: the plausible window parts are shown only inside the plausible window
            e.TooltipText = ""
            ' Both limits are exclusive. With spcPlausMin 20 and spcPlausMax 40, only indices 21
            ' to 39 get the plausible-window header and details.
            If ((pntInx > m_SpectrumData.spcPlausMin) And (pntInx < m_SpectrumData.spcPlausMax)) Then
                e.TooltipText += alarmZonePlausWindowString
            End If

            e.TooltipText += unzonedString

            If ((pntInx > m_SpectrumData.spcStartIndex) And (pntInx < m_SpectrumData.spcStopIndex)) Then
                e.TooltipText += unzonedDistanceString
            End If

            If ((pntInx > m_SpectrumData.spcPlausMin) And (pntInx < m_SpectrumData.spcPlausMax)) Then
                e.TooltipText += alarmZonePlausWindowUndString
                e.TooltipText += alarmZonePlausWindowDistanceString
            End If

            ' Cuts the final newline, so the tooltip does not end with an empty line whichever
            ' section came last.
            If e.TooltipText.EndsWith(Environment.NewLine) Then e.TooltipText = e.TooltipText.Remove(e.TooltipText.LastIndexOf(Environment.NewLine))

        End If
    End Sub
#End Region
End Class
