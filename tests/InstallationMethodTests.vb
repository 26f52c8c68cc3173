Imports FieldDevice
Imports IKS.DTM.PrivateFunctions
Imports JALDETO.GUI.Controls
Imports PrFunc_ha45de01

Public Class InstallationMethodTests
    Private ReadOnly m_Env As New TestEnvironment
    ''' <summary>
    ''' The arguments in file order, without comment and device lines. Tests address them by that
    ''' position; m_Args(4), for example, receives the tag.
    ''' </summary>
    Private ReadOnly m_Args As New List(Of IFunctionArgument)
    Private ReadOnly m_Wizard As CInstallationMethod
    ''' <summary>
    ''' Counts UpdateData events, which the offline tests expect exactly once per finish.
    ''' </summary>
    Private m_HandedBack As Integer

    ''' <summary>The sample arguments of FrameHost, with the device holding its own values.</summary>
    Public Sub New()
        Dim l_DeviceValues As New List(Of String())
        ' Every non-comment line needs an equals sign: the text before the first one is the name
        ' and the rest is the value, so values may contain more equals signs. A line without one,
        ' a blank line included, makes Substring throw.
        For Each l_Line As String In IO.File.ReadAllLines(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "InstallationSetup.args"))
            If l_Line.StartsWith("#") Then Continue For
            Dim l_Pair() As String = {l_Line.Substring(0, l_Line.IndexOf("="c)), l_Line.Substring(l_Line.IndexOf("="c) + 1)}
            ' Lines starting with device. are held back for the device instead of becoming
            ' arguments.
            If l_Pair(0).StartsWith("device.") Then l_DeviceValues.Add(l_Pair) Else m_Args.Add(New CFunctionArgument(l_Pair(0), l_Pair(1)))
        Next
        ' The device is built from the arguments first; its values are then overwritten by the
        ' device lines, with the 7-character prefix device. cut off.
        m_Env.Device = New CFieldDevice(m_Args.ToArray())
        For Each l_Pair As String() In l_DeviceValues
            m_Env.Device.Values(l_Pair(0).Substring(7)) = l_Pair(1)
        Next
        m_Wizard = DirectCast(Cha45de01_FunctionCalls.InstallationSetup(m_Args.ToArray(), m_Env), CInstallationMethod)
        ' The framework's part: after a complete read it hands the new data to the control.
        AddHandler m_Env.Device.CompleteReadFinished, Sub(s, e) m_Wizard.UpdateDataToExternalControl()
        AddHandler m_Wizard.UpdateData, Sub(a) m_HandedBack += 1
    End Sub

    Private ReadOnly Property Bar As CJaldetoProgressBar
        Get
            Return m_Wizard.Controls.OfType(Of CJaldetoProgressBar)().First()
        End Get
    End Property

    Private Sub PressNext(Optional ByVal a_Times As Integer = 1)
        For i As Integer = 1 To a_Times
            ' The click goes through the protected OnClick, and every press waits for a read that
            ' the step may start.
            CallHidden(Bar.NextButton, "OnClick", EventArgs.Empty)
            WaitForTheDevice()
        Next
    End Sub

    ''' <summary>The wizard stays disabled while a complete read runs on the timer.</summary>
    Private Sub WaitForTheDevice()
        Dim l_Until As Date = Date.Now.AddSeconds(10)
        ' Messages are pumped so the timer-driven read can progress. After 10 s the final
        ' assertion fails the test instead of letting it hang.
        While Not m_Wizard.Enabled AndAlso Date.Now < l_Until
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        End While
        Assert.True(m_Wizard.Enabled)
    End Sub

    ''' <summary>Changes a parameter control's value the way the user's input does.</summary>
    Private Shared Sub UserSets(ByVal a_Control As CParameterControl, ByVal a_Value As String)
        If a_Control.ControlType = CParameterControl.e_ParamType.eEnumeration Then
            Dim l_Combo As ComboBox = a_Control.Controls.OfType(Of ComboBox)().First()
            ' The combo's index comes from the control's list of choice values. A value not in
            ' that list gives IndexOf −1, and so no selection.
            l_Combo.SelectedIndex = DirectCast(HiddenField(a_Control, "m_ChoiceValues"), List(Of String)).IndexOf(a_Value)
            ' Setting SelectedIndex from code does not raise SelectionChangeCommitted, so the
            ' event that marks a user's choice is raised by hand.
            CallHidden(l_Combo, "OnSelectionChangeCommitted", EventArgs.Empty)
        Else
            Dim l_Text As TextBox = a_Control.Controls.OfType(Of TextBox)().First()
            l_Text.Text = a_Value
            ' Validated is raised by hand, as leaving the text box would raise it.
            CallHidden(l_Text, "OnValidated", EventArgs.Empty)
        End If
    End Sub

    Private Sub Offline()
        m_Wizard.rbn_OfflineConfig.Checked = True
    End Sub

    <Fact>
    Public Sub UploadShowsTheDeviceValuesAndTheFinishWritesAndReadsBack()
        Dim l_Form As New Form
        l_Form.Controls.Add(m_Wizard)
        l_Form.Show()
        PressNext()
        ' No wait follows this click, so the upload panel can be seen while the read is still
        ' running.
        CallHidden(Bar.NextButton, "OnClick", EventArgs.Empty)
        Assert.True(m_Wizard.pnl_PerformUpload.Visible)
        WaitForTheDevice()
        Assert.False(m_Wizard.pnl_PerformUpload.Visible)
        Assert.Equal("3", m_Wizard.cpc_MeterType.Value)
        Assert.True(m_Wizard.cpc_MeterType.Locked)
        Assert.Equal("FT-101", m_Wizard.cpc_TAG.Value)
        Assert.Equal("Mass flow", m_Wizard.cpc_MeasuringType.Proc)
        Assert.Equal("kg/h", m_Wizard.cpc_Unit.Proc)
        PressNext()
        UserSets(m_Wizard.cpc_TAG, "FT-200")
        PressNext(4)
        ' The steps so far: 1, the upload at 2, then 3, then four more to 7.
        Assert.Equal(7, m_Wizard.State)
        Assert.True(m_Wizard.pnl_Step7.Visible)
        Assert.False(m_Wizard.pnl_Step5.Visible)
        ' Putting another tag into the device first shows that the finish really writes FT-200.
        m_Env.Device.Values("Tag") = "old"
        PressNext()
        Assert.Equal("FT-200", m_Env.Device.Values("Tag"))
        Assert.Equal("12000", m_Env.Device.Values("UpperRangeValue"))
        Assert.Equal("FT-200", m_Args(4).Value)
        Assert.Equal("The installation setup is finished.", m_Wizard.lbl_Step0.Text)
        Assert.False(Bar.NextButton.Enabled)
        Assert.Empty(m_Env.Messages)
        Assert.True(m_Wizard.Close())
        l_Form.Dispose()
    End Sub

    <Fact>
    Public Sub OfflineFinishHandsTheArgumentsOnAndWritesNothing()
        PressNext()
        ' Offline is chosen at step 1, so the meter type unlocks and step 2 shows the default 1,
        ' not uploaded values.
        Offline()
        Assert.False(m_Wizard.cpc_MeterType.Locked)
        PressNext()
        Assert.Equal("1", m_Wizard.cpc_MeterType.Value)
        PressNext()
        UserSets(m_Wizard.cpc_TAG, "FT-300")
        ' Five presses from step 3 pass the finish. Offline, the finish hands the arguments back
        ' once and leaves the device's tag untouched.
        PressNext(5)
        Assert.Equal(1, m_HandedBack)
        Assert.Equal("FT-300", m_Args(4).Value)
        Assert.Equal("FT-101", m_Env.Device.Values("Tag"))
    End Sub

    <Fact>
    Public Sub OfflineAMeasuringTypeChangeReachesTheUnitAndTheFinishHandsThatUnitOn()
        PressNext()
        Offline()
        PressNext(2)
        ' The meter type is set before the measuring type, as each limits the choices of the next.
        UserSets(m_Wizard.cpc_MeterType, "5")
        UserSets(m_Wizard.cpc_MeasuringType, "2")
        ' Measuring type 2 sets PV 2, and PV 2 binds the unit to the norm volume flow unit.
        Assert.Same(m_Args(13), m_Wizard.cpc_Unit.FuncArg)
        Assert.Equal({m_Args(14).Value, "Nm3/h"}, {m_Wizard.cpc_Unit.Edit, m_Wizard.cpc_Unit.Proc})
        PressNext(5)
        Assert.Equal(1, m_HandedBack)
        Assert.Equal({"2", "121", "19"}, {m_Args(5).Value, m_Args(13).Value, m_Args(11).Value})
    End Sub

    <Fact>
    Public Sub OfflineFinishHandsTheUnitOnUnderThePvThatBoundIt()
        PressNext()
        Offline()
        PressNext(2)
        ' m_Args(54) is changed directly before the choices, so the rules read the new value.
        m_Args(54).Value = "5"
        UserSets(m_Wizard.cpc_MeterType, "3")
        UserSets(m_Wizard.cpc_MeasuringType, "3")
        ' Measuring type 3 and then 1 runs the rules twice before PV 4 is chosen by hand.
        UserSets(m_Wizard.cpc_MeasuringType, "1")
        UserSets(m_Wizard.cpc_PV, "4")
        ' The ranges follow the power rate limits that PV 4 chose, not the volume flow ones.
        UserSets(m_Wizard.cpc_FullScale, "300")
        Assert.Equal("5..300", m_Wizard.cpc_MinValue.Range)
        UserSets(m_Wizard.cpc_MinValue, "10")
        ' Each limit bounds the other: full scale 300 caps the lower value, and a lower value of
        ' 10 becomes the full scale's lower limit.
        Assert.Equal("10..800", m_Wizard.cpc_FullScale.Range)
        UserSets(m_Wizard.cpc_Unit, "128")
        PressNext(5)
        ' The unit 128 comes back in m_Args(17), the argument that PV 4 bound, while m_Args(11)
        ' keeps 19.
        Assert.Equal({"1", "19", "128"}, {m_Args(5).Value, m_Args(11).Value, m_Args(17).Value})
    End Sub

    <Fact>
    Public Sub AnUploadAppliesTheRulesOfTheDevicesMeterType()
        ' This is set in the device before the upload, so the rules of meter type 5 run on
        ' uploaded values.
        m_Env.Device.Values("MeterType") = "5"
        PressNext(2)
        Assert.Equal("5", m_Wizard.cpc_MeterType.Value)
        Assert.Equal({True, False}, {m_Wizard.cpc_PV.Locked, m_Wizard.cpc_SV.Locked})
        Assert.Equal({"1,2,3", "8,10,11,12"}, {m_Wizard.cpc_MeasuringType.Range, m_Wizard.cpc_TV.Range})
        Assert.Equal("kg/h", m_Wizard.cpc_Unit.Proc)
    End Sub

    <Fact>
    Public Sub AnUploadBindsTheUnitToTheDevicesPvEachTime()
        m_Env.Device.Values("PVTransVar") = "4"
        PressNext(2)
        Assert.Same(m_Args(17), m_Wizard.cpc_Unit.FuncArg)
        ' Going back and then forward repeats the upload, and the unit must be bound to m_Args(17)
        ' again.
        CallHidden(Bar.BackButton, "OnClick", EventArgs.Empty)
        PressNext()
        Assert.Equal("4", m_Wizard.cpc_PV.Value)
        Assert.Same(m_Args(17), m_Wizard.cpc_Unit.FuncArg)
    End Sub

    <Fact>
    Public Sub ValidatingEveryChildOnCloseChangesNoArgument()
        ' A snapshot of all argument values, compared after the validation.
        Dim l_Before() As String = m_Args.Select(Function(a) a.Value).ToArray()
        Using l_Form As New Form
            l_Form.Controls.Add(m_Wizard)
            l_Form.Show()
            ' Mono's close validates every child control, the hidden text boxes of choices too.
            l_Form.ValidateChildren()
        End Using
        Assert.Equal(l_Before, m_Args.Select(Function(a) a.Value).ToArray())
        Assert.Equal({"1", "1", "19"}, {m_Wizard.cpc_MeterType.Value, m_Wizard.cpc_FluidType.Value, m_Wizard.cpc_Unit.Value})
    End Sub

    <Theory>
    <InlineData("1", "1,2,3", "1", True, True, "10,12", "1,3", "1")>
    <InlineData("2", "1", "1", True, True, "10,11,12", "1,3", "1")>
    <InlineData("3", "1", "1", False, False, "10,11,12", "1,3", "4")>
    <InlineData("4", "2", "2", True, True, "10,11,12", "1,2,3", "1")>
    <InlineData("5", "2", "2", True, False, "8,10,11,12", "1,2,3", "1")>
    Public Sub MeterTypeSetsFluidLocksAndChoices(ByVal a_Meter As String, ByVal a_FluidRange As String, ByVal a_Fluid As String, ByVal a_PVLocked As Boolean, ByVal a_SVLocked As Boolean, ByVal a_TVRange As String, ByVal a_MeasuringRange As String, ByVal a_Measuring As String)
        Offline()
        ' Measuring type 4 and an empty meter type are set from code first, so every row's choice
        ' is a change. The rows then show which meter types reset the measuring type: only meter
        ' type 3 keeps 4.
        m_Wizard.cpc_MeasuringType.IntValue = 4
        m_Wizard.cpc_MeterType.Value = ""
        UserSets(m_Wizard.cpc_MeterType, a_Meter)
        Assert.Equal({a_FluidRange, a_Fluid}, {m_Wizard.cpc_FluidType.Range, m_Wizard.cpc_FluidType.Value})
        Assert.Equal({a_PVLocked, a_SVLocked}, {m_Wizard.cpc_PV.Locked, m_Wizard.cpc_SV.Locked})
        ' TV and QV get the same choices in every row.
        Assert.Equal({a_TVRange, a_TVRange}, {m_Wizard.cpc_TV.Range, m_Wizard.cpc_QV.Range})
        Assert.Equal({a_MeasuringRange, a_Measuring}, {m_Wizard.cpc_MeasuringType.Range, m_Wizard.cpc_MeasuringType.Value})
    End Sub

    <Fact>
    Public Sub FluidTypeOfMeterTypeOneAllowsNormVolumeOnlyForGas()
        Offline()
        m_Wizard.cpc_MeasuringType.IntValue = 2
        ' Measuring type 2 is set first. Fluid 2 keeps it, while fluid 1 removes it from the
        ' choices and falls back to 1.
        UserSets(m_Wizard.cpc_FluidType, "2")
        Assert.Equal({"1,2,3", "2"}, {m_Wizard.cpc_MeasuringType.Range, m_Wizard.cpc_MeasuringType.Value})
        UserSets(m_Wizard.cpc_FluidType, "1")
        Assert.Equal({"1,3", "1"}, {m_Wizard.cpc_MeasuringType.Range, m_Wizard.cpc_MeasuringType.Value})
    End Sub

    <Fact>
    Public Sub MeasuringTypeSetsPvSvChoicesAndDefaults()
        ' These are set from code; the rules run on code changes as well as on user input.
        m_Wizard.cpc_MeterType.IntValue = 3
        UserSets(m_Wizard.cpc_MeasuringType, "3")
        Assert.Equal({"3,4", "7,9", "3", "7"}, {m_Wizard.cpc_PV.Range, m_Wizard.cpc_SV.Range, m_Wizard.cpc_PV.Value, m_Wizard.cpc_SV.Value})
        m_Wizard.cpc_MeterType.IntValue = 5
        ' Meter type 5 offers no Power: set from code, as an upload does, the rules still run.
        m_Wizard.cpc_MeasuringType.IntValue = 4
        Assert.Equal({"4", "8,9", "4", "9"}, {m_Wizard.cpc_PV.Range, m_Wizard.cpc_SV.Range, m_Wizard.cpc_PV.Value, m_Wizard.cpc_SV.Value})
    End Sub

    <Fact>
    Public Sub PvChoosesTheUnitAndTheRangeLimits()
        UserSets(m_Wizard.cpc_PV, "3")
        ' PV 3 binds the unit to m_Args(15) and gives the full scale the same unit.
        Assert.Same(m_Args(15), m_Wizard.cpc_Unit.FuncArg)
        Assert.Equal({"kg/h", "kg/h"}, {m_Wizard.cpc_Unit.Proc, m_Wizard.cpc_FullScale.Unit})
        Assert.Equal({"0..500", "0..20000"}, {m_Wizard.cpc_MinValue.Range, m_Wizard.cpc_FullScale.Range})
    End Sub

    <Fact>
    Public Sub AUnitChangeConvertsLimitsAndValues()
        UserSets(m_Wizard.cpc_Unit, "28")
        ' 500 m3/h and a limit of 1000 m3/h in m3/s.
        Assert.Equal("0.138889", m_Wizard.cpc_FullScale.Value)
        ' 500 ÷ 3600 = 0.138889 and 1000 ÷ 3600 = 0.277778, rounded to six decimals. The new unit
        ' code goes to m_Args(43), and the limits follow it.
        Assert.Equal("0.277778", m_Args(45).Value)
        Assert.Equal("28", m_Args(43).Value)
        Assert.Equal({"0..0.138889", "m3/s"}, {m_Wizard.cpc_MinValue.Range, m_Wizard.cpc_MinValue.Unit})
    End Sub

    <Fact>
    Public Sub FullScaleAndLowerValueBoundEachOther()
        UserSets(m_Wizard.cpc_FullScale, "400")
        Assert.Equal("0..400", m_Wizard.cpc_MinValue.Range)
        UserSets(m_Wizard.cpc_MinValue, "450")
        ' 450 lies above the full scale 400, so the value is not taken and 0 remains.
        Assert.Equal("0", m_Wizard.cpc_MinValue.Value)
        UserSets(m_Wizard.cpc_MinValue, "100")
        ' The lower value 100 raises the full scale's lower limit.
        Assert.Equal("100..1000", m_Wizard.cpc_FullScale.Range)
    End Sub

    <Fact>
    Public Sub CloseIsRefusedAfterStepZero()
        PressNext()
        ' Once the wizard has left step 0, Close answers False and reports one message through the
        ' environment; back at step 0 it closes.
        Assert.False(m_Wizard.Close())
        Assert.Equal({"Method not finished: The installation setup is not finished. Please finish it before closing."}, m_Env.Messages)
        CallHidden(Bar.BackButton, "OnClick", EventArgs.Empty)
        Assert.True(m_Wizard.Close())
    End Sub

    <Fact>
    Public Sub WithoutDeviceTheUploadGoesBackToStepOne()
        m_Env.Device = Nothing
        ' Without a device the upload cannot run, so the wizard returns to step 1 with one
        ' message.
        PressNext(2)
        Assert.Equal(1, m_Wizard.State)
        Assert.Equal({"No connection: No connection to the device is established. Choose the offline configuration."}, m_Env.Messages)
    End Sub

    <Fact>
    Public Sub AFailedWriteShowsTheDownloadError()
        PressNext(7)
        ' Disconnecting after reaching step 7 makes the write at the finish fail.
        m_Env.Device.Connected = False
        PressNext()
        Assert.Equal({"Download error: The configuration could not be written to the device."}, m_Env.Messages)
    End Sub
End Class
