' Drives an eight-step installation wizard that edits a device's configuration arguments through
' parameter controls, then either writes them to the device or reports them as an offline update.
' MyInitialize binds each control to an argument chosen by the OFFSET constants. StateChanged
' shows the matching panel as the wizard state moves, starts a full device read in state 2, and
' commits the data when Next is pressed in state 0. One shared handler keeps the controls
' consistent: meter type restricts fluid and measuring types, measuring type fixes PV and SV, PV
' picks the unit argument and range limits, and a unit change converts the range values. Device
' reads report through SetProgressBarValue, and m_InitializationFinalized keeps handlers and
' translation idle until every binding exists.
Imports IKS.DTM.PrivateFunctions
Imports JALDETO.GUI.Controls
Imports JALDETO.Communication
Imports JALDETO.GUI

Public Class CInstallationMethod
    Inherits CJaldetoAuxGUIMethod

    ''' <summary>
    ''' Indexes into FunctionArguments. Most settings come as a pair: the value argument at one
    ''' offset and, at the next, a table argument whose Value is assigned to the bound control's
    ''' Edit property.
    ''' </summary>
    Private Const OFFSET_METER_TYPE As Integer = 0
    Private Const OFFSET_METER_TYPE_TABLE As Integer = 1
    Private Const OFFSET_FLUID_TYPE As Integer = 2
    Private Const OFFSET_FLUID_TYPE_TABLE As Integer = 3
    Private Const OFFSET_TAG As Integer = 4
    Private Const OFFSET_MEASURING_TYPE As Integer = 5
    Private Const OFFSET_MEASURING_TYPE_TABLE As Integer = 6
    Private Const OFFSET_UPPER_RANGE_VALUE As Integer = 7
    Private Const OFFSET_UPPER_RANGE_VALUE_EDIT As Integer = 8
    Private Const OFFSET_LOWER_RANGE_VALUE As Integer = 9
    Private Const OFFSET_LOWER_RANGE_VALUE_EDIT As Integer = 10
    Private Const OFFSET_VOLUME_FLOW_UNIT As Integer = 11
    Private Const OFFSET_VOLUME_FLOW_UNIT_TABLE As Integer = 12
    Private Const OFFSET_NORM_VOLUME_FLOW_UNIT As Integer = 13
    Private Const OFFSET_NORM_VOLUME_FLOW_UNIT_TABLE As Integer = 14
    Private Const OFFSET_MASS_FLOW_UNIT As Integer = 15
    Private Const OFFSET_MASS_FLOW_UNIT_TABLE As Integer = 16
    Private Const OFFSET_POWER_RATE_UNIT As Integer = 17
    Private Const OFFSET_POWER_RATE_UNIT_TABLE As Integer = 18
    Private Const OFFSET_VOLUME_TOT_UNIT As Integer = 19
    Private Const OFFSET_VOLUME_TOT_UNIT_TABLE As Integer = 20
    Private Const OFFSET_NORM_VOLUME_TOT_UNIT As Integer = 21
    Private Const OFFSET_NORM_VOLUME_TOT_UNIT_TABLE As Integer = 22
    Private Const OFFSET_MASS_TOT_UNIT As Integer = 23
    Private Const OFFSET_MASS_TOT_UNIT_TABLE As Integer = 24
    Private Const OFFSET_FAD_RATE_UNIT As Integer = 25
    Private Const OFFSET_FAD_RATE_UNIT_TABLE As Integer = 26
    Private Const OFFSET_ENERGY_TOT_UNIT As Integer = 27
    Private Const OFFSET_ENERGY_TOT_UNIT_TABLE As Integer = 28
    Private Const OFFSET_TEMPERATURE_UNIT As Integer = 29
    Private Const OFFSET_TEMPERATURE_UNIT_TABLE As Integer = 30
    Private Const OFFSET_PRESSURE_UNIT As Integer = 31
    Private Const OFFSET_PRESSURE_UNIT_TABLE As Integer = 32
    Private Const OFFSET_DENSITY_UNIT As Integer = 33
    Private Const OFFSET_DENSITY_UNIT_TABLE As Integer = 34
    ''' <summary>
    ''' PV, SV, TV and QV selections. The PV value 1–4 also chooses which of the four unit
    ''' arguments, at offsets 11, 13, 15 and 17, the unit control edits.
    ''' </summary>
    Private Const OFFSET_PV_TRANS_VAR As Integer = 35
    Private Const OFFSET_PV_TRANS_VAR_TABLE As Integer = 36
    Private Const OFFSET_SV_TRANS_VAR As Integer = 37
    Private Const OFFSET_SV_TRANS_VAR_TABLE As Integer = 38
    Private Const OFFSET_TV_TRANS_VAR As Integer = 39
    Private Const OFFSET_TV_TRANS_VAR_TABLE As Integer = 40
    Private Const OFFSET_QV_TRANS_VAR As Integer = 41
    Private Const OFFSET_QV_TRANS_VAR_TABLE As Integer = 42
    ''' <summary>
    ''' Extra arguments for each PV 1–4: a previous unit value and two limits, passed to the unit
    ''' conversion and used in range strings. The volume flow group stores LSL before USL, while the
    ''' other three groups store USL before LSL, so always use the named constants rather than
    ''' arithmetic on offsets.
    ''' </summary>
    Private Const OFFSET_VOLUME_FLOW_PREVIOUS_UNIT_VALUE As Integer = 43
    Private Const OFFSET_VOLUME_FLOW_LSL As Integer = 44
    Private Const OFFSET_VOLUME_FLOW_USL As Integer = 45
    Private Const OFFSET_NORM_VOLUME_FLOW_PREVIOUS_UNIT_VALUE As Integer = 46
    Private Const OFFSET_NORM_VOLUME_FLOW_USL As Integer = 47
    Private Const OFFSET_NORM_VOLUME_FLOW_LSL As Integer = 48
    Private Const OFFSET_MASS_FLOW_PREVIOUS_UNIT_VALUE As Integer = 49
    Private Const OFFSET_MASS_FLOW_USL As Integer = 50
    Private Const OFFSET_MASS_FLOW_LSL As Integer = 51
    Private Const OFFSET_POWER_RATE_PREVIOUS_UNIT_VALUE As Integer = 52
    Private Const OFFSET_POWER_RATE_USL As Integer = 53
    Private Const OFFSET_POWER_RATE_LSL As Integer = 54
    ''' <summary>
    ''' Second copy of the measuring type. UpdateDataFromParamCtrls writes the same control value
    ''' here and to OFFSET_MEASURING_TYPE.
    ''' </summary>
    Private Const OFFSET_MEASURING_TYPE_2 As Integer = 55

    ''' <summary>
    ''' Stays False until MyInitialize has bound every control. While it is False, SetLanguage, the
    ''' shared change handler and the label part of the radio handler do nothing, so events raised
    ''' during binding are ignored.
    ''' </summary>
    Private m_InitializationFinalized As Boolean = False
    ''' <summary>
    ''' One panel per wizard step, indexed by panel number; filled only in MyInitialize.
    ''' </summary>
    Private m_StatePanels() As Panel

#Region " Windows Form-Designer-generierter Code "

    ''' <summary>
    ''' Does not call MyInitialize, so no control is bound and m_StatePanels stays Nothing.
    ''' SetStatePanelVisible and StateChanged rely on the other constructor having run.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'Aufruf für Windows Form-Designer erforderlich.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' MyInitialize needs both the argument array handed to the base class and the controls created
    ''' by InitializeComponent, so it runs last.
    ''' </summary>
    Public Sub New(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        MyBase.New(a_args, a_env)

        'Aufruf für Windows Form-Designer erforderlich.
        InitializeComponent()

        MyInitialize()
    End Sub

#End Region


#Region "Custom Functions"
    Private Sub MyInitialize()

        ' The dictionary is added before any control is registered and before SetLanguage looks up
        ' its entries.
        Translator.AddDictionaryFile("PrFunc_ha45de01")

        Translator.RegisterCtrl(cpc_MeterType)
        Translator.RegisterCtrl(cpc_FluidType)
        Translator.RegisterCtrl(cpc_TAG)
        Translator.RegisterCtrl(cpc_MeasuringType)
        Translator.RegisterCtrl(cpc_FullScale)
        Translator.RegisterCtrl(cpc_MinValue)
        Translator.RegisterCtrl(cpc_Unit)
        Translator.RegisterCtrl(cpc_PV)
        Translator.RegisterCtrl(cpc_SV)
        Translator.RegisterCtrl(cpc_TV)
        Translator.RegisterCtrl(cpc_QV)

        ' Add the Statepanels to the Array m_StatePanels
        ReDim m_StatePanels(7) '0-based array with one entry per wizard step
        m_StatePanels(0) = pnl_Step0
        m_StatePanels(1) = pnl_Step1
        m_StatePanels(2) = pnl_Step2
        m_StatePanels(3) = pnl_Step3
        m_StatePanels(4) = pnl_Step4
        m_StatePanels(5) = pnl_Step5
        m_StatePanels(6) = pnl_Step6
        m_StatePanels(7) = pnl_Step7

        ' Meter and fluid type start locked; rbn_PerformUpload_CheckedChanged unlocks them when
        ' the offline option is chosen. Each handler is attached before FuncArg is set, but stays
        ' inert until m_InitializationFinalized is True.
        With cpc_MeterType
            .Locked = True
            AddHandler Me.cpc_MeterType.DataChangedByUser, AddressOf CParameterControl_DataChangedByUser
            .AppEnv = AppEnvironment
            .FuncArg = FunctionArguments(OFFSET_METER_TYPE)
            .Edit = FunctionArguments(OFFSET_METER_TYPE_TABLE).Value
        End With
        With cpc_FluidType
            .Locked = True
            AddHandler Me.cpc_FluidType.DataChangedByUser, AddressOf CParameterControl_DataChangedByUser
            .AppEnv = AppEnvironment
            .FuncArg = FunctionArguments(OFFSET_FLUID_TYPE)
            .Edit = FunctionArguments(OFFSET_FLUID_TYPE_TABLE).Value
        End With
        ' The tag control gets no Edit table and no change handler. Its value is only read back in
        ' UpdateDataFromParamCtrls.
        With cpc_TAG
            .AppEnv = AppEnvironment
            .FuncArg = FunctionArguments(OFFSET_TAG)
        End With
        With cpc_MeasuringType
            AddHandler Me.cpc_MeasuringType.DataChangedByUser, AddressOf CParameterControl_DataChangedByUser
            .AppEnv = AppEnvironment
            .FuncArg = FunctionArguments(OFFSET_MEASURING_TYPE)
            .Edit = FunctionArguments(OFFSET_MEASURING_TYPE_TABLE).Value
        End With
        With cpc_FullScale
            AddHandler Me.cpc_FullScale.DataChangedByUser, AddressOf CParameterControl_DataChangedByUser
            .AppEnv = AppEnvironment
            .FuncArg = FunctionArguments(OFFSET_UPPER_RANGE_VALUE)
            .Edit = FunctionArguments(OFFSET_UPPER_RANGE_VALUE_EDIT).Value
        End With
        With cpc_MinValue
            AddHandler Me.cpc_MinValue.DataChangedByUser, AddressOf CParameterControl_DataChangedByUser
            .AppEnv = AppEnvironment
            .FuncArg = FunctionArguments(OFFSET_LOWER_RANGE_VALUE)
            .Edit = FunctionArguments(OFFSET_LOWER_RANGE_VALUE_EDIT).Value
        End With
        ' The unit control starts on the volume flow unit argument. The PV handler and the
        ' external update handler rebind it to the argument that matches the current PV.
        With cpc_Unit
            AddHandler Me.cpc_Unit.DataChangedByUser, AddressOf CParameterControl_DataChangedByUser
            .AppEnv = AppEnvironment
            .FuncArg = FunctionArguments(OFFSET_VOLUME_FLOW_UNIT)
            .Edit = FunctionArguments(OFFSET_VOLUME_FLOW_UNIT_TABLE).Value
        End With
        ' PV and SV start locked. In the change handler, only meter type 3 unlocks both, and meter
        ' type 5 unlocks SV alone.
        With cpc_PV
            AddHandler Me.cpc_PV.DataChangedByUser, AddressOf CParameterControl_DataChangedByUser
            .AppEnv = AppEnvironment
            .FuncArg = FunctionArguments(OFFSET_PV_TRANS_VAR)
            .Edit = FunctionArguments(OFFSET_PV_TRANS_VAR_TABLE).Value
            .Locked = True
        End With
        With cpc_SV
            AddHandler Me.cpc_SV.DataChangedByUser, AddressOf CParameterControl_DataChangedByUser
            .AppEnv = AppEnvironment
            .FuncArg = FunctionArguments(OFFSET_SV_TRANS_VAR)
            .Edit = FunctionArguments(OFFSET_SV_TRANS_VAR_TABLE).Value
            .Locked = True
        End With
        With cpc_TV
            AddHandler Me.cpc_TV.DataChangedByUser, AddressOf CParameterControl_DataChangedByUser
            .AppEnv = AppEnvironment
            .FuncArg = FunctionArguments(OFFSET_TV_TRANS_VAR)
            .Edit = FunctionArguments(OFFSET_TV_TRANS_VAR_TABLE).Value
        End With
        With cpc_QV
            AddHandler Me.cpc_QV.DataChangedByUser, AddressOf CParameterControl_DataChangedByUser
            .AppEnv = AppEnvironment
            .FuncArg = FunctionArguments(OFFSET_QV_TRANS_VAR)
            .Edit = FunctionArguments(OFFSET_QV_TRANS_VAR_TABLE).Value
        End With

        ' All panels fill the form, so only the visibility set by SetStatePanelVisible decides
        ' which one is seen.
        For Each l_Panel As Panel In m_StatePanels
            l_Panel.Dock = DockStyle.Fill  'Sets every Statepanel to Dockstyle = filled 
        Next

        ' Set only after every binding, so that SetLanguage on the next line actually applies the
        ' texts.
        m_InitializationFinalized = True

        SetLanguage(AppEnvironment.Language)

        ' With a Nothing sender the Next-button branch of state 0 is skipped, so this only shows
        ' the first panel.
        StateChanged(Nothing, 0)
    End Sub
    ''' <summary>
    ''' Shows only the panel at a_Step and hides the rest. A step outside 0–7 hides all eight.
    ''' </summary>
    Private Sub SetStatePanelVisible(ByVal a_Step As Integer)
        For nStatePanelCounter = 0 To m_StatePanels.Length - 1
            If nStatePanelCounter = a_Step Then
                m_StatePanels(nStatePanelCounter).Visible = True
            Else
                m_StatePanels(nStatePanelCounter).Visible = False
            End If
        Next
    End Sub
    ''' <summary>
    ''' Progress callback passed to readCompleteDeviceAsync. Below 100 it moves the bar, and the
    ''' value must lie within ProgressBar1's Minimum and Maximum or the assignment throws. At 100 it
    ''' ends the wait begun by disabling the form, and the bar itself is not set to 100.
    ''' </summary>
    Private Sub SetProgressBarValue(ByVal a_nProgressPercent As Integer, ByVal a_strErrorMsg As String)
        If a_nProgressPercent = 100 Then
            Me.Enabled = True
            pnl_PerformUpload.Visible = False
            ' A non-empty error message sends the wizard back to state 1 and its panel, the step
            ' whose texts include the upload and offline choices.
            If a_strErrorMsg <> "" Then
                Me.State = 1
                Me.SetStatePanelVisible(1)
            End If
        Else
            ProgressBar1.Value = a_nProgressPercent
        End If
    End Sub
    ''' <summary>
    ''' Each half is computed with / as a Double and rounded to Integer on assignment, half to even.
    ''' For example, a form 500 wide and a panel 201 wide give 149.5, which becomes 150.
    ''' </summary>
    Private Sub CenterProgressBarPanel()
        Dim pnt_Temp As New System.Drawing.Point
        pnt_Temp.X = (Me.Width - pnl_PerformUpload.Width) / 2
        pnt_Temp.Y = (Me.Height - pnl_PerformUpload.Height) / 2
        pnl_PerformUpload.Location = pnt_Temp
    End Sub
    ''' <summary>
    ''' Copies every control's current value into its argument. It must run before WriteToDevice or
    ''' RaiseUpdateDataEvent so that those see the user's edits.
    ''' </summary>
    Private Sub UpdateDataFromParamCtrls()
        Me.FunctionArguments(OFFSET_METER_TYPE).Value = cpc_MeterType.Value
        Me.FunctionArguments(OFFSET_FLUID_TYPE).Value = cpc_FluidType.Value
        Me.FunctionArguments(OFFSET_TAG).Value = cpc_TAG.Value
        Me.FunctionArguments(OFFSET_MEASURING_TYPE).Value = cpc_MeasuringType.Value
        Me.FunctionArguments(OFFSET_MEASURING_TYPE_2).Value = cpc_MeasuringType.Value
        Me.FunctionArguments(OFFSET_UPPER_RANGE_VALUE).Value = cpc_FullScale.Value
        Me.FunctionArguments(OFFSET_LOWER_RANGE_VALUE).Value = cpc_MinValue.Value
        ' Only the unit argument that PV bound the unit control to is updated. Any PV outside 1–4
        ' leaves all four unchanged.
        Select Case cpc_PV.IntValue
            Case 1 : Me.FunctionArguments(OFFSET_VOLUME_FLOW_UNIT).Value = cpc_Unit.Value
            Case 2 : Me.FunctionArguments(OFFSET_NORM_VOLUME_FLOW_UNIT).Value = cpc_Unit.Value
            Case 3 : Me.FunctionArguments(OFFSET_MASS_FLOW_UNIT).Value = cpc_Unit.Value
            Case 4 : Me.FunctionArguments(OFFSET_POWER_RATE_UNIT).Value = cpc_Unit.Value
        End Select
        Me.FunctionArguments(OFFSET_PV_TRANS_VAR).Value = cpc_PV.Value
        Me.FunctionArguments(OFFSET_SV_TRANS_VAR).Value = cpc_SV.Value
        Me.FunctionArguments(OFFSET_TV_TRANS_VAR).Value = cpc_TV.Value
        Me.FunctionArguments(OFFSET_QV_TRANS_VAR).Value = cpc_QV.Value
    End Sub
    ''' <summary>
    ''' Receives the button that caused the change and the new wizard state. The state number picks
    ''' the panel to show.
    ''' </summary>
    Protected Overrides Sub StateChanged(ByVal sender As CJaldetoButton, ByVal NewState As Integer)
        Select Case NewState
            Case 0
                ' Arriving in state 0 by Next means the wizard is finished and the data is
                ' committed. Any other sender only shows panel 0.
                If sender Is CJaldetoProgressBar1.NextButton Then  'If Button NEXT is pressed
                    lbl_Step0.Text = Translator.GetEntry("InstallationWizardStep0_Text_Finished")
                    CJaldetoProgressBar1.NextButton.Enabled = False
                    UpdateDataFromParamCtrls()
                    If rbn_PerformUpload.Checked = True Then
                        ' Twelve arguments are written, indexes 0–11: measuring type, the four
                        ' transfer variables, the four unit arguments, tag, and upper and lower
                        ' range value. The second measuring type copy, meter type and fluid type
                        ' are not part of this write.
                        Dim arrOfArg(11) As IKS.DTM.PrivateFunctions.IFunctionArgument
                        arrOfArg(0) = Me.FunctionArguments(OFFSET_MEASURING_TYPE)
                        arrOfArg(1) = Me.FunctionArguments(OFFSET_PV_TRANS_VAR)
                        arrOfArg(2) = Me.FunctionArguments(OFFSET_SV_TRANS_VAR)
                        arrOfArg(3) = Me.FunctionArguments(OFFSET_TV_TRANS_VAR)
                        arrOfArg(4) = Me.FunctionArguments(OFFSET_QV_TRANS_VAR)
                        arrOfArg(5) = Me.FunctionArguments(OFFSET_VOLUME_FLOW_UNIT)
                        arrOfArg(6) = Me.FunctionArguments(OFFSET_NORM_VOLUME_FLOW_UNIT)
                        arrOfArg(7) = Me.FunctionArguments(OFFSET_MASS_FLOW_UNIT)
                        arrOfArg(8) = Me.FunctionArguments(OFFSET_POWER_RATE_UNIT)

                        arrOfArg(9) = Me.FunctionArguments(OFFSET_TAG)
                        arrOfArg(10) = Me.FunctionArguments(OFFSET_UPPER_RANGE_VALUE)
                        arrOfArg(11) = Me.FunctionArguments(OFFSET_LOWER_RANGE_VALUE)
                        Me.WriteToDevice(arrOfArg)
                    Else
                        ' Offline path: the edited arguments are only reported through the update
                        ' event, with no device traffic.
                        Me.RaiseUpdateDataEvent()
                    End If
                    ' Panel 0 now shows the finished text set above, once either commit path has
                    ' been started.
                    Me.SetStatePanelVisible(0)
                Else
                    Me.SetStatePanelVisible(0)
                End If
            Case 1
                Me.SetStatePanelVisible(1)
            Case 2
                ' The device is read only when upload is chosen and the state was reached by a
                ' button other than Back. Stepping back into state 2 just shows its panel again.
                If rbn_PerformUpload.Checked = True And Not (sender Is CJaldetoProgressBar1.BackButton) Then  'If Button NEXT is pressed
                    ' Without a communication object the user gets a message and the wizard
                    ' returns to state 1.
                    If Me.AppEnvironment.Communication IsNot Nothing Then
                        Me.SetStatePanelVisible(2)
                        ' The form stays disabled, and the progress panel shown, until SetProgressBarValue
                        ' reports 100.
                        Me.Enabled = False
                        CenterProgressBarPanel()
                        pnl_PerformUpload.Visible = True
                        pnl_PerformUpload.BringToFront()

                        ' The read runs asynchronously; SetProgressBarValue receives its progress
                        ' and re-enables the form.
                        Me.AppEnvironment.Communication.readCompleteDeviceAsync(New ProgressDelegate(AddressOf Me.SetProgressBarValue))
                    Else
                        Me.AppEnvironment.ShowMessage(Translator.GetEntry("msg_NoConnectionEstablished"), Translator.GetEntry("cap_NoConnectionEstablished"), MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                        Me.State = 1
                    End If
                Else
                    Me.SetStatePanelVisible(2)
                End If
            Case 3
                Me.SetStatePanelVisible(3)
            Case 4
                Me.SetStatePanelVisible(4)
            ' States 5 and 6 show panels 6 and 5, so here the panel number differs from the state
            ' number.
            Case 5
                Me.SetStatePanelVisible(6)
            Case 6
                Me.SetStatePanelVisible(5)
            Case 7
                Me.SetStatePanelVisible(7)
        End Select
    End Sub

    ''' <summary>
    ''' Does nothing until initialization has finished. The step 2 and step 7 texts depend on the
    ''' upload option; IIf looks up both entries and keeps the one for the current choice.
    ''' </summary>
    Public Overrides Sub SetLanguage(ByVal a_strLanguage As String)
        If m_InitializationFinalized Then

            MyBase.SetLanguage(a_strLanguage)
            lbl_Step0.Text = Translator.GetEntry("InstallationWizardStep0_Text")
            lbl_Step1.Text = Translator.GetEntry("InstallationWizardStep1_Text")
            rbn_PerformUpload.Text = Translator.GetEntry("InstallationWizardStep1_RbnUpload")
            rbn_OfflineConfig.Text = Translator.GetEntry("InstallationWizardStep1_RbnOffline")
            lbl_Step2.Text = IIf(rbn_PerformUpload.Checked = True, Translator.GetEntry("InstallationWizardStep2_Text_1"), Translator.GetEntry("InstallationWizardStep2_Text_2"))
            lbl_Step3.Text = Translator.GetEntry("InstallationWizardStep3_Text")
            lbl_Step4.Text = Translator.GetEntry("InstallationWizardStep4_Text")
            lbl_Step5.Text = Translator.GetEntry("InstallationWizardStep5_Text")
            lbl_Step6.Text = Translator.GetEntry("InstallationWizardStep6_Text")
            lbl_Step7.Text = IIf(rbn_PerformUpload.Checked = True, Translator.GetEntry("InstallationWizardStep7_Text_1"), Translator.GetEntry("InstallationWizardStep7_Text_2"))
        End If
    End Sub

    ''' <summary>
    ''' Closing is refused with a message while State is above 0. Only state 0, the start and finish
    ''' step, reaches the base Close.
    ''' </summary>
    Public Overrides Function Close() As Boolean
        If Me.State > 0 Then
            Me.AppEnvironment.ShowMessage(Translator.GetEntry("msg_MethodNotFinished"), Translator.GetEntry("cap_MethodNotFinished"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Return False
        Else
            Return MyBase.Close()
        End If
    End Function

#End Region

    ''' <summary>
    ''' Shared change handler for ten controls, meaning every bound control except the tag. It
    ''' reacts to meter type, fluid type, measuring type, PV, unit, full scale and minimum value;
    ''' changes to SV, TV and QV match no branch and change nothing. Ranges are given as
    ''' comma-separated lists of allowed codes or as "low..high" strings.
    ''' </summary>
    Private Sub CParameterControl_DataChangedByUser(ByVal Sender As JALDETO.GUI.Controls.CParameterControl)
        If m_InitializationFinalized = False Then Exit Sub

        ' Each meter type sets the allowed fluid types, the PV and SV lock, the TV and QV choices
        ' and the allowed measuring types, resetting the measuring type to 1 in the listed cases.
        ' For example, meter type 2 with measuring type 4 ends with range "1,3" and value 1. Meter
        ' types outside 1–5 change nothing.
        If Sender Is cpc_MeterType Then
            'Kontrolle: Meter type of the field device
            Select Case cpc_MeterType.IntValue
                Case 1
                    cpc_FluidType.Range = "1,2,3"
                    cpc_PV.Locked = True
                    cpc_SV.Locked = True
                    cpc_TV.Range = "10,12"
                    cpc_QV.Range = "10,12"
                    ' For meter type 1 the measuring types depend on the fluid type: fluid 2
                    ' allows 1, 2 and 3, and any other fluid allows only 1 and 3.
                    If cpc_FluidType.IntValue = 2 Then
                        Select Case cpc_MeasuringType.IntValue
                            Case 4
                                cpc_MeasuringType.Range = "1,2,3"
                                cpc_MeasuringType.IntValue = 1
                            Case Else
                                cpc_MeasuringType.Range = "1,2,3"
                        End Select
                    Else
                        Select Case cpc_MeasuringType.IntValue
                            Case 2, 4
                                cpc_MeasuringType.Range = "1,3"
                                cpc_MeasuringType.IntValue = 1
                            Case Else
                                cpc_MeasuringType.Range = "1,3"
                        End Select
                    End If
                Case 2
                    ' Meter types 2 and 3 allow only fluid 1, and types 4 and 5 only fluid 2, so
                    ' both the range and the value are forced.
                    cpc_FluidType.Range = "1"
                    cpc_FluidType.IntValue = 1
                    cpc_PV.Locked = True
                    cpc_SV.Locked = True
                    cpc_TV.Range = "10,11,12"
                    cpc_QV.Range = "10,11,12"
                    Select Case cpc_MeasuringType.IntValue
                        Case 2, 4
                            cpc_MeasuringType.Range = "1,3"
                            cpc_MeasuringType.IntValue = 1
                        Case Else
                            cpc_MeasuringType.Range = "1,3"
                    End Select
                Case 3
                    cpc_FluidType.Range = "1"
                    cpc_FluidType.IntValue = 1
                    cpc_PV.Locked = False
                    cpc_SV.Locked = False
                    cpc_TV.Range = "10,11,12"
                    cpc_QV.Range = "10,11,12"
                    Select Case cpc_MeasuringType.IntValue
                        Case 2
                            cpc_MeasuringType.Range = "1,3"
                            cpc_MeasuringType.IntValue = 1
                        Case Else
                            cpc_MeasuringType.Range = "1,3"
                    End Select
                Case 4
                    cpc_FluidType.Range = "2"
                    cpc_FluidType.IntValue = 2
                    cpc_PV.Locked = True
                    cpc_SV.Locked = True
                    cpc_TV.Range = "10,11,12"
                    cpc_QV.Range = "10,11,12"
                    Select Case cpc_MeasuringType.IntValue
                        Case 4
                            cpc_MeasuringType.Range = "1,2,3"
                            cpc_MeasuringType.IntValue = 1
                        Case Else
                            cpc_MeasuringType.Range = "1,2,3"
                    End Select
                Case 5
                    cpc_FluidType.Range = "2"
                    cpc_FluidType.IntValue = 2
                    cpc_PV.Locked = True
                    cpc_SV.Locked = False
                    cpc_TV.Range = "8,10,11,12"
                    cpc_QV.Range = "8,10,11,12"
                    Select Case cpc_MeasuringType.IntValue
                        Case 4
                            cpc_MeasuringType.Range = "1,2,3"
                            cpc_MeasuringType.IntValue = 1
                        Case Else
                            cpc_MeasuringType.Range = "1,2,3"
                    End Select
            End Select
        ElseIf Sender Is cpc_FluidType Then
            'Kontrolle: Fluid Type
            If cpc_MeterType.IntValue = 1 Then
                ' Fluid type only matters for meter type 1, where it applies the same measuring
                ' type rules as the meter type 1 branch above.
                If cpc_FluidType.IntValue = 2 Then
                    Select Case cpc_MeasuringType.IntValue
                        Case 4
                            cpc_MeasuringType.Range = "1,2,3"
                            cpc_MeasuringType.IntValue = 1
                        Case Else
                            cpc_MeasuringType.Range = "1,2,3"
                    End Select
                Else
                    Select Case cpc_MeasuringType.IntValue
                        Case 2, 4
                            cpc_MeasuringType.Range = "1,3"
                            cpc_MeasuringType.IntValue = 1
                        Case Else
                            cpc_MeasuringType.Range = "1,3"
                    End Select
                End If
            End If
        ElseIf Sender Is cpc_MeasuringType Then
            'Kontrolle: Measuring type
            Select Case cpc_MeasuringType.IntValue
                ' The measuring type sets PV to the same code, and SV to the code plus 4 for 1–3
                ' or to 9 for 4. For example, measuring type 3 with meter type 3 gives PV range
                ' "3,4", SV range "7,9", PV 3 and SV 7. Meter type 5 additionally permits SV 8 and
                ' is tested on the string Value, while meter type 3 is tested on IntValue.
                Case 1
                    If cpc_MeterType.IntValue = 3 Then
                        cpc_PV.Range = "1,4"
                        cpc_SV.Range = "5,9"
                    Else
                        cpc_PV.Range = "1"
                        cpc_SV.Range = IIf(cpc_MeterType.Value = "5", "5,8", "5")
                    End If
                    cpc_PV.Value = "1"
                    cpc_SV.Value = "5"
                Case 2
                    cpc_PV.Range = "2"
                    cpc_PV.Value = "2"
                    cpc_SV.Range = IIf(cpc_MeterType.Value = "5", "6,8", "6")
                    cpc_SV.Value = "6"
                Case 3
                    If cpc_MeterType.IntValue = 3 Then
                        cpc_PV.Range = "3,4"
                        cpc_SV.Range = "7,9"
                    Else
                        cpc_PV.Range = "3"
                        cpc_SV.Range = IIf(cpc_MeterType.Value = "5", "7,8", "7")
                    End If
                    cpc_PV.Value = "3"
                    cpc_SV.Value = "7"
                Case 4
                    cpc_PV.Range = "4"
                    cpc_PV.Value = "4"
                    cpc_SV.Range = IIf(cpc_MeterType.Value = "5", "8,9", "9")
                    cpc_SV.Value = "9"
            End Select
            'Unter Prozessvariable
        ElseIf Sender Is cpc_PV Then
            ' The PV picks the unit argument and its table for the unit control, and the limits
            ' for both range values. The minimum may go from the LSL to the current full scale,
            ' and the full scale from the current minimum to the USL. Commas become dots in every
            ' bound, so "0,5" reads as "0.5". For a PV outside 1–4 both strings stay empty and are
            ' still assigned.
            Dim l_strMinMaxValue As String = ""
            Dim l_strMinMaxLSLUSL As String = ""
            Select Case cpc_PV.IntValue
                Case 1
                    cpc_Unit.FuncArg() = Me.FunctionArguments(OFFSET_VOLUME_FLOW_UNIT)
                    cpc_Unit.Edit = Me.FunctionArguments(OFFSET_VOLUME_FLOW_UNIT_TABLE).Value
                    l_strMinMaxValue = (Me.FunctionArguments(OFFSET_VOLUME_FLOW_LSL).Value.Replace(","c, "."c) & ".." & Me.cpc_FullScale.Value.Replace(","c, "."c))
                    l_strMinMaxLSLUSL = (Me.cpc_MinValue.Value.Replace(","c, "."c) & ".." & Me.FunctionArguments(OFFSET_VOLUME_FLOW_USL).Value.Replace(","c, "."c))

                Case 2
                    cpc_Unit.FuncArg() = Me.FunctionArguments(OFFSET_NORM_VOLUME_FLOW_UNIT)
                    cpc_Unit.Edit = Me.FunctionArguments(OFFSET_NORM_VOLUME_FLOW_UNIT_TABLE).Value
                    l_strMinMaxValue = (Me.FunctionArguments(OFFSET_NORM_VOLUME_FLOW_LSL).Value.Replace(","c, "."c) & ".." & Me.cpc_FullScale.Value.Replace(","c, "."c))
                    l_strMinMaxLSLUSL = (Me.cpc_MinValue.Value.Replace(","c, "."c) & ".." & Me.FunctionArguments(OFFSET_NORM_VOLUME_FLOW_USL).Value.Replace(","c, "."c))


                Case 3
                    cpc_Unit.FuncArg() = Me.FunctionArguments(OFFSET_MASS_FLOW_UNIT)
                    cpc_Unit.Edit = Me.FunctionArguments(OFFSET_MASS_FLOW_UNIT_TABLE).Value
                    l_strMinMaxValue = (Me.FunctionArguments(OFFSET_MASS_FLOW_LSL).Value.Replace(","c, "."c) & ".." & Me.cpc_FullScale.Value.Replace(","c, "."c))
                    l_strMinMaxLSLUSL = (Me.cpc_MinValue.Value.Replace(","c, "."c) & ".." & Me.FunctionArguments(OFFSET_MASS_FLOW_USL).Value.Replace(","c, "."c))


                Case 4
                    cpc_Unit.FuncArg() = Me.FunctionArguments(OFFSET_POWER_RATE_UNIT)
                    cpc_Unit.Edit = Me.FunctionArguments(OFFSET_POWER_RATE_UNIT_TABLE).Value
                    l_strMinMaxValue = (Me.FunctionArguments(OFFSET_POWER_RATE_LSL).Value.Replace(","c, "."c) & ".." & Me.cpc_FullScale.Value.Replace(","c, "."c))
                    l_strMinMaxLSLUSL = (Me.cpc_MinValue.Value.Replace(","c, "."c) & ".." & Me.FunctionArguments(OFFSET_POWER_RATE_USL).Value.Replace(","c, "."c))

            End Select
            ' Read after the rebinding above, so both range controls take the Proc of the newly
            ' bound unit argument.
            Me.cpc_MinValue.Unit = Me.cpc_Unit.Proc
            Me.cpc_FullScale.Unit = Me.cpc_Unit.Proc
            Me.cpc_MinValue.Range = l_strMinMaxValue
            Me.cpc_FullScale.Range = l_strMinMaxLSLUSL
        ElseIf Sender Is cpc_Unit Then
            ' Seven conversion arguments: unit table, unit, previous unit value, LSL and USL for
            ' the current PV, then upper and lower range value. For a PV outside 1–4 the first
            ' five stay Nothing.
            Dim l_arrArgs(6) As IKS.DTM.PrivateFunctions.IFunctionArgument
            Dim l_strRangeUSL As String = ""
            Dim l_strRangeLSL As String = ""
            cpc_MinValue.Unit = Me.cpc_Unit.Proc
            cpc_FullScale.Unit = Me.cpc_Unit.Proc
            ' The range values are written into their arguments before the conversion, so it works
            ' on what the controls show now.
            FunctionArguments(OFFSET_UPPER_RANGE_VALUE).Value = cpc_FullScale.Value
            FunctionArguments(OFFSET_LOWER_RANGE_VALUE).Value = cpc_MinValue.Value
            Select Case cpc_PV.IntValue
                Case 1
                    Me.FunctionArguments(OFFSET_VOLUME_FLOW_UNIT).Value = Me.cpc_Unit.Value
                    l_arrArgs(0) = Me.FunctionArguments(OFFSET_VOLUME_FLOW_UNIT_TABLE)
                    l_arrArgs(1) = Me.FunctionArguments(OFFSET_VOLUME_FLOW_UNIT)
                    l_arrArgs(2) = Me.FunctionArguments(OFFSET_VOLUME_FLOW_PREVIOUS_UNIT_VALUE)
                    l_arrArgs(3) = Me.FunctionArguments(OFFSET_VOLUME_FLOW_LSL)
                    l_arrArgs(4) = Me.FunctionArguments(OFFSET_VOLUME_FLOW_USL)
                Case 2
                    Me.FunctionArguments(OFFSET_NORM_VOLUME_FLOW_UNIT).Value = Me.cpc_Unit.Value
                    l_arrArgs(0) = Me.FunctionArguments(OFFSET_NORM_VOLUME_FLOW_UNIT_TABLE)
                    l_arrArgs(1) = Me.FunctionArguments(OFFSET_NORM_VOLUME_FLOW_UNIT)
                    l_arrArgs(2) = Me.FunctionArguments(OFFSET_NORM_VOLUME_FLOW_PREVIOUS_UNIT_VALUE)
                    l_arrArgs(3) = Me.FunctionArguments(OFFSET_NORM_VOLUME_FLOW_LSL)
                    l_arrArgs(4) = Me.FunctionArguments(OFFSET_NORM_VOLUME_FLOW_USL)
                Case 3
                    Me.FunctionArguments(OFFSET_MASS_FLOW_UNIT).Value = Me.cpc_Unit.Value
                    l_arrArgs(0) = Me.FunctionArguments(OFFSET_MASS_FLOW_UNIT_TABLE)
                    l_arrArgs(1) = Me.FunctionArguments(OFFSET_MASS_FLOW_UNIT)
                    l_arrArgs(2) = Me.FunctionArguments(OFFSET_MASS_FLOW_PREVIOUS_UNIT_VALUE)
                    l_arrArgs(3) = Me.FunctionArguments(OFFSET_MASS_FLOW_LSL)
                    l_arrArgs(4) = Me.FunctionArguments(OFFSET_MASS_FLOW_USL)
                Case 4
                    Me.FunctionArguments(OFFSET_POWER_RATE_UNIT).Value = Me.cpc_Unit.Value
                    l_arrArgs(0) = Me.FunctionArguments(OFFSET_POWER_RATE_UNIT_TABLE)
                    l_arrArgs(1) = Me.FunctionArguments(OFFSET_POWER_RATE_UNIT)
                    l_arrArgs(2) = Me.FunctionArguments(OFFSET_POWER_RATE_PREVIOUS_UNIT_VALUE)
                    l_arrArgs(3) = Me.FunctionArguments(OFFSET_POWER_RATE_LSL)
                    l_arrArgs(4) = Me.FunctionArguments(OFFSET_POWER_RATE_USL)
            End Select
            l_arrArgs(5) = Me.FunctionArguments(OFFSET_UPPER_RANGE_VALUE)
            l_arrArgs(6) = Me.FunctionArguments(OFFSET_LOWER_RANGE_VALUE)
            ' Range strings and control values are rebuilt afterwards from the arguments, so they
            ' use whatever values the conversion leaves there.
            JALDETO.Conversion.CUnitConversion.DoUnitConversion(l_arrArgs, Me.AppEnvironment)
            Select Case cpc_PV.IntValue
                Case 1
                    l_strRangeLSL = (Me.FunctionArguments(OFFSET_VOLUME_FLOW_LSL).Value.Replace(","c, "."c) & ".." & Me.FunctionArguments(OFFSET_UPPER_RANGE_VALUE).Value.Replace(","c, "."c))
                    l_strRangeUSL = (Me.FunctionArguments(OFFSET_LOWER_RANGE_VALUE).Value.Replace(","c, "."c) & ".." & Me.FunctionArguments(OFFSET_VOLUME_FLOW_USL).Value.Replace(","c, "."c))
                Case 2
                    l_strRangeLSL = (Me.FunctionArguments(OFFSET_NORM_VOLUME_FLOW_LSL).Value.Replace(","c, "."c) & ".." & Me.FunctionArguments(OFFSET_UPPER_RANGE_VALUE).Value.Replace(","c, "."c))
                    l_strRangeUSL = (Me.FunctionArguments(OFFSET_LOWER_RANGE_VALUE).Value.Replace(","c, "."c) & ".." & Me.FunctionArguments(OFFSET_NORM_VOLUME_FLOW_USL).Value.Replace(","c, "."c))
                Case 3
                    l_strRangeLSL = (Me.FunctionArguments(OFFSET_MASS_FLOW_LSL).Value.Replace(","c, "."c) & ".." & Me.FunctionArguments(OFFSET_UPPER_RANGE_VALUE).Value.Replace(","c, "."c))
                    l_strRangeUSL = (Me.FunctionArguments(OFFSET_LOWER_RANGE_VALUE).Value.Replace(","c, "."c) & ".." & Me.FunctionArguments(OFFSET_MASS_FLOW_USL).Value.Replace(","c, "."c))
                Case 4
                    l_strRangeLSL = (Me.FunctionArguments(OFFSET_POWER_RATE_LSL).Value.Replace(","c, "."c) & ".." & Me.FunctionArguments(OFFSET_UPPER_RANGE_VALUE).Value.Replace(","c, "."c))
                    l_strRangeUSL = (Me.FunctionArguments(OFFSET_LOWER_RANGE_VALUE).Value.Replace(","c, "."c) & ".." & Me.FunctionArguments(OFFSET_POWER_RATE_USL).Value.Replace(","c, "."c))
            End Select
            ' Ranges are set before values, so the converted values are assigned under limits
            ' already rebuilt. For example, with PV 1, LSL "0", USL "500", upper "120,5" and lower
            ' "10" give minimum range "0..120.5" and full scale range "10..500".
            cpc_MinValue.Range = l_strRangeLSL
            cpc_FullScale.Range = l_strRangeUSL
            cpc_FullScale.Value = Me.FunctionArguments(OFFSET_UPPER_RANGE_VALUE).Value
            cpc_MinValue.Value = Me.FunctionArguments(OFFSET_LOWER_RANGE_VALUE).Value
        ElseIf Sender Is cpc_FullScale Then
            ' A new full scale becomes the upper bound for the lower range value. For example, LSL
            ' "0" and full scale "150,5" give "0..150.5". Limits are chosen by PV, as in the PV
            ' and unit handlers.
            Dim l_strNewRange As String = ""
            Select Case cpc_PV.IntValue
                Case 1 : l_strNewRange = (Me.FunctionArguments(OFFSET_VOLUME_FLOW_LSL).Value.Replace(","c, "."c) & ".." & Me.cpc_FullScale.Value.Replace(","c, "."c))
                Case 2 : l_strNewRange = (Me.FunctionArguments(OFFSET_NORM_VOLUME_FLOW_LSL).Value.Replace(","c, "."c) & ".." & Me.cpc_FullScale.Value.Replace(","c, "."c))
                Case 3 : l_strNewRange = (Me.FunctionArguments(OFFSET_MASS_FLOW_LSL).Value.Replace(","c, "."c) & ".." & Me.cpc_FullScale.Value.Replace(","c, "."c))
                Case 4 : l_strNewRange = (Me.FunctionArguments(OFFSET_POWER_RATE_LSL).Value.Replace(","c, "."c) & ".." & Me.cpc_FullScale.Value.Replace(","c, "."c))
            End Select
            cpc_MinValue.Range = l_strNewRange
        ElseIf Sender Is cpc_MinValue Then
            ' Mirror of the full scale branch: the minimum becomes the lower bound of the full
            ' scale range. For example, minimum "2,5" and USL "300" give "2.5..300".
            Dim l_strNewRange As String = ""
            Select Case cpc_PV.IntValue
                Case 1 : l_strNewRange = (cpc_MinValue.Value.Replace(","c, "."c) & ".." & Me.FunctionArguments(OFFSET_VOLUME_FLOW_USL).Value.Replace(","c, "."c))
                Case 2 : l_strNewRange = (cpc_MinValue.Value.Replace(","c, "."c) & ".." & Me.FunctionArguments(OFFSET_NORM_VOLUME_FLOW_USL).Value.Replace(","c, "."c))
                Case 3 : l_strNewRange = (cpc_MinValue.Value.Replace(","c, "."c) & ".." & Me.FunctionArguments(OFFSET_MASS_FLOW_USL).Value.Replace(","c, "."c))
                Case 4 : l_strNewRange = (cpc_MinValue.Value.Replace(","c, "."c) & ".." & Me.FunctionArguments(OFFSET_POWER_RATE_USL).Value.Replace(","c, "."c))
            End Select
            cpc_FullScale.Range = l_strNewRange
        End If
    End Sub

    ''' <summary>
    ''' Label texts change only after initialization, but the locking below runs on every change.
    ''' Choosing upload locks meter and fluid type; choosing offline unlocks them for editing.
    ''' </summary>
    Private Sub rbn_PerformUpload_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbn_PerformUpload.CheckedChanged
        If m_InitializationFinalized Then
            lbl_Step2.Text = IIf(rbn_PerformUpload.Checked = True, Translator.GetEntry("InstallationWizardStep2_Text_1"), Translator.GetEntry("InstallationWizardStep2_Text_2"))
            lbl_Step7.Text = IIf(rbn_PerformUpload.Checked = True, Translator.GetEntry("InstallationWizardStep7_Text_1"), Translator.GetEntry("InstallationWizardStep7_Text_2"))
        End If

        If rbn_PerformUpload.Checked = True Then
            cpc_MeterType.Locked = True
            cpc_FluidType.Locked = True
        Else
            cpc_MeterType.Locked = False
            cpc_FluidType.Locked = False
        End If
    End Sub



    ''' <summary>
    ''' After an external data update, every control is rebound so it shows the new argument values.
    ''' The unit control follows the PV, as in the PV handler, so a PV outside 1–4 keeps its old
    ''' binding.
    ''' </summary>
    Private Sub CInstallationMethod_UpdateDataToExternalControlFinished() Handles Me.UpdateDataToExternalControlFinished
        Me.cpc_FullScale.FuncArg() = Me.FunctionArguments(OFFSET_UPPER_RANGE_VALUE)
        Me.cpc_MinValue.FuncArg() = Me.FunctionArguments(OFFSET_LOWER_RANGE_VALUE)
        Me.cpc_MeterType.FuncArg() = Me.FunctionArguments(OFFSET_METER_TYPE)
        Me.cpc_FluidType.FuncArg() = Me.FunctionArguments(OFFSET_FLUID_TYPE)
        Me.cpc_TAG.FuncArg() = Me.FunctionArguments(OFFSET_TAG)
        Me.cpc_MeasuringType.FuncArg() = Me.FunctionArguments(OFFSET_MEASURING_TYPE)
        ' The PV choice is read from the argument rather than from cpc_PV, since cpc_PV is rebound
        ' only further down.
        Select Case Me.FunctionArguments(OFFSET_PV_TRANS_VAR).IntValue
            Case 1
                Me.cpc_Unit.FuncArg() = Me.FunctionArguments(OFFSET_VOLUME_FLOW_UNIT)
                Me.cpc_Unit.Edit = Me.FunctionArguments(OFFSET_VOLUME_FLOW_UNIT_TABLE).Value
            Case 2
                Me.cpc_Unit.FuncArg() = Me.FunctionArguments(OFFSET_NORM_VOLUME_FLOW_UNIT)
                Me.cpc_Unit.Edit = Me.FunctionArguments(OFFSET_NORM_VOLUME_FLOW_UNIT_TABLE).Value
            Case 3
                Me.cpc_Unit.FuncArg() = Me.FunctionArguments(OFFSET_MASS_FLOW_UNIT)
                Me.cpc_Unit.Edit = Me.FunctionArguments(OFFSET_MASS_FLOW_UNIT_TABLE).Value
            Case 4
                Me.cpc_Unit.FuncArg() = Me.FunctionArguments(OFFSET_POWER_RATE_UNIT)
                Me.cpc_Unit.Edit = Me.FunctionArguments(OFFSET_POWER_RATE_UNIT_TABLE).Value
        End Select

        ' The four transfer variable controls are rebound last and get no new Edit table here.
        Me.cpc_PV.FuncArg() = Me.FunctionArguments(OFFSET_PV_TRANS_VAR)
        Me.cpc_SV.FuncArg() = Me.FunctionArguments(OFFSET_SV_TRANS_VAR)
        Me.cpc_TV.FuncArg() = Me.FunctionArguments(OFFSET_TV_TRANS_VAR)
        Me.cpc_QV.FuncArg() = Me.FunctionArguments(OFFSET_QV_TRANS_VAR)
    End Sub

    ''' <summary>
    ''' Raised after the device transactions finish. The whole device is read back, and
    ''' SetProgressBarValue re-enables the form at 100. Unlike in state 2, the progress panel is not
    ''' shown here.
    ''' </summary>
    Private Sub CInstallationMethod_CommTransactionsFinished() Handles Me.CommTransactionsFinished
        Me.Enabled = False

        Me.AppEnvironment.Communication.readCompleteDeviceAsync(New ProgressDelegate(AddressOf Me.SetProgressBarValue))
    End Sub

    ''' <summary>
    ''' Only reports the error; the form stays enabled and the wizard state is not changed.
    ''' </summary>
    Private Sub CInstallationMethod_CommTransactionsFinishedWithError(ByVal a_args As IKS.DTM.PrivateFunctions.ICommunicationItemEventArgs) Handles Me.CommTransactionsFinishedWithError
        Me.AppEnvironment.ShowMessage(Translator.GetEntry("msg_DownloadError"), Translator.GetEntry("cap_DownloadError"), MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
    End Sub

End Class
