' Example: every control of CommonCtrls on one window, one tab each, fed with values.
Imports CommonCtrls

Public Class MainForm
    Inherits Form

    ''' <summary>
    ''' Both arrows of the tank are switched on here, so the tab shows the level and distance
    ''' markers as Timer_Tick moves LevelValue.
    ''' </summary>
    Private ReadOnly m_Tank As New CTank With {.Location = New Point(0, 0), .ShowDistanceArrow = True, .ShowLevelArrow = True}
    Private ReadOnly m_SimTank As New CSimTank With {.Location = New Point(320, 0)}
    Private ReadOnly m_Temp As New CTempCtrl With {.Location = New Point(500, 0)}
    Private ReadOnly m_Pipe As New CSimPipe
    ''' <summary>
    ''' The order of these two entries is the order of the values that Timer_Tick hands to AddValues
    ''' on each tick: the level first, then 8 minus the level.
    ''' </summary>
    Private ReadOnly m_Trend As New CTrendCurve(New CTrendCurve.TrendInfo() {
        New CTrendCurve.TrendInfo With {.Name = "Level", .Color = Color.Blue, .Unit = "m"},
        New CTrendCurve.TrendInfo With {.Name = "Distance", .Color = Color.Red, .Unit = "m"}}) With {.Dock = DockStyle.Fill}
    ''' <summary>
    ''' One entry per diagnosis, matched by position to the three booleans that Timer_Tick passes to
    ''' AddValues: error, warning, information.
    ''' </summary>
    Private ReadOnly m_ErrorTrend As New CErrorTrend(New CErrorTrend.TDiagnosisInformation() {
        New CErrorTrend.TDiagnosisInformation With {.Text = "Sensor error", .ErrorType = CErrorTrend.TErrorType.etError},
        New CErrorTrend.TDiagnosisInformation With {.Text = "Echo lost", .ErrorType = CErrorTrend.TErrorType.etWarning},
        New CErrorTrend.TDiagnosisInformation With {.Text = "Simulation", .ErrorType = CErrorTrend.TErrorType.etInformation}}) With {.Dock = DockStyle.Fill}
    Private ReadOnly m_Spectrum As New CSpectrumDisplay With {.Dock = DockStyle.Fill}
    Private ReadOnly m_Microwave As New CMicrowaveCharacteristicDisplay With {.Dock = DockStyle.Fill}
    ''' <summary>
    ''' Fires every 500 ms, so two ticks a second feed Timer_Tick. Each tick adds one point to both
    ''' trend displays.
    ''' </summary>
    Private ReadOnly m_Timer As New Timer With {.Interval = 500}
    Private m_Tick As Integer

    Public Sub New()
        Text = "CommonCtrls example"
        Size = New Size(820, 560)
        Dim l_Tabs As New TabControl With {.Dock = DockStyle.Fill}
        AddTab(l_Tabs, "Tank", m_Tank, m_SimTank, m_Temp)
        AddTab(l_Tabs, "Pipe", m_Pipe)
        Dim l_Container As New CFadingControlContainer With {.Dock = DockStyle.Fill}
        l_Container.Add(NewUserControl("First user control", Color.LightYellow)).Text = "Element 1"
        l_Container.Add(NewUserControl("Second user control", Color.LightGreen)).Text = "Element 2"
        AddTab(l_Tabs, "Fading container", l_Container)
        AddTab(l_Tabs, "Trend curve", m_Trend)
        AddTab(l_Tabs, "Error trend", m_ErrorTrend)
        AddTab(l_Tabs, "Spectrum", m_Spectrum)
        AddTab(l_Tabs, "Microwave", m_Microwave)
        Controls.Add(l_Tabs)

        m_Trend.YAxisText = "Values in [UNIT]"
        m_Trend.LegendVisible = True
        m_Trend.ShowDot = True
        m_Pipe.AnimationVelocity = 1.5
        m_Pipe.StartAnimation()
        m_Spectrum.DrawSpectrum(SampleSpectrum())
        m_Microwave.XAxisText = "Sample"
        m_Microwave.YAxisText = "Voltage [V]"
        ' 480 samples of 2000 + 1500·sin(i/40), ranging from 500 to 3500. One period is 2π·40 ≈
        ' 251 samples, so the field holds almost two waves.
        Dim l_Field(479) As Integer
        For i As Integer = 0 To l_Field.Length - 1
            l_Field(i) = CInt(2000 + 1500 * Math.Sin(i / 40.0))
        Next
        m_Microwave.DrawMicrowaveCharacteristic(New CMicrowaveCharacteristicDisplay.TMicrowaveCharacteristic With {.vcoField = l_Field})
        AddHandler m_Timer.Tick, AddressOf Timer_Tick
        m_Timer.Start()
        ' Runs the handler once by hand so every control shows a value at once, before the timer's
        ' first tick 500 ms later.
        Timer_Tick(Nothing, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' All controls passed in go onto one page and keep their own Location, which is why the three
    ''' tank controls are placed at x = 0, 320 and 500.
    ''' </summary>
    Private Shared Sub AddTab(ByVal a_Tabs As TabControl, ByVal a_Text As String, ByVal ParamArray a_Controls() As Control)
        Dim l_Page As New TabPage(a_Text)
        l_Page.Controls.AddRange(a_Controls)
        a_Tabs.TabPages.Add(l_Page)
    End Sub

    Private Shared Function NewUserControl(ByVal a_Text As String, ByVal a_Color As Color) As UserControl
        Dim l_Control As New UserControl With {.Size = New Size(330, 80), .BackColor = a_Color}
        l_Control.Controls.Add(New Label With {.Text = a_Text, .ForeColor = Color.Black, .Location = New Point(10, 10), .AutoSize = True})
        Return l_Control
    End Function

    Private Shared Function SampleSpectrum() As CSpectrumDisplay.TSpectrumData
        Dim l_Field(127) As Integer
        For i As Integer = 0 To l_Field.Length - 1
            ' A baseline of 200 plus two Gaussian peaks, 3000 high at index 60 and 800 high at
            ' index 20. For example, i = 60 gives about 3200 and i = 20 gives about 1000.
            l_Field(i) = CInt(200 + 3000 * Math.Exp(-((i - 60) / 4.0) ^ 2) + 800 * Math.Exp(-((i - 20) / 3.0) ^ 2))
        Next
        ' spcMaxPeakIndex = 60 matches the position of the larger peak built above, and
        ' spcThreshold = 1500 lies between the two peak heights of about 1000 and 3200.
        Return New CSpectrumDisplay.TSpectrumData With {.sigField = l_Field, .vcoScaleFact = 0.05, .CorrFactor = 1,
            .PipeDiameter = 0.1, .PipeHeight = 6, .vcoStartFreq = 8.5, .vcoStopFreq = 10.5, .spcThreshold = 1500,
            .spcStartIndex = 10, .spcStopIndex = 100, .spcBlockIndex = 8, .spcPlausMin = 50, .spcPlausMax = 70,
            .spcMaxPeakIndex = 60, .spcCorrPeakIndex = 60.4, .valDistance = 2.98, .actualGain = 3}
    End Function

    Private Sub Timer_Tick(ByVal sender As Object, ByVal e As EventArgs)
        m_Tick += 1
        ' The level swings between 1 and 7 around 4. At m_Tick = 1 it is 4 + 3·sin(0.2) ≈ 4.596.
        Dim l_Level As Double = 4 + 3 * Math.Sin(m_Tick / 5.0)
        m_Tank.LevelValue = l_Level
        ' Scales the level to a percentage of 8, so 1 to 7 becomes 12.5 % to 87.5 %. For example,
        ' 4.596 gives about 57.45 %.
        m_SimTank.Value = l_Level * 100 / 8
        ' A cosine with a different period from the level's sine, so the temperature moves between
        ' 10 and 90 out of step with the tank.
        m_Temp.Value = 50 + 40 * Math.Cos(m_Tick / 7.0)
        ' The second value, 8 minus the level, mirrors the first around 4, so the two curves cross
        ' whenever the level passes 4.
        m_Trend.AddValues(Date.Now, New Double() {l_Level, 8 - l_Level})
        m_Trend.AutoScale()
        m_Trend.SetScrollbarToLastValue()
        ' The error is set on two ticks of every seven (remainder 0 or 1), the warning on every
        ' fifth tick, and the information on two ticks of every three.
        m_ErrorTrend.AddValues(Date.Now, New Boolean() {m_Tick Mod 7 < 2, m_Tick Mod 5 = 0, m_Tick Mod 3 <> 0})
        m_ErrorTrend.SetScrollbarToLastValue()
    End Sub

    ''' <summary>
    ''' Windows Forms needs a single-threaded apartment for its message loop and for COM-based
    ''' features such as the clipboard and common dialogs.
    ''' </summary>
    <STAThread()>
    Public Shared Sub Main()
        Application.EnableVisualStyles()
        Application.Run(New MainForm())
    End Sub
End Class
