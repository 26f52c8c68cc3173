<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CInstallationMethod
    Inherits JALDETO.GUI.CJaldetoAuxGUIMethod

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CInstallationMethod))
        Me.pnl_Step0 = New System.Windows.Forms.Panel
        Me.lbl_Step0 = New System.Windows.Forms.Label
        Me.pnl_Step1 = New System.Windows.Forms.Panel
        Me.rbn_OfflineConfig = New System.Windows.Forms.RadioButton
        Me.rbn_PerformUpload = New System.Windows.Forms.RadioButton
        Me.lbl_Step1 = New System.Windows.Forms.Label
        Me.pnl_Step3 = New System.Windows.Forms.Panel
        Me.cpc_TAG = New JALDETO.GUI.Controls.CParameterControl
        Me.lbl_Step3 = New System.Windows.Forms.Label
        Me.pnl_Step2 = New System.Windows.Forms.Panel
        Me.cpc_FluidType = New JALDETO.GUI.Controls.CParameterControl
        Me.cpc_MeterType = New JALDETO.GUI.Controls.CParameterControl
        Me.lbl_Step2 = New System.Windows.Forms.Label
        Me.pnl_Step4 = New System.Windows.Forms.Panel
        Me.lbl_Step4 = New System.Windows.Forms.Label
        Me.cpc_MeasuringType = New JALDETO.GUI.Controls.CParameterControl
        Me.pnl_Step5 = New System.Windows.Forms.Panel
        Me.lbl_Step5 = New System.Windows.Forms.Label
        Me.cpc_Unit = New JALDETO.GUI.Controls.CParameterControl
        Me.cpc_MinValue = New JALDETO.GUI.Controls.CParameterControl
        Me.cpc_FullScale = New JALDETO.GUI.Controls.CParameterControl
        Me.pnl_Step6 = New System.Windows.Forms.Panel
        Me.cpc_QV = New JALDETO.GUI.Controls.CParameterControl
        Me.cpc_TV = New JALDETO.GUI.Controls.CParameterControl
        Me.cpc_SV = New JALDETO.GUI.Controls.CParameterControl
        Me.cpc_PV = New JALDETO.GUI.Controls.CParameterControl
        Me.lbl_Step6 = New System.Windows.Forms.Label
        Me.pnl_PerformUpload = New System.Windows.Forms.Panel
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.lbl_PerformUpload = New System.Windows.Forms.Label
        Me.pnl_Step7 = New System.Windows.Forms.Panel
        Me.lbl_Step7 = New System.Windows.Forms.Label
        Me.pnl_Step0.SuspendLayout()
        Me.pnl_Step1.SuspendLayout()
        Me.pnl_Step3.SuspendLayout()
        Me.pnl_Step2.SuspendLayout()
        Me.pnl_Step4.SuspendLayout()
        Me.pnl_Step5.SuspendLayout()
        Me.pnl_Step6.SuspendLayout()
        Me.pnl_PerformUpload.SuspendLayout()
        Me.pnl_Step7.SuspendLayout()
        Me.SuspendLayout()
        '
        'CJaldetoProgressBar1
        '
        Me.CJaldetoProgressBar1.Steps = 7
        '
        'pnl_Step0
        '
        Me.pnl_Step0.Controls.Add(Me.lbl_Step0)
        resources.ApplyResources(Me.pnl_Step0, "pnl_Step0")
        Me.pnl_Step0.Name = "pnl_Step0"
        '
        'lbl_Step0
        '
        resources.ApplyResources(Me.lbl_Step0, "lbl_Step0")
        Me.lbl_Step0.Name = "lbl_Step0"
        '
        'pnl_Step1
        '
        Me.pnl_Step1.Controls.Add(Me.rbn_OfflineConfig)
        Me.pnl_Step1.Controls.Add(Me.rbn_PerformUpload)
        Me.pnl_Step1.Controls.Add(Me.lbl_Step1)
        resources.ApplyResources(Me.pnl_Step1, "pnl_Step1")
        Me.pnl_Step1.Name = "pnl_Step1"
        '
        'rbn_OfflineConfig
        '
        resources.ApplyResources(Me.rbn_OfflineConfig, "rbn_OfflineConfig")
        Me.rbn_OfflineConfig.Name = "rbn_OfflineConfig"
        '
        'rbn_PerformUpload
        '
        Me.rbn_PerformUpload.Checked = True
        resources.ApplyResources(Me.rbn_PerformUpload, "rbn_PerformUpload")
        Me.rbn_PerformUpload.Name = "rbn_PerformUpload"
        Me.rbn_PerformUpload.TabStop = True
        '
        'lbl_Step1
        '
        resources.ApplyResources(Me.lbl_Step1, "lbl_Step1")
        Me.lbl_Step1.Name = "lbl_Step1"
        '
        'pnl_Step3
        '
        Me.pnl_Step3.Controls.Add(Me.cpc_TAG)
        Me.pnl_Step3.Controls.Add(Me.lbl_Step3)
        resources.ApplyResources(Me.pnl_Step3, "pnl_Step3")
        Me.pnl_Step3.Name = "pnl_Step3"
        '
        'cpc_TAG
        '
        Me.cpc_TAG.Caption = "PAR_TAG"
        Me.cpc_TAG.ControlType = JALDETO.GUI.Controls.CParameterControl.e_ParamType.eString
        Me.cpc_TAG.Conversion = 1
        Me.cpc_TAG.Edit = ""
        resources.ApplyResources(Me.cpc_TAG, "cpc_TAG")
        Me.cpc_TAG.Name = "cpc_TAG"
        Me.cpc_TAG.Splitter1Pos = 31
        Me.cpc_TAG.Splitter2Pos = 14
        Me.cpc_TAG.StringLength = 8
        Me.cpc_TAG.Unit = "Unit"
        '
        'lbl_Step3
        '
        resources.ApplyResources(Me.lbl_Step3, "lbl_Step3")
        Me.lbl_Step3.Name = "lbl_Step3"
        '
        'pnl_Step2
        '
        Me.pnl_Step2.Controls.Add(Me.cpc_FluidType)
        Me.pnl_Step2.Controls.Add(Me.cpc_MeterType)
        Me.pnl_Step2.Controls.Add(Me.lbl_Step2)
        resources.ApplyResources(Me.pnl_Step2, "pnl_Step2")
        Me.pnl_Step2.Name = "pnl_Step2"
        '
        'cpc_FluidType
        '
        Me.cpc_FluidType.Caption = "PAR_Fluid_Type"
        Me.cpc_FluidType.ControlType = JALDETO.GUI.Controls.CParameterControl.e_ParamType.eEnumeration
        Me.cpc_FluidType.Conversion = 1
        Me.cpc_FluidType.Edit = ""
        resources.ApplyResources(Me.cpc_FluidType, "cpc_FluidType")
        Me.cpc_FluidType.Name = "cpc_FluidType"
        Me.cpc_FluidType.Splitter1Pos = 31
        Me.cpc_FluidType.Splitter2Pos = 14
        Me.cpc_FluidType.StringLength = System.Int32.MaxValue
        Me.cpc_FluidType.Unit = "Unit"
        '
        'cpc_MeterType
        '
        Me.cpc_MeterType.Caption = "PAR_meter_type_of_the_field_device"
        Me.cpc_MeterType.ControlType = JALDETO.GUI.Controls.CParameterControl.e_ParamType.eEnumeration
        Me.cpc_MeterType.Conversion = 1
        Me.cpc_MeterType.Edit = ""
        resources.ApplyResources(Me.cpc_MeterType, "cpc_MeterType")
        Me.cpc_MeterType.Name = "cpc_MeterType"
        Me.cpc_MeterType.Splitter1Pos = 31
        Me.cpc_MeterType.Splitter2Pos = 14
        Me.cpc_MeterType.StringLength = System.Int32.MaxValue
        Me.cpc_MeterType.Unit = "Unit"
        '
        'lbl_Step2
        '
        resources.ApplyResources(Me.lbl_Step2, "lbl_Step2")
        Me.lbl_Step2.Name = "lbl_Step2"
        '
        'pnl_Step4
        '
        Me.pnl_Step4.Controls.Add(Me.lbl_Step4)
        Me.pnl_Step4.Controls.Add(Me.cpc_MeasuringType)
        resources.ApplyResources(Me.pnl_Step4, "pnl_Step4")
        Me.pnl_Step4.Name = "pnl_Step4"
        '
        'lbl_Step4
        '
        resources.ApplyResources(Me.lbl_Step4, "lbl_Step4")
        Me.lbl_Step4.Name = "lbl_Step4"
        '
        'cpc_MeasuringType
        '
        Me.cpc_MeasuringType.Caption = "Parameter Name"
        Me.cpc_MeasuringType.ControlType = JALDETO.GUI.Controls.CParameterControl.e_ParamType.eEnumeration
        Me.cpc_MeasuringType.Conversion = 1
        Me.cpc_MeasuringType.Edit = ""
        resources.ApplyResources(Me.cpc_MeasuringType, "cpc_MeasuringType")
        Me.cpc_MeasuringType.Name = "cpc_MeasuringType"
        Me.cpc_MeasuringType.Splitter1Pos = 31
        Me.cpc_MeasuringType.Splitter2Pos = 14
        Me.cpc_MeasuringType.StringLength = System.Int32.MaxValue
        Me.cpc_MeasuringType.Unit = "Unit"
        '
        'pnl_Step5
        '
        Me.pnl_Step5.Controls.Add(Me.lbl_Step5)
        Me.pnl_Step5.Controls.Add(Me.cpc_Unit)
        Me.pnl_Step5.Controls.Add(Me.cpc_MinValue)
        Me.pnl_Step5.Controls.Add(Me.cpc_FullScale)
        resources.ApplyResources(Me.pnl_Step5, "pnl_Step5")
        Me.pnl_Step5.Name = "pnl_Step5"
        '
        'lbl_Step5
        '
        resources.ApplyResources(Me.lbl_Step5, "lbl_Step5")
        Me.lbl_Step5.Name = "lbl_Step5"
        '
        'cpc_Unit
        '
        Me.cpc_Unit.Caption = "Parameter Name"
        Me.cpc_Unit.ControlType = JALDETO.GUI.Controls.CParameterControl.e_ParamType.eEnumeration
        Me.cpc_Unit.Conversion = 1
        Me.cpc_Unit.Edit = ""
        resources.ApplyResources(Me.cpc_Unit, "cpc_Unit")
        Me.cpc_Unit.Name = "cpc_Unit"
        Me.cpc_Unit.Splitter1Pos = 31
        Me.cpc_Unit.Splitter2Pos = 14
        Me.cpc_Unit.StringLength = System.Int32.MaxValue
        Me.cpc_Unit.Unit = "Unit"
        '
        'cpc_MinValue
        '
        Me.cpc_MinValue.Caption = "Parameter Name"
        Me.cpc_MinValue.ControlType = JALDETO.GUI.Controls.CParameterControl.e_ParamType.eFloat
        Me.cpc_MinValue.Conversion = 1
        Me.cpc_MinValue.Edit = ""
        resources.ApplyResources(Me.cpc_MinValue, "cpc_MinValue")
        Me.cpc_MinValue.Name = "cpc_MinValue"
        Me.cpc_MinValue.Splitter1Pos = 31
        Me.cpc_MinValue.Splitter2Pos = 14
        Me.cpc_MinValue.StringLength = System.Int32.MaxValue
        Me.cpc_MinValue.Unit = "Unit"
        '
        'cpc_FullScale
        '
        Me.cpc_FullScale.Caption = "Parameter Name"
        Me.cpc_FullScale.ControlType = JALDETO.GUI.Controls.CParameterControl.e_ParamType.eFloat
        Me.cpc_FullScale.Conversion = 1
        Me.cpc_FullScale.Edit = ""
        resources.ApplyResources(Me.cpc_FullScale, "cpc_FullScale")
        Me.cpc_FullScale.Name = "cpc_FullScale"
        Me.cpc_FullScale.Splitter1Pos = 31
        Me.cpc_FullScale.Splitter2Pos = 14
        Me.cpc_FullScale.StringLength = System.Int32.MaxValue
        Me.cpc_FullScale.Unit = "Unit"
        '
        'pnl_Step6
        '
        Me.pnl_Step6.Controls.Add(Me.cpc_QV)
        Me.pnl_Step6.Controls.Add(Me.cpc_TV)
        Me.pnl_Step6.Controls.Add(Me.cpc_SV)
        Me.pnl_Step6.Controls.Add(Me.cpc_PV)
        Me.pnl_Step6.Controls.Add(Me.lbl_Step6)
        resources.ApplyResources(Me.pnl_Step6, "pnl_Step6")
        Me.pnl_Step6.Name = "pnl_Step6"
        '
        'cpc_QV
        '
        Me.cpc_QV.Caption = "Parameter Name"
        Me.cpc_QV.ControlType = JALDETO.GUI.Controls.CParameterControl.e_ParamType.eEnumeration
        Me.cpc_QV.Conversion = 1
        Me.cpc_QV.Edit = ""
        resources.ApplyResources(Me.cpc_QV, "cpc_QV")
        Me.cpc_QV.Name = "cpc_QV"
        Me.cpc_QV.Splitter1Pos = 31
        Me.cpc_QV.Splitter2Pos = 14
        Me.cpc_QV.StringLength = System.Int32.MaxValue
        Me.cpc_QV.Unit = "Unit"
        '
        'cpc_TV
        '
        Me.cpc_TV.Caption = "Parameter Name"
        Me.cpc_TV.ControlType = JALDETO.GUI.Controls.CParameterControl.e_ParamType.eEnumeration
        Me.cpc_TV.Conversion = 1
        Me.cpc_TV.Edit = ""
        resources.ApplyResources(Me.cpc_TV, "cpc_TV")
        Me.cpc_TV.Name = "cpc_TV"
        Me.cpc_TV.Splitter1Pos = 31
        Me.cpc_TV.Splitter2Pos = 14
        Me.cpc_TV.StringLength = System.Int32.MaxValue
        Me.cpc_TV.Unit = "Unit"
        '
        'cpc_SV
        '
        Me.cpc_SV.Caption = "Parameter Name"
        Me.cpc_SV.ControlType = JALDETO.GUI.Controls.CParameterControl.e_ParamType.eEnumeration
        Me.cpc_SV.Conversion = 1
        Me.cpc_SV.Edit = ""
        resources.ApplyResources(Me.cpc_SV, "cpc_SV")
        Me.cpc_SV.Name = "cpc_SV"
        Me.cpc_SV.Splitter1Pos = 31
        Me.cpc_SV.Splitter2Pos = 14
        Me.cpc_SV.StringLength = System.Int32.MaxValue
        Me.cpc_SV.Unit = "Unit"
        '
        'cpc_PV
        '
        Me.cpc_PV.Caption = "Parameter Name"
        Me.cpc_PV.ControlType = JALDETO.GUI.Controls.CParameterControl.e_ParamType.eEnumeration
        Me.cpc_PV.Conversion = 1
        Me.cpc_PV.Edit = ""
        resources.ApplyResources(Me.cpc_PV, "cpc_PV")
        Me.cpc_PV.Name = "cpc_PV"
        Me.cpc_PV.Splitter1Pos = 31
        Me.cpc_PV.Splitter2Pos = 14
        Me.cpc_PV.StringLength = System.Int32.MaxValue
        Me.cpc_PV.Unit = "Unit"
        '
        'lbl_Step6
        '
        resources.ApplyResources(Me.lbl_Step6, "lbl_Step6")
        Me.lbl_Step6.Name = "lbl_Step6"
        '
        'pnl_PerformUpload
        '
        Me.pnl_PerformUpload.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl_PerformUpload.Controls.Add(Me.ProgressBar1)
        Me.pnl_PerformUpload.Controls.Add(Me.lbl_PerformUpload)
        resources.ApplyResources(Me.pnl_PerformUpload, "pnl_PerformUpload")
        Me.pnl_PerformUpload.Name = "pnl_PerformUpload"
        '
        'ProgressBar1
        '
        resources.ApplyResources(Me.ProgressBar1, "ProgressBar1")
        Me.ProgressBar1.Name = "ProgressBar1"
        '
        'lbl_PerformUpload
        '
        resources.ApplyResources(Me.lbl_PerformUpload, "lbl_PerformUpload")
        Me.lbl_PerformUpload.Name = "lbl_PerformUpload"
        '
        'pnl_Step7
        '
        Me.pnl_Step7.Controls.Add(Me.lbl_Step7)
        resources.ApplyResources(Me.pnl_Step7, "pnl_Step7")
        Me.pnl_Step7.Name = "pnl_Step7"
        '
        'lbl_Step7
        '
        resources.ApplyResources(Me.lbl_Step7, "lbl_Step7")
        Me.lbl_Step7.Name = "lbl_Step7"
        '
        'CInstallationMethod
        '
        Me.Controls.Add(Me.pnl_Step6)
        Me.Controls.Add(Me.pnl_Step5)
        Me.Controls.Add(Me.pnl_Step2)
        Me.Controls.Add(Me.pnl_Step4)
        Me.Controls.Add(Me.pnl_Step3)
        Me.Controls.Add(Me.pnl_PerformUpload)
        Me.Controls.Add(Me.pnl_Step7)
        Me.Controls.Add(Me.pnl_Step1)
        Me.Controls.Add(Me.pnl_Step0)
        Me.Name = "CInstallationMethod"
        Me.ShowErrorDlg = False
        Me.Steps = 7
        Me.TranslatorKey = "cap_InstallationSetup"
        Me.Controls.SetChildIndex(Me.pnl_Step0, 0)
        Me.Controls.SetChildIndex(Me.pnl_Step1, 0)
        Me.Controls.SetChildIndex(Me.CJaldetoProgressBar1, 0)
        Me.Controls.SetChildIndex(Me.pnl_Step7, 0)
        Me.Controls.SetChildIndex(Me.pnl_PerformUpload, 0)
        Me.Controls.SetChildIndex(Me.pnl_Step3, 0)
        Me.Controls.SetChildIndex(Me.pnl_Step4, 0)
        Me.Controls.SetChildIndex(Me.pnl_Step2, 0)
        Me.Controls.SetChildIndex(Me.pnl_Step5, 0)
        Me.Controls.SetChildIndex(Me.pnl_Step6, 0)
        Me.pnl_Step0.ResumeLayout(False)
        Me.pnl_Step1.ResumeLayout(False)
        Me.pnl_Step3.ResumeLayout(False)
        Me.pnl_Step2.ResumeLayout(False)
        Me.pnl_Step4.ResumeLayout(False)
        Me.pnl_Step5.ResumeLayout(False)
        Me.pnl_Step6.ResumeLayout(False)
        Me.pnl_PerformUpload.ResumeLayout(False)
        Me.pnl_Step7.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pnl_Step0 As System.Windows.Forms.Panel
    Friend WithEvents lbl_Step0 As System.Windows.Forms.Label
    Friend WithEvents pnl_Step1 As System.Windows.Forms.Panel
    Friend WithEvents lbl_Step1 As System.Windows.Forms.Label
    Friend WithEvents rbn_PerformUpload As System.Windows.Forms.RadioButton
    Friend WithEvents rbn_OfflineConfig As System.Windows.Forms.RadioButton
    Friend WithEvents cpc_TAG As JALDETO.GUI.Controls.CParameterControl
    Friend WithEvents pnl_Step3 As System.Windows.Forms.Panel
    Friend WithEvents lbl_Step3 As System.Windows.Forms.Label
    Friend WithEvents pnl_Step2 As System.Windows.Forms.Panel
    Friend WithEvents lbl_Step2 As System.Windows.Forms.Label
    Friend WithEvents cpc_MeterType As JALDETO.GUI.Controls.CParameterControl
    Friend WithEvents cpc_FluidType As JALDETO.GUI.Controls.CParameterControl
    Friend WithEvents pnl_Step4 As System.Windows.Forms.Panel
    Friend WithEvents lbl_Step4 As System.Windows.Forms.Label
    Friend WithEvents cpc_MeasuringType As JALDETO.GUI.Controls.CParameterControl
    Friend WithEvents lbl_Step5 As System.Windows.Forms.Label
    Friend WithEvents pnl_Step5 As System.Windows.Forms.Panel
    Friend WithEvents cpc_MinValue As JALDETO.GUI.Controls.CParameterControl
    Friend WithEvents cpc_FullScale As JALDETO.GUI.Controls.CParameterControl
    Friend WithEvents cpc_Unit As JALDETO.GUI.Controls.CParameterControl
    Friend WithEvents pnl_Step6 As System.Windows.Forms.Panel
    Friend WithEvents lbl_Step6 As System.Windows.Forms.Label
    Friend WithEvents cpc_PV As JALDETO.GUI.Controls.CParameterControl
    Friend WithEvents cpc_SV As JALDETO.GUI.Controls.CParameterControl
    Friend WithEvents cpc_TV As JALDETO.GUI.Controls.CParameterControl
    Friend WithEvents cpc_QV As JALDETO.GUI.Controls.CParameterControl
    Friend WithEvents pnl_PerformUpload As System.Windows.Forms.Panel
    Friend WithEvents lbl_PerformUpload As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents lbl_Step7 As System.Windows.Forms.Label
    Friend WithEvents pnl_Step7 As System.Windows.Forms.Panel
End Class
