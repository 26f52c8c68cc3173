Imports System.Reflection
Imports C1.Win.C1Chart
Imports CommonCtrls

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Friend Module TestHelpers
    ''' <summary>
    ''' Comparing ToArgb integers instead of Color values matters because Color equality also
    ''' compares names, so Color.White would not equal the same white read back from a bitmap. The
    ''' image must be a Bitmap: DirectCast throws on any other Image type, and a Nothing image fails
    ''' at GetPixel.
    ''' </summary>
    Public Function PixelOf(ByVal a_Picture As PictureBox, ByVal a_X As Integer, ByVal a_Y As Integer) As Integer
        Return DirectCast(a_Picture.Image, Bitmap).GetPixel(a_X, a_Y).ToArgb()
    End Function

    ''' <summary>Calls a non-public method, as the UI or a timer would.</summary>
    Public Sub CallHidden(ByVal a_Target As Object, ByVal a_Method As String, ByVal ParamArray a_Args() As Object)
        ' The lookup covers non-public instance methods of the target's runtime type, including
        ' protected ones it inherits, such as OnClick. A wrong name makes GetMethod return
        ' Nothing, so Invoke throws. An exception raised inside the method arrives wrapped in a
        ' TargetInvocationException.
        a_Target.GetType().GetMethod(a_Method, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(a_Target, a_Args)
    End Sub

    Public Function HiddenField(ByVal a_Target As Object, ByVal a_Field As String) As Object
        ' Private fields declared only in a base class are not found by this lookup, and a wrong
        ' name fails with a NullReferenceException at GetValue instead of a clear message.
        Return a_Target.GetType().GetField(a_Field, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(a_Target)
    End Function
End Module

Public Class CTankTests
    ''' <summary>
    ''' xUnit builds a new instance of the test class for each fact, so every test starts from a
    ''' freshly constructed tank.
    ''' </summary>
    Private ReadOnly m_Tank As New CTank()

    <Fact>
    Public Sub PercentValueFillsWhiteDownToTheMappedRow()
        m_Tank.PercentValueDistance = 50
        ' 50 % of the way from row 95 to row 348 is row 222: white above it, the background below.
        Assert.Equal(Color.White.ToArgb(), PixelOf(m_Tank.PictureBox1, 10, 221))
        ' Checking rows 221 and 222 pins the edge from both sides: 95 + 0.5 × (348 − 95) = 221.5,
        ' so the boundary falls between them.
        Assert.NotEqual(Color.White.ToArgb(), PixelOf(m_Tank.PictureBox1, 10, 222))
        ' A lower value clears the white again.
        m_Tank.PercentValueDistance = 0
        ' Row 100 lies above the 50 % edge and was white a moment ago. A non-white pixel there
        ' shows that a smaller value repaints the background instead of drawing over the old fill.
        Assert.NotEqual(Color.White.ToArgb(), PixelOf(m_Tank.PictureBox1, 10, 100))
    End Sub

    <Fact>
    Public Sub DistanceAndLevelAreShareOfPipeHeight()
        ' Both properties land in the same percentage. The distance enters as its share directly
        ' and the level as the complement, so the same value 2 gives 25 and then 100 − 25 = 75.
        m_Tank.DistanceValue = 2
        Assert.Equal(25, m_Tank.PercentValueDistance)
        m_Tank.LevelValue = 2
        Assert.Equal(75, m_Tank.PercentValueDistance)
    End Sub

    <Fact>
    Public Sub ArrowsAreDrawnOnlyWhenShown()
        m_Tank.PercentValueDistance = 50
        ' Column 177 is where the arrows go. Before they are shown it follows the fill: white at
        ' row 100 above the level, background at row 300 below it.
        Assert.Equal(Color.White.ToArgb(), PixelOf(m_Tank.PictureBox1, 177, 100))
        Assert.NotEqual(Color.White.ToArgb(), PixelOf(m_Tank.PictureBox1, 177, 300))
        m_Tank.ShowDistanceArrow = True
        m_Tank.ShowLevelArrow = True
        ' The distance arrow runs down from row 45 to the level, the level arrow up from row 398.
        Assert.Equal(Color.Blue.ToArgb(), PixelOf(m_Tank.PictureBox1, 177, 100))
        ' Row 300 was background before, and row 230 sits just below the level row 222. White at
        ' both shows the level arrow painted white over the lower part, while the blue at row 100
        ' is the distance arrow over the white fill.
        Assert.Equal(Color.White.ToArgb(), PixelOf(m_Tank.PictureBox1, 177, 300))
        Assert.Equal(Color.White.ToArgb(), PixelOf(m_Tank.PictureBox1, 177, 230))
    End Sub
End Class

''' <summary>
''' Both controls are cast from Controls(0) without a check, so their first child must be the
''' picture box the bar is drawn in.
''' </summary>
Public Class CBarGraphTests
    <Fact>
    Public Sub ValueShowsBarBetweenZeroAndHundredPercentRows()
        Dim l_SimTank As New CSimTank()
        l_SimTank.Value = 50
        ' Rows 315 (0 %) and 72 (100 %): half fills from 315 up to row 194.
        Dim l_Picture As PictureBox = DirectCast(l_SimTank.Controls(0), PictureBox)
        ' Row 250 lies inside the half bar, row 150 above its top and row 330 below the 0 % row.
        ' The fill therefore stays between the two mapped rows, with its top at 315 − 0.5 × (315 −
        ' 72) = 193.5.
        Assert.Equal(Color.Blue.ToArgb(), PixelOf(l_Picture, 5, 250))
        Assert.Equal(Color.White.ToArgb(), PixelOf(l_Picture, 5, 150))
        Assert.Equal(Color.White.ToArgb(), PixelOf(l_Picture, 5, 330))
        Dim l_Temp As New CTempCtrl()
        l_Temp.Value = 100
        l_Picture = DirectCast(l_Temp.Controls(0), PictureBox)
        ' At 100 the temperature bar reaches its full row, which lies between rows 20 and 30 of
        ' its picture box: blue at 30, white at 20.
        Assert.Equal(Color.Blue.ToArgb(), PixelOf(l_Picture, 5, 30))
        Assert.Equal(Color.White.ToArgb(), PixelOf(l_Picture, 5, 20))
    End Sub
End Class

Public Class CSimPipeTests
    <Fact>
    Public Sub AnimationCyclesOnTheTimerAtTheVelocitysInterval()
        Dim l_Pipe As New CSimPipe()
        ' The timer is read from the private field so its interval and running state can be
        ' watched directly.
        Dim l_Timer As Timers.Timer = DirectCast(HiddenField(l_Pipe, "_m_AnimationTimer"), Timers.Timer)
        l_Pipe.AnimationVelocity = 1.5
        ' Assigning the velocity already sets the interval, before any animation starts: 1.5 must
        ' give 700 ms.
        Assert.Equal(700.0, l_Timer.Interval)
        l_Pipe.StartAnimation()
        Assert.True(l_Timer.Enabled)
        Dim l_First As Image = l_Pipe.PictureBox1.Image
        ' Stopping the timer first keeps a real Elapsed event, raised on a thread-pool thread,
        ' from stepping the animation alongside the manual call and making the state
        ' unpredictable.
        l_Timer.Stop()
        ' The handler is invoked directly with EventArgs.Empty, so its second parameter must
        ' accept a plain EventArgs. One step moves the state to 2 and puts a new image object into
        ' the picture box.
        CallHidden(l_Pipe, "m_AnimationTimer_Tick", l_Timer, EventArgs.Empty)
        Assert.NotSame(l_First, l_Pipe.PictureBox1.Image)
        Assert.Equal(2, HiddenField(l_Pipe, "m_AnimationState"))
        l_Pipe.StopAnimation()
        ' StopAnimation must disable the same timer object that StartAnimation enabled.
        Assert.False(l_Timer.Enabled)
    End Sub
End Class

Public Class CFadingControlTests
    ''' <summary>
    ''' A bare UserControl of a given height, so the expected element heights follow from that
    ''' height alone.
    ''' </summary>
    Private Shared Function UserCtrl(ByVal a_Height As Integer) As UserControl
        Return New UserControl With {.Height = a_Height}
    End Function

    <Fact>
    Public Sub ElementsStackInOrderAndTheHeightFollowsInsertRemoveAndFold()
        Dim l_Container As New CFadingControlContainer()
        Dim l_First As CFadingControlElement = l_Container.Add(UserCtrl(80))
        l_Container.AddRange(New UserControl() {UserCtrl(60)})
        ' Each element is its control's height plus 49.
        Assert.Equal(129 + 109, l_Container.pnl_ControlContainer.Height)
        Dim l_Inserted As CFadingControlElement = l_Container.InsertAt(1, UserCtrl(50))
        Assert.Same(l_Inserted, l_Container.FadingElements(1))
        ' InsertAt(1) puts the 50-pixel control between the two others: 50 + 49 = 99 joins 129 and
        ' 109 in the panel height. The next assertion checks that the tops keep the list order.
        Assert.Equal(129 + 99 + 109, l_Container.pnl_ControlContainer.Height)
        Assert.True(l_Container.FadingElements(0).Top < l_Container.FadingElements(1).Top)
        ' Removing index 0 shifts the inserted element to the front and drops its 129 pixels from
        ' the sum.
        l_Container.Remove(0)
        Assert.Same(l_Inserted, l_Container.FadingElements(0))
        Assert.Equal(99 + 109, l_Container.pnl_ControlContainer.Height)

        Dim l_Raised As CFadingControlElement.CFadingControlElementEventArgs = Nothing
        ' The lambda keeps the arguments of the last raised event, so each assertion below reads
        ' the state reported by the click just before it.
        AddHandler l_Container.ElementExpandedStateChanged, Sub(s, e) l_Raised = e
        ' Clicking the fold button collapses the element, so its 99 pixels become 40 in the panel
        ' height; a second click restores 99.
        CallHidden(l_Inserted.btn_FadeInOut, "OnClick", EventArgs.Empty)
        Assert.False(l_Raised.Expanded)
        Assert.Equal(40 + 109, l_Container.pnl_ControlContainer.Height)
        CallHidden(l_Inserted.btn_FadeInOut, "OnClick", EventArgs.Empty)
        Assert.True(l_Raised.Expanded)
        Assert.Equal(99 + 109, l_Container.pnl_ControlContainer.Height)

        ' Clear leaves neither elements nor panel height behind.
        l_Container.Clear()
        Assert.Equal(0, l_Container.Count)
        Assert.Equal(0, l_Container.pnl_ControlContainer.Height)
    End Sub
End Class

Public Class CTrendCurveTests
    ''' <summary>
    ''' Two trends that share a unit. Series 0 is Level and series 1 is Distance, in array order.
    ''' </summary>
    Private ReadOnly m_Trend As New CTrendCurve(New CTrendCurve.TrendInfo() {
        New CTrendCurve.TrendInfo With {.Name = "Level", .Color = Color.Blue, .Unit = "m"},
        New CTrendCurve.TrendInfo With {.Name = "Distance", .Color = Color.Red, .Unit = "m"}})

    Private Sub AddValues(ByVal a_Count As Integer)
        For i As Integer = 1 To a_Count
            ' Value i goes to second i after 10:00, with Level i and Distance −i / 2. VB's / gives
            ' a Double, so i = 3 yields −1.5.
            m_Trend.AddValues(New Date(2026, 1, 1, 10, 0, i), New Double() {i, -i / 2})
        Next
    End Sub

    <Fact>
    Public Sub ValuesGoIntoTheSeriesWithTheirTimestamps()
        AddValues(3)
        Dim l_Series As ChartDataSeries = m_Trend.Chart.ChartGroups(0).ChartData.SeriesList(0)
        ' The first value replaces the placeholder point.
        Assert.Equal(3, m_Trend.Count)
        ' X holds the index of a value, not its time. The third value sits at X 2, and the axis
        ' value label at 2.0 carries its timestamp, 10:00:03, from i = 3.
        Assert.Equal(New Double() {1, 2, 3}, {l_Series.Y(0), l_Series.Y(1), l_Series.Y(2)})
        Assert.Equal(2.0, l_Series.X(2))
        Assert.Equal("10:00:03", m_Trend.Chart.ChartArea.AxisX.ValueLabels(2.0).Text)
        ' A series label joins the trend name and its unit in brackets.
        Assert.Equal("Level [m]", l_Series.Label)
        m_Trend.Clear()
        Assert.Equal(0, m_Trend.Count)
        ' After Clear the count is 0, but the series keeps one point: the placeholder that the
        ' next added value replaces.
        Assert.Equal(1, m_Trend.Chart.ChartGroups(0).ChartData.SeriesList(0).Y.Length)
    End Sub

    <Fact>
    Public Sub AutoScaleIncludesZeroAndAddsTenPercent()
        AddValues(4)
        ' With four values the data run from −2 (Distance at i = 4) to 4 (Level at i = 4). YMin
        ' stays at −2, while YMax gets 10 %: 4 × 1.1 = 4.4.
        m_Trend.AutoScale()
        Assert.Equal(-2.0, m_Trend.YMin)
        Assert.Equal(4.4, m_Trend.YMax, 6)
        ' A YMax set by hand passes straight to the chart's Y axis.
        m_Trend.YMax = 10
        Assert.Equal(10.0, m_Trend.Chart.ChartArea.AxisY.Max)
    End Sub

    <Fact>
    Public Sub ScrollWindowShowsTheVisibleValuesAndTheCursorCentresIt()
        AddValues(6)
        m_Trend.NoOfVisibleValues = 3
        Dim l_ScrollBar As AxisScrollBar = m_Trend.Chart.ChartArea.AxisX.ScrollBar
        ' Six values span index steps 0 to 5, so a window of three steps is 3 / 5 of the axis. The
        ' scroll travel covers the other 2 steps, which makes one index 1 / 2 = 0.5 of the scroll
        ' range.
        Assert.Equal(3 / 5, l_ScrollBar.Scale, 6)
        Assert.Equal(0.5, l_ScrollBar.Step, 6)
        Assert.Equal(5.0, l_ScrollBar.Max)
        m_Trend.SetScrollbarToLastValue()
        ' The window of three index steps ends at the last index, 5.
        Assert.Equal(2.0, m_Trend.Chart.ChartArea.AxisX.VisibleMin, 6)
        m_Trend.SetPositionCursor(2)
        ' The cursor at index 2 is centred: the window of 3 starts 1.5 steps before it, at index
        ' 0.5. At 0.5 per index that is a scroll value of 0.25.
        Assert.Equal(0.5 * 2 - 0.5 * 1.5, l_ScrollBar.Value, 6)
        ' Near the end the window stands at the end: the last value stays at the plot's right edge.
        m_Trend.SetPositionCursor(4)
        ' For index 4 the centred start would be 2.5, a scroll value of 1.25, which is held at
        ' 1.0.
        Assert.Equal(1.0, l_ScrollBar.Value)
        Assert.Equal(5.0, m_Trend.Chart.ChartArea.AxisX.VisibleMax, 6)
        ' The cursor adds one value label to the six timestamp labels, and ResetPositionCursor
        ' removes it again.
        Assert.Equal(7, m_Trend.Chart.ChartArea.AxisX.ValueLabels.Count)
        m_Trend.ResetPositionCursor()
        Assert.Equal(6, m_Trend.Chart.ChartArea.AxisX.ValueLabels.Count)
    End Sub

    <Fact>
    Public Sub AWindowAsWideAsAllValuesShowsThemAll()
        AddValues(4)
        m_Trend.NoOfVisibleValues = 3
        m_Trend.SetPositionCursor(2)
        ' Four values span three index steps: the window of three already shows them all.
        Dim l_AxisX As Axis = m_Trend.Chart.ChartArea.AxisX
        ' Four values give three steps, equal to the window, so one window and one step each cover
        ' the whole scroll range.
        Assert.Equal({1.0, 1.0}, {l_AxisX.ScrollBar.Scale, l_AxisX.ScrollBar.Step})
        Assert.Equal({0.0, 3.0}, {l_AxisX.VisibleMin, l_AxisX.VisibleMax})
        ' The second batch reuses the timestamps 10:00:01 to 10:00:04 but continues the indices, 4
        ' to 7.
        AddValues(4)
        ' Zoomed out past the values again, the window shows all of them.
        m_Trend.NoOfVisibleValues = 10
        ' A window of 10 steps exceeds the 7 steps of eight values, and the axis ends at the last
        ' index, 7, not at 10.
        Assert.Equal({0.0, 7.0}, {l_AxisX.VisibleMin, l_AxisX.VisibleMax})
    End Sub

    <Fact>
    Public Sub TheDesignersConstructorMakesAControlWithoutTrends()
        Dim l_Trend As New CTrendCurve()
        ' Without trends an empty value array is accepted, and the timestamp alone still counts as
        ' a value.
        l_Trend.AddValues(New Date(2026, 1, 1), New Double() {})
        Assert.Equal(1, l_Trend.Count)
    End Sub

    <Fact>
    Public Sub DisplayOptionsReachTheChart()
        Dim l_Series As ChartDataSeries = m_Trend.Chart.ChartGroups(0).ChartData.SeriesList(1)
        ' Series 1, Distance, is the one checked throughout this test.
        m_Trend.ShowDot = True
        Assert.Equal(SymbolShapeEnum.Dot, l_Series.SymbolStyle.Shape)
        m_Trend.LegendVisible = True
        Assert.True(m_Trend.Chart.Legend.Visible)
        ' Hiding trend 1 leaves trend 0 visible.
        m_Trend.SingleTrendVisible(1) = False
        Assert.Equal(SeriesDisplayEnum.Hide, l_Series.Display)
        Assert.True(m_Trend.SingleTrendVisible(0))
        ' [UNIT] is replaced by the unit in brackets. With an empty UnitText the whole placeholder
        ' goes, leaving the trailing space. The text is assigned again after UnitText, so only the
        ' result of setting YAxisText is checked.
        m_Trend.YAxisText = "Values in [UNIT]"
        Assert.Equal("Values in [m]", m_Trend.Chart.ChartArea.AxisY.Text)
        m_Trend.UnitText = ""
        m_Trend.YAxisText = "Values in [UNIT]"
        Assert.Equal("Values in ", m_Trend.Chart.ChartArea.AxisY.Text)
        ' Renaming keeps each unit, so the second name becomes Distanz [m].
        m_Trend.SetTrendNames(New String() {"Füllstand", "Distanz"})
        Assert.Equal("Distanz [m]", l_Series.Label)
        ' A name array whose length differs from the number of trends is rejected.
        Assert.Throws(Of ArgumentException)(Sub() m_Trend.SetTrendNames(New String() {"x"}))
    End Sub

    <Fact>
    Public Sub TooltipShowsTimestampAndValueOfThePointUnderTheMouse()
        AddValues(3)
        ' The chart must be shown on a sized form before data coordinates map to real pixels, and
        ' DoEvents lets layout and painting happen.
        Using l_Form As New Form With {.Size = New Size(700, 500)}
            m_Trend.Dock = DockStyle.Fill
            l_Form.Controls.Add(m_Trend)
            l_Form.Show()
            Application.DoEvents()
            Dim l_X, l_Y As Single
            ' Data point (index 1, value 2) is Level at the second value, timestamp 10:00:02.
            m_Trend.Chart.ChartGroups(0).DataCoordToCoord(1, 2, l_X, l_Y)
            Dim l_Point As New Point(CInt(l_X), CInt(l_Y))
            ' This moves the system mouse pointer over that pixel; pumping messages afterwards
            ' lets the chart handle the hover before the tooltip text is read.
            Cursor.Position = m_Trend.Chart.PointToScreen(l_Point)
            Application.DoEvents()
            Dim l_Text As String = m_Trend.Chart.TooltipTextAt(l_Point)
            Assert.Contains("Level [m]", l_Text)
            Assert.Contains("Timestamp: " & vbTab & "10:00:02", l_Text)
            Assert.Contains("2.000 m", l_Text)
        End Using
    End Sub
End Class

Public Class CErrorTrendTests
    ''' <summary>
    ''' Trend 0, Pump, is an error and trend 1, Echo, a warning.
    ''' </summary>
    Private ReadOnly m_Trend As New CErrorTrend(New CErrorTrend.TDiagnosisInformation() {
        New CErrorTrend.TDiagnosisInformation With {.Text = "Pump", .ErrorType = CErrorTrend.TErrorType.etError},
        New CErrorTrend.TDiagnosisInformation With {.Text = "Echo", .ErrorType = CErrorTrend.TErrorType.etWarning}})

    Private Sub AddSlots(ByVal ParamArray a_Pump() As Boolean)
        For i As Integer = 0 To a_Pump.Length - 1
            ' Slot i gets second i after 10:00, the given Pump state and an inactive Echo.
            m_Trend.AddValues(New Date(2026, 1, 1, 10, 0, i), New Boolean() {a_Pump(i), False})
        Next
    End Sub

    <Fact>
    Public Sub ActiveSlotsBecomeBarsAndRunsAreCountedInTheLabel()
        AddSlots(True, True, False, True)
        Dim l_Series As ChartDataSeries = m_Trend.Chart1.ChartGroups(0).ChartData.SeriesList(0)
        ' Each active slot is a bar from its index to the next one. Slots 0, 1 and 3 give the
        ' starts 0, 1 and 3 in Y, and Y1 holds the ends, so the third bar ends at 4.
        Assert.Equal(New Double() {0, 1, 3}, {l_Series.Y(0), l_Series.Y(1), l_Series.Y(2)})
        Assert.Equal(4.0, l_Series.Y1(2))
        ' The count in brackets is of runs, not of slots: the active slots 0–1 and 3 make 2 runs.
        ' The name appears both as an X axis value label and as a chart label.
        Assert.Equal("Pump [2]", m_Trend.Chart1.ChartArea.AxisX.ValueLabels(0).Text)
        Assert.Equal("Echo [0]", m_Trend.Chart1.ChartLabels.LabelsCollection(1).Text)
        ' Time runs along the Y axis. The label at 3 is slot 3's timestamp, and the axis ends at
        ' the slot count, 4.
        Assert.Equal("10:00:03", m_Trend.Chart1.ChartArea.AxisY.ValueLabels(3).Text)
        Assert.Equal(4.0, m_Trend.Chart1.ChartArea.AxisY.Max)
        ' An error trend is filled red.
        Assert.Equal(Color.Red, FillStyleColor(0))
    End Sub

    Private Function FillStyleColor(ByVal a_Index As Integer) As Color
        Return m_Trend.Chart1.ChartGroups(0).ChartData.SeriesList(a_Index).FillStyle.Color1
    End Function

    <Fact>
    Public Sub SetLabelTextsKeepsTheCount()
        AddSlots(True)
        ' New texts replace the names and keep the run count behind each.
        m_Trend.SetLabelTexts(New String() {"Motor"})
        Assert.Equal("Motor [1]", m_Trend.Chart1.ChartArea.AxisX.ValueLabels(0).Text)
        Assert.Equal("Motor [1]", m_Trend.Chart1.ChartLabels.LabelsCollection(0).Text)
    End Sub

    <Fact>
    Public Sub AWindowAsWideAsAllSlotsShowsThemAllAndTheCursorStaysOnTheAxis()
        ' The window is set before any slot exists, so its width must take effect when slots are
        ' added later.
        m_Trend.NoOfVisibleValues = 2
        AddSlots(True, False, True)
        m_Trend.SetPositionCursor(2)
        Dim l_AxisY As Axis = m_Trend.Chart1.ChartArea.AxisY
        ' Three slots make 3 − 1 = 2 steps, no more than the window of 2. Scale and step are
        ' therefore 1, and the axis shows 0 to 3 even with the cursor at slot 2.
        Assert.Equal({1.0, 1.0}, {l_AxisY.ScrollBar.Scale, l_AxisY.ScrollBar.Step})
        Assert.Equal({0.0, 3.0}, {l_AxisY.VisibleMin, l_AxisY.VisibleMax})
    End Sub

    <Fact>
    Public Sub CursorWindowAndClear()
        AddSlots(False, True, False, True)
        m_Trend.NoOfVisibleValues = 2
        Dim l_ScrollBar As AxisScrollBar = m_Trend.Chart1.ChartArea.AxisY.ScrollBar
        ' Four slots make three steps, and a window of 2 is 2 / 3 of them; the single step of
        ' travel left is the whole scroll range.
        Assert.Equal(2 / 3, l_ScrollBar.Scale, 6)
        Assert.Equal(1.0, l_ScrollBar.Step)
        m_Trend.SetPositionCursor(3)
        ' Centring on slot 3 would pass the end, so the scroll value stops at 1.0.
        Assert.Equal(1.0, l_ScrollBar.Value)
        ' The cursor adds one label to the four time labels, and reset removes it.
        Assert.Equal(5, m_Trend.Chart1.ChartArea.AxisY.ValueLabels.Count)
        m_Trend.ResetPositionCursor()
        Assert.Equal(4, m_Trend.Chart1.ChartArea.AxisY.ValueLabels.Count)
        m_Trend.Clear()
        Assert.Equal(0, m_Trend.Count)
        ' After Clear the run count restarts at 0 while the trend name stays. The bar series is
        ' left empty, not with a placeholder point.
        Assert.Equal("Pump [0]", m_Trend.Chart1.ChartArea.AxisX.ValueLabels(0).Text)
        Assert.Equal(0, m_Trend.Chart1.ChartGroups(0).ChartData.SeriesList(0).Y.Length)
    End Sub
End Class

Public Class CSpectrumDisplayTests
    Private ReadOnly m_Display As New CSpectrumDisplay()

    Private Shared Function Data() As CSpectrumDisplay.TSpectrumData
        Dim l_Field(127) As Integer
        For i As Integer = 0 To 127
            l_Field(i) = If(i = 60, 3000, 100 + i)
        Next
        Return New CSpectrumDisplay.TSpectrumData With {.sigField = l_Field, .vcoScaleFact = 0.01, .CorrFactor = 1,
            .PipeDiameter = 0.1, .PipeHeight = 1, .vcoStartFreq = 10, .vcoStopFreq = 10, .spcThreshold = 1500,
            .spcStartIndex = 10, .spcStopIndex = 100, .spcBlockIndex = 5, .spcPlausMin = 50, .spcPlausMax = 70,
            .spcMaxPeakIndex = 60, .spcCorrPeakIndex = 60.4, .valDistance = 0.59, .actualGain = 3}
    End Function

    Private ReadOnly Property Chart As C1Chart
        Get
            Return m_Display.Chart1
        End Get
    End Property

    <Fact>
    Public Sub DrawSpectrumShowsBarsThresholdZonesAndPeaksInMetres()
        m_Display.DrawSpectrum(Data())
        Dim l_Series As ChartDataSeries = Chart.ChartGroups(0).ChartData.SeriesList(0)
        ' Group 0 draws the spectrum as one bar per line.
        Assert.Equal(Chart2DTypeEnum.Bar, Chart.ChartGroups(0).ChartType)
        Assert.Equal(128, l_Series.Y.Length)
        Assert.Equal(3000.0, l_Series.Y(60))
        ' Line 100 at 0.01 per line is 1 m, shortened by the pipe's root factor to 0.984 m.
        Assert.Equal(0.984, l_Series.X(100), 3)
        ' The axis ends 10 % past the pipe height; Y gets 5 % head room.
        Assert.Equal(1.1, Chart.ChartArea.AxisX.ScrollBar.Max, 6)
        ' 3000 × 1.05 = 3150 for Y, and 1 m × 1.1 = 1.1 for X.
        Assert.Equal(3150.0, Chart.ChartArea.AxisY.ScrollBar.Max, 6)
        Dim l_Threshold As ChartDataSeries = Chart.ChartGroups(1).ChartData.SeriesList(0)
        ' Group 1 holds the threshold line, whose second point reaches the X axis end at 1.1.
        Assert.Equal(1500.0, l_Threshold.Y(1))
        Assert.Equal(1.1, l_Threshold.X(1), 6)
        Assert.Equal(4, Chart.ChartArea.PlotArea.AlarmZones.Count)
        Assert.Equal(0.5 * 0.984, Chart.ChartArea.PlotArea.AlarmZones(2).NearExtent, 3)
        ' Three labels: threshold, maximum peak and corrected peak, in that order.
        Assert.Equal(3, Chart.ChartLabels.LabelsCollection.Count)
        Assert.Equal("Threshold = 1500", Chart.ChartLabels.LabelsCollection(0).TooltipText)
        Assert.StartsWith("Maximum peak = ", Chart.ChartLabels.LabelsCollection(1).TooltipText)
    End Sub

    <Fact>
    Public Sub SpectrumLinesUseTheIndexAndPeaksNameTheirLine()
        m_Display.DrawSpectrum(Data())
        ' Changing the option after drawing redraws the stored data with line indices on X.
        m_Display.XAxisOption = CSpectrumDisplay.SpectrumXAxisOptions.SpectrumLines
        Dim l_Series As ChartDataSeries = Chart.ChartGroups(0).ChartData.SeriesList(0)
        Assert.Equal(100.0, l_Series.X(100))
        Assert.Equal(50.0, Chart.ChartArea.PlotArea.AlarmZones(2).NearExtent)
        ' The corrected peak 60.4 is named by its whole line, 60.
        Assert.Equal("Maximum peak = 60", Chart.ChartLabels.LabelsCollection(1).TooltipText)
        Assert.Equal("Corrected peak = 60", Chart.ChartLabels.LabelsCollection(2).TooltipText)
    End Sub

    <Fact>
    Public Sub AZoomedYAxisLeavesTheXAxisFollowingTheModeAndTheData()
        m_Display.DrawSpectrum(Data())
        ' The Y zoom is set by hand on the chart's scroll bar before the mode changes.
        Chart.ChartArea.AxisY.ScrollBar.Scale = 0.5
        m_Display.XAxisOption = CSpectrumDisplay.SpectrumXAxisOptions.SpectrumLines
        ' 1 m of pipe is line 101.6, and the axis ends 10 % past it.
        Assert.Equal(111.8, Chart.ChartArea.AxisX.ScrollBar.Max, 1)
        Dim l_Data As CSpectrumDisplay.TSpectrumData = Data()
        l_Data.PipeHeight = 0.5
        m_Display.DrawSpectrum(l_Data)
        ' Half the pipe height halves the end: 0.5 ÷ (0.01 × 0.984) ≈ 50.8 lines, and × 1.1 ≈
        ' 55.9. The Y zoom of 0.5 survives the new draw.
        Assert.Equal(55.9, Chart.ChartArea.AxisX.ScrollBar.Max, 1)
        Assert.Equal(0.5, Chart.ChartArea.AxisY.ScrollBar.Scale)
    End Sub

    Private Function TooltipOfPoint(ByVal a_Index As Integer) As String
        Dim l_Series As ChartDataSeries = Chart.ChartGroups(0).ChartData.SeriesList(0)
        Dim l_X, l_Y As Single
        ' The point is aimed at half the bar's height, so the position falls inside the bar and
        ' not on its top edge.
        Chart.ChartGroups(0).DataCoordToCoord(l_Series.X(a_Index), l_Series.Y(a_Index) / 2, l_X, l_Y)
        Return Chart.TooltipTextAt(New Point(CInt(l_X), CInt(l_Y)))
    End Function

    <Fact>
    Public Sub PointTooltipAddsDistanceAndPlausibleWindowInsideTheirZones()
        ' Here the option is set before the first draw, the reverse of the order in the other
        ' line-index test.
        m_Display.XAxisOption = CSpectrumDisplay.SpectrumXAxisOptions.SpectrumLines
        m_Display.DrawSpectrum(Data())
        Dim l_Inside As String = TooltipOfPoint(60)
        Assert.Contains("Plausible window", l_Inside)
        Assert.Contains("Index = 60" & Environment.NewLine & "Amplitude = 3000", l_Inside)
        ' Distance is shown for a line inside its zone, with three decimals; the corrected index
        ' is shown with two.
        Assert.Contains("Distance = 0.591 m", l_Inside)
        Assert.Contains("Corrected level index = 60.40", l_Inside)
        Dim l_Outside As String = TooltipOfPoint(5)
        Assert.Contains("Gain = 3", l_Outside)
        Assert.DoesNotContain("Plausible window", l_Outside)
        Assert.DoesNotContain("Distance", l_Outside)
    End Sub

    <Fact>
    Public Sub ResetScaleAndClearChart()
        m_Display.DrawSpectrum(Data())
        Chart.ChartArea.AxisY.ScrollBar.Scale = 0.5
        Chart.ChartArea.AxisX.ScrollBar.Value = 0.3
        ' ResetScale undoes the zoom on both Y axes and scrolls X back to its start.
        m_Display.ResetScale()
        Assert.Equal(1.0, Chart.ChartArea.AxisY.ScrollBar.Scale)
        Assert.Equal(1.0, Chart.ChartArea.AxisY2.ScrollBar.Scale)
        Assert.Equal(0.0, Chart.ChartArea.AxisX.ScrollBar.Value)
        ' ClearChart(True) removes zones and labels and zeroes the bars, so the peak at 60 reads 0
        ' while the series itself remains.
        m_Display.ClearChart(True)
        Assert.Equal(0, Chart.ChartArea.PlotArea.AlarmZones.Count)
        Assert.Equal(0, Chart.ChartLabels.LabelsCollection.Count)
        Assert.Equal(0.0, Chart.ChartGroups(0).ChartData.SeriesList(0).Y(60))
        ' Without stored data a redraw only clears.
        m_Display.DrawSpectrum(Nothing)
        Assert.Equal(0, Chart.ChartArea.PlotArea.AlarmZones.Count)
    End Sub
End Class

Public Class CMicrowaveCharacteristicDisplayTests
    <Fact>
    Public Sub DrawScalesToTheFieldAndClearRestoresTheDefaults()
        Dim l_Display As New CMicrowaveCharacteristicDisplay()
        l_Display.XAxisText = "Sample"
        ' Field values are divided by 1000 for the Y series, so 2500 gives 2.5. With auto size the
        ' X axis ends at the point count, 3, and Y at the largest value, 2.5, without head room.
        ' The axis text set earlier survives the draw.
        l_Display.DrawMicrowaveCharacteristic(New CMicrowaveCharacteristicDisplay.TMicrowaveCharacteristic With {.vcoField = {1000, 2500, 500}})
        Dim l_Series As ChartDataSeries = l_Display.Chart1.ChartGroups(0).ChartData.SeriesList(0)
        Assert.Equal(2.5, l_Series.Y(1))
        Assert.Equal(3.0, l_Display.Chart1.ChartArea.AxisX.Max)
        Assert.Equal(2.5, l_Display.Chart1.ChartArea.AxisY.Max)
        Assert.Equal("Sample", l_Display.XAxisText)
        l_Display.AutoSizeChart = False
        ' With AutoSizeChart off, YMax keeps the axis at 4 although 9000 would scale to 9.
        l_Display.YMax = 4
        l_Display.DrawMicrowaveCharacteristic(New CMicrowaveCharacteristicDisplay.TMicrowaveCharacteristic With {.vcoField = {1000, 9000}})
        Assert.Equal(4.0, l_Display.Chart1.ChartArea.AxisY.Max)
        l_Display.Clear()
        ' Clear restores the default axes, 512 by 12, the default X text and a single placeholder
        ' point.
        Assert.Equal(512.0, l_Display.Chart1.ChartArea.AxisX.Max)
        Assert.Equal(12.0, l_Display.Chart1.ChartArea.AxisY.Max)
        Assert.Equal("X-Axis", l_Display.XAxisText)
        Assert.Equal(1, l_Display.Chart1.ChartGroups(0).ChartData.SeriesList(0).Y.Length)
    End Sub

    <Fact>
    Public Sub YAxisTextIsDrawnLeftOfTheAxisNumbers()
        Dim l_Display As New CMicrowaveCharacteristicDisplay()
        l_Display.YAxisText = ""
        ' An empty text leaves the left strip without dark pixels, and a label must add more than
        ' 20.
        Assert.Equal(0, InkLeftOfTheNumbers(l_Display.Chart1))
        l_Display.YAxisText = "Voltage [V]"
        Assert.True(InkLeftOfTheNumbers(l_Display.Chart1) > 20)
    End Sub

    ''' <summary>The dark pixels of the chart's first 20 columns, where no axis number reaches.</summary>
    Private Shared Function InkLeftOfTheNumbers(ByVal a_Chart As C1Chart) As Integer
        Using l_Bitmap As New Bitmap(a_Chart.Width, a_Chart.Height)
            ' DrawToBitmap renders the chart even though it was never shown on a form.
            a_Chart.DrawToBitmap(l_Bitmap, New Rectangle(Point.Empty, a_Chart.Size))
            Dim l_Count As Integer = 0
            For x As Integer = 0 To 19
                For y As Integer = 0 To l_Bitmap.Height - 1
                    ' A pixel counts as ink when its brightness is below 0.5.
                    If l_Bitmap.GetPixel(x, y).GetBrightness() < 0.5 Then l_Count += 1
                Next
            Next
            Return l_Count
        End Using
    End Function
End Class
