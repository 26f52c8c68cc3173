' Draws a Gantt-style timeline of diagnostic states, with one row per diagnosis entry coloured by
' its severity and one time slot per AddValues call, where each True value draws a bar one slot
' wide. InitializeChart builds the rows from the stored entries, and Clear reruns it. After each
' change, SetOccurenceValues first appends a "[n]" run count to each row's axis label, and
' UpdateLabels then copies those texts into floating chart labels, so these two calls must stay in
' that order. m_Count sets both the time-axis maximum and the scroll scale computed by SetScale.
' An optional cursor marks one slot and scrolls to centre it, and the paint and change events keep
' the row scrollbar and the labels in step.
Imports C1.Win.C1Chart

Public Class CErrorTrend

#Region "New/Initialise"
    ''' <summary>
    ''' Each entry in a_DiagInfos becomes one series, in the same order, for the lifetime of the
    ''' control. The colours must be set before MyInitialize because InitializeChart reads them, and
    ''' InitializeComponent must run first because it creates Chart1.
    ''' </summary>
    Sub New(ByVal a_DiagInfos() As TDiagnosisInformation)

        ' Moeten altijd in CODE gezet worden.
        DEFAULT_BACKCOLOR = Drawing.Color.White
        COLOR_ERROR = Drawing.Color.Red
        COLOR_WARNING = Drawing.Color.Yellow
        COLOR_INFORMATION = Drawing.Color.LightGray

        InitializeComponent()

        MyInitialize(a_DiagInfos)
    End Sub

    ''' <summary>
    ''' These fields are filled by the constructor rather than by initializers, and they are read by
    ''' InitializeChart.
    ''' </summary>
    Private DEFAULT_BACKCOLOR As Drawing.Color
    Private COLOR_ERROR As Drawing.Color
    Private COLOR_WARNING As Drawing.Color
    Private COLOR_INFORMATION As Drawing.Color

    Private Sub MyInitialize(ByVal a_DiagInfos() As TDiagnosisInformation)
        ' Kept so that Clear can rebuild the same rows.
        m_DiagnosisInfo = a_DiagInfos
        InitializeChart()
    End Sub

    Private Sub InitializeChart()

        ' Set all properties.
        m_Count = 0

        Chart1.ChartGroups(0).ChartData.SeriesList.Clear()
        ' An empty array lets the loop below grow the array one slot at a time with ReDim
        ' Preserve.
        ReDim m_SeriesList(-1)

        ' Cursor opnieuw initialiseren
        Chart1.ChartArea.AxisY.ValueLabels.Clear()
        ' The old cursor label has just been removed by clearing the Y value labels, so the
        ' reference is dropped and SetPositionCursor will create a new one.
        m_Cursor = Nothing

        ' Backgrounds
        Chart1.BackColor = DEFAULT_BACKCOLOR
        Chart1.ChartArea.Style.BackColor = DEFAULT_BACKCOLOR
        Chart1.BorderStyle = BorderStyle.None
        Chart1.Style.Border.BorderStyle = BorderStyleEnum.None
        Chart1.ChartArea.Style.Border.BorderStyle = BorderStyleEnum.None
        Chart1.ChartArea.Style.Border.Rounding.LeftTop = 0
        Chart1.ChartArea.Style.Border.Rounding.RightTop = 0
        Chart1.ChartArea.Style.Border.Rounding.RightBottom = 0
        Chart1.ChartArea.Style.Border.Rounding.LeftBottom = 0

        ' Type
        Chart1.ChartGroups(0).ChartType = Chart2DTypeEnum.Gantt
        ' Inverted turns the time axis (Y) horizontal and the series axis (X) vertical, so each
        ' diagnosis becomes a row.
        Chart1.ChartArea.Inverted = True

        ' As X
        Chart1.ChartArea.AxisX.Text = ""
        Chart1.ChartArea.AxisX.ScrollBar.Visible = True
        Chart1.ChartArea.AxisX.Reversed = True
        Chart1.ChartArea.AxisX.TickMinor = TickMarksEnum.None
        Chart1.ChartArea.AxisX.AnnoMethod = AnnotationMethodEnum.ValueLabels

        ' As Y
        Chart1.ChartArea.AxisY.Text = ""
        Chart1.ChartArea.AxisY.TickMinor = TickMarksEnum.None
        Chart1.ChartArea.AxisY.AnnoMethod = AnnotationMethodEnum.ValueLabels
        ' Count is 0 here after the reset, so this placeholder sits at slot 0, and the first
        ' AddValues call overwrites its text instead of adding a second label.
        Chart1.ChartArea.AxisY.ValueLabels.Add(Count, DateTime.Now.ToString("HH:mm:ss")) ' Add current time as first value
        Chart1.ChartArea.AxisY.NoAnnoOverlap = True
        Chart1.ChartArea.AxisY.Min = 0
        Chart1.ChartArea.AxisY.Max = 1
        Chart1.ChartArea.AxisY.ScrollBar.Visible = True
        Chart1.ChartArea.AxisY.ScrollBar.Alignment = Drawing.StringAlignment.Near
        Chart1.ChartArea.AxisY.ScrollBar.Buttons = AxisScrollBarButtonFlags.ScrollButtons

        ' Add necessary series.
        Dim l_NewSeries As ChartDataSeries
        Dim l_Cnt As Integer

        For l_Cnt = 0 To m_DiagnosisInfo.Length - 1
            l_NewSeries = New ChartDataSeries

            ' Store the series in m_SeriesList
            ReDim Preserve m_SeriesList(m_SeriesList.Length)
            m_SeriesList(m_SeriesList.Length - 1) = l_NewSeries

            ' Each diagnosis text is used as the series label here and as the row's axis label
            ' further down.
            l_NewSeries.Label = m_DiagnosisInfo(l_Cnt).Text

            ' Set New series properties
            Select Case m_DiagnosisInfo(l_Cnt).ErrorType
                Case TErrorType.etError
                    l_NewSeries.FillStyle.Color1 = COLOR_ERROR
                    l_NewSeries.FillStyle.OutlineColor = COLOR_ERROR
                Case TErrorType.etWarning
                    l_NewSeries.FillStyle.Color1 = COLOR_WARNING
                    l_NewSeries.FillStyle.OutlineColor = COLOR_WARNING
                Case TErrorType.etInformation
                    l_NewSeries.FillStyle.Color1 = COLOR_INFORMATION
                    l_NewSeries.FillStyle.OutlineColor = COLOR_INFORMATION
            End Select


            Chart1.ChartGroups(0).ChartData.SeriesList.Add(l_NewSeries)

            ' The X value labels are not cleared on reinitialisation, so labels at existing
            ' indices are reused and overwritten, and only missing indices are added.
            If l_Cnt < Chart1.ChartArea.AxisX.ValueLabels.Count Then
                Chart1.ChartArea.AxisX.ValueLabels(l_Cnt).Text = m_DiagnosisInfo(l_Cnt).Text
            Else
                Chart1.ChartArea.AxisX.ValueLabels.Add(l_Cnt, m_DiagnosisInfo(l_Cnt).Text)
            End If

        Next

        SetOccurenceValues()

        ' For alignment of latest value with its time stamps.
        UpdateLabels()

    End Sub

    ''' <summary>
    ''' Rebuilds one chart label per series at the start of its row, taking the text from the X axis
    ''' value label, so any occurrence count must already be in that text.
    ''' </summary>
    Private Sub UpdateLabels()

        ' Eerste omleiding van de infinite lock ('Quick-fix').
        ' Die meteen gebeurde bij labels toevoegen of verwijderen, dat genereerd een event, dat roept weer de updatelabels enz. 
        ' (geen Recursive call verboden?), maar dit helpt weer, want anders gooide die een exception 
        ' (iets met enumeration of collection modified ed) bij aanroepen echter wel (oms killtijd?).
        If m_UpdateLabelsRunning Then
            Exit Sub
        Else
            m_UpdateLabelsRunning = True
        End If

        ' Because axis value labels behave strange(r), we are going to work with Chart1.ChartLabels.LabelsCollection
        Chart1.ChartLabels.LabelsCollection.Clear()

        Dim l_Label As C1.Win.C1Chart.Label

        If m_SeriesList.Length > 0 Then
            For l_Cnt As Integer = 0 To m_SeriesList.Length - 1

                l_Label = Chart1.ChartLabels.LabelsCollection.AddNewLabel()
                With l_Label
                    ' Attach Labels
                    .AttachMethod = AttachMethodEnum.DataCoordinate
                    With .AttachMethodData
                        .GroupIndex = 0
                        .X = l_Cnt
                        ' Pinning the label to the axis minimum in data coordinates keeps it
                        ' aligned with the row's X position.
                        .Y = Chart1.ChartArea.AxisY.Min
                    End With

                    ' Set Alignment
                    .Compass = LabelCompassEnum.West
                    .Offset = 8 ' Set Offset
                    .Text = Chart1.ChartArea.AxisX.ValueLabels(l_Cnt).Text
                    .Style.HorizontalAlignment = AlignHorzEnum.Near
                    .Style.BackColor = Drawing.Color.White

                    .Visible = True
                End With
            Next
        End If

        m_UpdateLabelsRunning = False

    End Sub

    ''' <summary>
    ''' a_Texts(i) replaces the text of row i, so a_Texts must not be longer than the number of
    ''' existing X value labels. Afterwards the run counts are reapplied and the floating labels are
    ''' rebuilt.
    ''' </summary>
    Public Sub SetLabelTexts(ByVal a_Texts() As String)
        Dim l_Cnt As Integer

        For l_Cnt = 0 To a_Texts.Length - 1
            Chart1.ChartArea.AxisX.ValueLabels(l_Cnt).Text = a_Texts(l_Cnt)
        Next

        SetOccurenceValues()

        ' Update of labels is necessary. Otherwise when they become visible, there is no relation with the 
        ' proper locations. 
        UpdateLabels()

    End Sub

    ''' <summary>
    ''' Cutting the text at the first "[" keeps the space that was added before it. For example,
    ''' "Pump" becomes "Pump [0]" at start-up, and with two runs it becomes "Pump [2]". A diagnosis
    ''' text that itself contains "[" is also cut at that point.
    ''' </summary>
    Private Sub SetOccurenceValues()

        Dim l_Cnt As Integer

        Dim l_Text As String

        For l_Cnt = 0 To m_SeriesList.Length - 1
            If Chart1.ChartArea.AxisX.ValueLabels(l_Cnt).Text.IndexOf("[") > -1 Then
                l_Text = Chart1.ChartArea.AxisX.ValueLabels(l_Cnt).Text.Remove(Chart1.ChartArea.AxisX.ValueLabels(l_Cnt).Text.IndexOf("["))
                l_Text = l_Text + "[" + GetOccurences(m_SeriesList(l_Cnt)).ToString + "]"
                Chart1.ChartArea.AxisX.ValueLabels(l_Cnt).Text = l_Text
            Else
                Chart1.ChartArea.AxisX.ValueLabels(l_Cnt).Text = Chart1.ChartArea.AxisX.ValueLabels(l_Cnt).Text + " [" + GetOccurences(m_SeriesList(l_Cnt)).ToString + "]"
            End If
        Next
    End Sub

#End Region

#Region "Declarations"
    Public Structure TDiagnosisInformation
        Dim Text As String
        Dim ErrorType As TErrorType
    End Structure

    Public Enum TErrorType As Integer
        etError = 0
        etWarning = 1
        etInformation = 2
    End Enum

    ''' <summary>
    ''' Besides the default window size, this value is also used in Chart1_PaintPlotArea as the
    ''' pixel height per row.
    ''' </summary>
    Const NO_OF_VISIBLE_VALUES_DEFAULT As Integer = 20

    Private m_DiagnosisInfo() As TDiagnosisInformation

    ''' <summary>
    ''' This array follows the chart's series list and the X value labels index for index.
    ''' </summary>
    Private m_SeriesList() As ChartDataSeries = New ChartDataSeries(-1) {}

    ''' <summary>
    ''' Number of time slots added so far; slot i spans i to i+1 on the Y axis.
    ''' </summary>
    Private m_Count As Integer

    Private m_Cursor As ValueLabel = Nothing
    Private m_NoOfValuesVisible As Integer = NO_OF_VISIBLE_VALUES_DEFAULT
    ''' <summary>
    ''' Starts at -1 so that the first ChartChanged call with a scroll value of 0 or more refreshes
    ''' the labels.
    ''' </summary>
    Private m_PreviousScrollBarValue As Double = -1
#End Region

#Region "Add/Remove Values"
    ''' <summary>
    ''' a_Values(i) belongs to series i, so the array must not be longer than the series list. The
    ''' timestamp labels the left edge of the new slot, which is at position Count before the
    ''' increment.
    ''' </summary>
    Public Sub AddValues(ByVal a_TimeStamp As DateTime, ByVal a_Values() As Boolean)
        Dim l_Cnt As Integer

        For l_Cnt = 0 To a_Values.Length - 1
            If a_Values(l_Cnt) Then
                m_SeriesList(l_Cnt).Y.Add(Count)
                m_SeriesList(l_Cnt).Y1.Add(Count + 1)
            End If
        Next

        SetOccurenceValues()

        UpdateLabels()

        If Count = 0 Then
            Chart1.ChartArea.AxisY.ValueLabels(0).Text = a_TimeStamp.ToString("HH:mm:ss")
        Else
            Chart1.ChartArea.AxisY.ValueLabels.Add(Count, a_TimeStamp.ToString("HH:mm:ss"))
        End If

        m_Count = m_Count + 1
        ' Max follows the slot count, so after the first slot it stays 1, the same as the initial
        ' value.
        Chart1.ChartArea.AxisY.Max = Count

        ' The scale value and scale values for the scroll bar need to be adapted.
        SetScale()

    End Sub

    Public Sub Clear()
        InitializeChart()
    End Sub

    ''' <summary>
    ''' SetScale and SetPositionCursor treat the Y scroll value as running from 0 to 1, so a value
    ''' of 1 scrolls to the newest slots.
    ''' </summary>
    Public Sub SetScrollbarToLastValue()
        Chart1.ChartArea.AxisY.ScrollBar.Value = 1
    End Sub


    ''' <summary>
    ''' Set while NoOfVisibleValues is -1 so that ChartChanged can detect the moment windowing is
    ''' turned back on.
    ''' </summary>
    Private m_ShowAllEnabled As Boolean = False
    Private m_UpdateLabelsRunning As Boolean = False

    ''' <summary>
    ''' Counts the separate runs of bars in a series. A bar that starts where the previous one ended
    ''' continues the same run. For example, True at slots 0, 1 and 3 gives Y = 0, 1, 3 and Y1 = 1,
    ''' 2, 4; at index 1 the start 1 equals the previous end 1, and at index 2 the start 3 differs
    ''' from 2, so the result is 2. An empty series gives 0.
    ''' </summary>
    Private Function GetOccurences(ByVal a_Series As ChartDataSeries) As Integer

        Dim l_Cnt As Integer

        Dim l_Occurences As Integer = 0
        If a_Series.Y.Length > 0 Then
            For l_Cnt = 0 To a_Series.Y.Length - 1
                If l_Cnt = 0 Then
                    l_Occurences = l_Occurences + 1
                Else
                    If a_Series.Y(l_Cnt) <> a_Series.Y1(l_Cnt - 1) Then
                        l_Occurences = l_Occurences + 1
                    End If
                End If
            Next
        End If

        Return l_Occurences

    End Function


#End Region

#Region "Properties"
    Public ReadOnly Property Count() As Integer
        Get
            Return m_Count
        End Get
    End Property

    ''' <summary>
    ''' A value of -1 (or lower in SetScale) turns windowing off and shows all slots. Setting the
    ''' property recomputes the scroll scale at once.
    ''' </summary>
    Public Property NoOfVisibleValues() As Integer
        Get
            Return m_NoOfValuesVisible
        End Get
        Set(ByVal Value As Integer)
            m_NoOfValuesVisible = Value
            SetScale()
        End Set
    End Property

#End Region

#Region "Scroll Cursor"
    ''' <summary>
    ''' The cursor is an extra Y value label drawn as a triangle with a grid line, so it shares the
    ''' collection that holds the timestamps.
    ''' </summary>
    Private Sub InitializeCursor()
        m_Cursor = Chart1.ChartArea.AxisY.ValueLabels.AddNewLabel()
        m_Cursor.Appearance = ValueLabelAppearanceEnum.TriangleMarker
        m_Cursor.Color = System.Drawing.Color.Black
        m_Cursor.GridLine = True
        m_Cursor.MarkerSize = 6

    End Sub

    ''' <summary>
    ''' Creates the cursor on first use. When windowing is on, scrolls so the position is centred.
    ''' For example, with Count 50 and 20 visible, Step is 1/29, so position 30 gives (30 - 10)/29,
    ''' about 0.69. Positions below half the window scroll to 0.
    ''' </summary>
    Public Sub SetPositionCursor(ByVal a_Position As Integer)
        If m_Cursor Is Nothing Then
            InitializeCursor()
        End If
        m_Cursor.NumericValue = a_Position

        If m_NoOfValuesVisible > -1 Then
            If a_Position < m_NoOfValuesVisible / 2 Then
                Chart1.ChartArea.AxisY.ScrollBar.Value = 0
            Else
                Chart1.ChartArea.AxisY.ScrollBar.Value = Chart1.ChartArea.AxisY.ScrollBar.Step * a_Position - Chart1.ChartArea.AxisY.ScrollBar.Step * (m_NoOfValuesVisible / 2)
            End If
        End If

        UpdateLabels()

    End Sub

    Public Sub ResetPositionCursor()
        If Not m_Cursor Is Nothing Then
            Dim l_Cnt As Integer

            For l_Cnt = 0 To Chart1.ChartArea.AxisY.ValueLabels.Count - 1
                ' The cursor is found by reference, because its index shifts as timestamp labels
                ' are added.
                If Chart1.ChartArea.AxisY.ValueLabels(l_Cnt) Is m_Cursor Then
                    Chart1.ChartArea.AxisY.ValueLabels.RemoveAt(l_Cnt)
                    m_Cursor = Nothing
                    Exit For
                End If
            Next

        End If

        UpdateLabels()
    End Sub

#End Region

#Region "Scrollbar"
    Private Sub SetScale()

        ' This check matches the -1 show-all setting used in NoOfVisibleValues and
        ' Chart1_ChartChanged.
        If m_NoOfValuesVisible > -1 Then
            If Count > m_NoOfValuesVisible + 1 Then
                ' Scale is the visible fraction of the time axis and Step is the scroll value per
                ' time slot. Example: Count 50 with 20 visible gives Scale 20/49 and Step 1/29.
                ' Up to one slot more than the visible number, all slots are shown.
                Chart1.ChartArea.AxisY.ScrollBar.Scale = 1 / ((Count) - 1) * m_NoOfValuesVisible
                Chart1.ChartArea.AxisY.ScrollBar.Step = 1 / (Count - m_NoOfValuesVisible - 1)
            Else
                Chart1.ChartArea.AxisY.ScrollBar.Scale = 1
                Chart1.ChartArea.AxisY.ScrollBar.Step = 1
            End If
        Else
            Chart1.ChartArea.AxisY.ScrollBar.Scale = 1
            Chart1.ChartArea.AxisY.ScrollBar.Step = 1
        End If

        ' The range is reset on every call so that it keeps matching the current slot count.
        Chart1.ChartArea.AxisY.ScrollBar.Min = 0
        Chart1.ChartArea.AxisY.ScrollBar.Max = Count

    End Sub
#End Region

#Region "Events"
    ''' <summary>
    ''' Estimates how many rows fit by dividing the plot height by 20 pixels; for example, 200
    ''' pixels gives 10 rows. With 25 series the row scrollbar scale is then 10/25 = 0.4. A zero
    ''' height falls back to 9 rows.
    ''' </summary>
    Private Sub Chart1_PaintPlotArea(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Chart1.PaintPlotArea
        Dim l_NoOfYValuesToDisplay As Integer = NO_OF_VISIBLE_VALUES_DEFAULT
        Dim l_PlotAreaSize As Drawing.Size = Chart1.ChartArea.PlotArea.Size
        Dim l_NoOfXValuesToDisplay As Integer
        If l_PlotAreaSize.Height > 0 Then
            l_NoOfXValuesToDisplay = CInt(Chart1.ChartArea.PlotArea.Size.Height / l_NoOfYValuesToDisplay)
        Else
            l_NoOfXValuesToDisplay = 9
            Chart1.ChartArea.AxisX.ScrollBar.Scale = 1
        End If

        If l_NoOfXValuesToDisplay < m_SeriesList.Length Then
            ' Min -1 and Max equal to the series count leave half a row of margin around rows 0 to
            ' Length - 1.
            Chart1.ChartArea.AxisX.ScrollBar.Min = -1
            Chart1.ChartArea.AxisX.ScrollBar.Max = m_SeriesList.Length
            Chart1.ChartArea.AxisX.ScrollBar.Buttons = AxisScrollBarButtonFlags.ScrollButtons
            Chart1.ChartArea.AxisX.ScrollBar.Scale = l_NoOfXValuesToDisplay / m_SeriesList.Length
            Chart1.ChartArea.AxisX.ScrollBar.Visible = True
        Else
            ' Hides (!) the scrollbar. Fails otherwise, since the scrollbar gets rounding rects with negative values. 
            Chart1.ChartArea.AxisX.ScrollBar.Value = 0
            Chart1.ChartArea.AxisX.ScrollBar.Scale = 1
        End If


    End Sub

    ''' <summary>
    ''' Rebuilds the labels when the time scrollbar has moved. It also rebuilds them once when
    ''' windowing is turned back on, and on each change while NoOfVisibleValues is -1. The reentry
    ''' guard in UpdateLabels stops the rebuild from recursing through this event.
    ''' </summary>
    Private Sub Chart1_ChartChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Chart1.ChartChanged

        If Chart1.ChartArea.AxisY.ScrollBar.Value <> m_PreviousScrollBarValue Then
            m_PreviousScrollBarValue = Chart1.ChartArea.AxisY.ScrollBar.Value
            UpdateLabels()
        ElseIf m_ShowAllEnabled And Me.NoOfVisibleValues > -1 Then
            m_ShowAllEnabled = False
            UpdateLabels()
        ElseIf Me.NoOfVisibleValues = -1 Then
            m_ShowAllEnabled = True
            UpdateLabels()
        End If

    End Sub

#End Region
End Class
