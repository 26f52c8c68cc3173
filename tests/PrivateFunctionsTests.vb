Imports FieldDevice
Imports IKS.DTM.PrivateFunctions
Imports PrFunc_ha45de01

''' <summary>The framework's part in the tests: records the messages and answers them.</summary>
Public Class TestEnvironment
    Implements IAppEnvironment

    ''' <summary>
    ''' CurrentAction returns this value. Tests set it to DOWNLOAD to reach the checks that only act
    ''' during a download; the default NONE leaves them passive.
    ''' </summary>
    Public Property Action As TCurrentAction = TCurrentAction.NONE
    ''' <summary>
    ''' Communication hands this out, so it stays Nothing until a test assigns a device. The
    ''' disabled-button test depends on that.
    ''' </summary>
    Public Property Device As CFieldDevice
    ''' <summary>
    ''' Every ShowMessage call returns this answer. Tests set Yes or No to choose how a confirmation
    ''' question is answered.
    ''' </summary>
    Public Property Answer As DialogResult = DialogResult.OK
    ''' <summary>Each message as "caption: text".</summary>
    Public ReadOnly Property Messages As New List(Of String)

    ''' <summary>
    ''' Fixed to "en", which is why the asserted message texts are in English.
    ''' </summary>
    Public ReadOnly Property Language As String Implements IAppEnvironment.Language
        Get
            Return "en"
        End Get
    End Property

    Public ReadOnly Property CurrentAction As TCurrentAction Implements IAppEnvironment.CurrentAction
        Get
            Return Action
        End Get
    End Property

    Public ReadOnly Property Communication As JALDETO.Communication.IDeviceCommunication Implements IAppEnvironment.Communication
        Get
            Return Device
        End Get
    End Property

    ''' <summary>
    ''' No window is ever shown. Buttons, icon and default button are ignored, and only caption and
    ''' text are kept, in call order.
    ''' </summary>
    Public Function ShowMessage(ByVal a_Text As String, ByVal a_Caption As String, ByVal a_Buttons As MessageBoxButtons, ByVal a_Icon As MessageBoxIcon, ByVal a_DefaultButton As MessageBoxDefaultButton) As DialogResult Implements IAppEnvironment.ShowMessage
        Messages.Add(a_Caption & ": " & a_Text)
        Return Answer
    End Function

    ''' <summary>Arguments from "name=value" words.</summary>
    Public Shared Function Args(ByVal ParamArray a_Words() As String) As IFunctionArgument()
        ' The name is the text before the first "=" and the value is everything after it. So
        ' "Password=" gives Password with an empty value, "Range=3..7" keeps "3..7", and "a=b=c"
        ' gives a with "b=c".
        Return Array.ConvertAll(a_Words, Function(w) DirectCast(New CFunctionArgument(w.Split("="c)(0), w.Substring(w.IndexOf("="c) + 1)), IFunctionArgument))
    End Function
End Class

Public Class SetWriteProtectionTests
    Private ReadOnly m_Env As New TestEnvironment
    ''' <summary>
    ''' The tests read WriteProtection back through index 2, so the order of these words matters.
    ''' </summary>
    Private ReadOnly m_Args() As IFunctionArgument = TestEnvironment.Args("WriteProtectionMode=0", "Password=", "WriteProtection=0")

    ''' <summary>
    ''' The device has to be assigned before the function builds the dialog. A dialog made without
    ''' one starts with disabled buttons.
    ''' </summary>
    Private Function Open() As CSetPassword
        ' The device is built from the same arguments and given password "1234", which therefore
        ' counts as the correct password in these tests.
        m_Env.Device = New CFieldDevice(m_Args) With {.Password = "1234"}
        Return DirectCast(Cha45de01_FunctionCalls.SetWriteProtection(m_Args, m_Env), CSetPassword)
    End Function

    ''' <summary>
    ''' The password is typed first because the click handler reads it from the text box. The hidden
    ''' OnClick then raises the click as a user press would.
    ''' </summary>
    Private Shared Sub Press(ByVal a_Dialog As CSetPassword, ByVal a_Button As Button, ByVal a_Password As String)
        a_Dialog.tbx_Password.Text = a_Password
        CallHidden(a_Button, "OnClick", EventArgs.Empty)
    End Sub

    <Fact>
    Public Sub SetAndResetWithThePasswordAreReadBackAndReported()
        Dim l_Dialog As CSetPassword = Open()
        Assert.Equal("Set", l_Dialog.btn_Set.Text)
        ' With the right password, Set writes "1" both to the device value and to the caller's
        ' argument.
        Press(l_Dialog, l_Dialog.btn_Set, "1234")
        Assert.Equal("1", m_Env.Device.Values("WriteProtection"))
        Assert.Equal("1", m_Args(2).Value)
        ' Reset turns the argument back to "0". Each successful press adds exactly one Information
        ' message, in order.
        Press(l_Dialog, l_Dialog.btn_Reset, "1234")
        Assert.Equal("0", m_Args(2).Value)
        Assert.Equal({"Information: Write protection has been set.", "Information: Write protection has been reset."}, m_Env.Messages)
    End Sub

    <Fact>
    Public Sub WrongPasswordIsReportedOncePerPressAndChangesNothing()
        Dim l_Dialog As CSetPassword = Open()
        Press(l_Dialog, l_Dialog.btn_Set, "9999")
        ' Each press with a wrong password reports once, and the device value stays "0".
        Press(l_Dialog, l_Dialog.btn_Set, "9999")
        Assert.Equal("0", m_Env.Device.Values("WriteProtection"))
        Assert.Equal({"Information: The password is invalid.", "Information: The password is invalid."}, m_Env.Messages)
    End Sub

    <Fact>
    Public Sub AProtectionThatDoesNotChangeIsReportedAsNotSet()
        Dim l_Dialog As CSetPassword = Open()
        ' Pointing the device at another protection variable leaves the "WriteProtection" value
        ' unchanged after a correct Set, and the dialog reports that as a failure.
        m_Env.Device.ProtectionVariable = "Elsewhere"
        Press(l_Dialog, l_Dialog.btn_Set, "1234")
        Assert.Equal({"Information: Write protection could not be set."}, m_Env.Messages)
    End Sub

    <Fact>
    Public Sub WithoutDeviceTheButtonsAreDisabled()
        ' This call runs while m_Env.Device is still Nothing.
        Dim l_Dialog As CSetPassword = DirectCast(Cha45de01_FunctionCalls.SetWriteProtection(m_Args, m_Env), CSetPassword)
        Assert.False(l_Dialog.btn_Set.Enabled)
        Assert.False(l_Dialog.btn_Reset.Enabled)
        m_Env.Device = New CFieldDevice(m_Args)
        ' After a device is assigned, this refresh re-enables Set.
        l_Dialog.UpdateDataToExternalControl()
        Assert.True(l_Dialog.btn_Set.Enabled)
    End Sub
End Class

Public Class SetServicePasswordTests
    Private ReadOnly m_Env As New TestEnvironment
    ''' <summary>
    ''' The single Unlock argument at index 0 receives 1 for a valid password and 0 for an invalid
    ''' one.
    ''' </summary>
    Private ReadOnly m_Args() As IFunctionArgument = TestEnvironment.Args("Unlock=1")

    <Fact>
    Public Sub AnyLetterCaseUnlocksAndAWrongPasswordLocks()
        Dim l_Dialog As CServicePassword = DirectCast(Cha45de01_FunctionCalls.SetServicePassword(m_Args, m_Env), CServicePassword)
        Dim l_HandedBack As Integer = 0
        ' Counts the UpdateData events so the test can check that a valid password raises exactly
        ' one.
        AddHandler l_Dialog.UpdateData, Sub(a) l_HandedBack += 1
        Assert.Equal("Apply", l_Dialog.btn_ApplyPasswd.Text)
        ' "cDf" is accepted even though its letter case is mixed. The text box is cleared after
        ' both a valid and an invalid entry.
        l_Dialog.tbx_ServicePassword.Text = "cDf"
        CallHidden(l_Dialog.btn_ApplyPasswd, "OnClick", EventArgs.Empty)
        Assert.Equal(1, m_Args(0).IntValue)
        Assert.Equal(1, l_HandedBack)
        Assert.Equal("", l_Dialog.tbx_ServicePassword.Text)
        ' "CDX" is rejected and sets Unlock back to 0.
        l_Dialog.tbx_ServicePassword.Text = "CDX"
        CallHidden(l_Dialog.btn_ApplyPasswd, "OnClick", EventArgs.Empty)
        Assert.Equal(0, m_Args(0).IntValue)
        Assert.Equal("", l_Dialog.tbx_ServicePassword.Text)
        Assert.Equal({"Service available: The service functions are now available.", "Invalid service password: The service password is invalid."}, m_Env.Messages)
    End Sub
End Class

Public Class CheckFunctionsTests
    Private ReadOnly m_Env As New TestEnvironment

    <Fact>
    Public Sub WriteProtectionMsgBoxStopsOnlyAProtectedDownload()
        ' Outside a download the check returns True and shows nothing, even with WP=1.
        Assert.True(Cha45de01_FunctionCalls.WriteProtectionMsgBox(TestEnvironment.Args("WP=1", "Ignore=0"), m_Env))
        m_Env.Action = TCurrentAction.DOWNLOAD
        Assert.True(Cha45de01_FunctionCalls.WriteProtectionMsgBox(TestEnvironment.Args("WP=1", "Ignore=1"), m_Env))
        Assert.True(Cha45de01_FunctionCalls.WriteProtectionMsgBox(TestEnvironment.Args("WP=0", "Ignore=0"), m_Env))
        ' Only a download with WP=1 and Ignore=0 returns False, and it shows the single message
        ' asserted next.
        Assert.False(Cha45de01_FunctionCalls.WriteProtectionMsgBox(TestEnvironment.Args("WP=1", "Ignore=0"), m_Env))
        Assert.Equal({"Device write protected: The device is write protected. The download is not possible."}, m_Env.Messages)
    End Sub

    <Theory>
    <InlineData(1, 1, 5)>
    <InlineData(2, 2, 6)>
    <InlineData(3, 3, 7)>
    <InlineData(4, 4, 9)>
    <InlineData(5, 0, 0)>
    Public Sub SetPvSvDefValSetsThePairOfTheMeasuringType(ByVal a_Type As Integer, ByVal a_PV As Integer, ByVal a_SV As Integer)
        ' Type2 receives a copy of Type, and the call returns True for every row. For example,
        ' Type 4 gives PV 4 and SV 9, while Type 5 leaves both at 0.
        Dim l_Args() As IFunctionArgument = TestEnvironment.Args("Type=" & a_Type, "PV=0", "SV=0", "Type2=0")
        Assert.True(Cha45de01_FunctionCalls.SetPvSvDefVal(l_Args, m_Env))
        Assert.Equal({a_PV, a_SV, a_Type}, {l_Args(1).IntValue, l_Args(2).IntValue, l_Args(3).IntValue})
    End Sub

    <Theory>
    <InlineData(False, "1", "1", DialogResult.No, True, 0)>
    <InlineData(True, "1", "1", DialogResult.No, True, 0)>
    <InlineData(True, "2", "1", DialogResult.No, False, 1)>
    <InlineData(True, "1", "2", DialogResult.Yes, True, 1)>
    Public Sub CheckDeviceVariantAsksOnlyOnAMismatchInADownload(ByVal a_Download As Boolean, ByVal a_First As String, ByVal a_Second As String, ByVal a_Answer As DialogResult, ByVal a_Result As Boolean, ByVal a_Messages As Integer)
        m_Env.Action = If(a_Download, TCurrentAction.DOWNLOAD, TCurrentAction.NONE)
        m_Env.Answer = a_Answer
        ' A differs from B in one row and C differs from D in another. Outside a download, or when
        ' both pairs match, the result is True with no question asked. On a mismatch one question
        ' is asked, and answering Yes returns True.
        Assert.Equal(a_Result, Cha45de01_FunctionCalls.CheckDeviceVariant(TestEnvironment.Args("A=" & a_First, "B=1", "C=" & a_Second, "D=1"), m_Env))
        Assert.Equal(a_Messages, m_Env.Messages.Count)
    End Sub

    <Theory>
    <InlineData("3", True)>
    <InlineData("7", True)>
    <InlineData("2", False)>
    <InlineData("8", False)>
    Public Sub CheckDeviceVersionAcceptsTheBoundsInclusive(ByVal a_Version As String, ByVal a_Result As Boolean)
        ' "3..7" includes both ends: 3 and 7 pass silently, while 2 and 8 fail with one message
        ' each.
        Assert.Equal(a_Result, Cha45de01_FunctionCalls.CheckDeviceVersion(TestEnvironment.Args("Version=" & a_Version, "Range=3..7"), m_Env))
        Assert.Equal(If(a_Result, 0, 1), m_Env.Messages.Count)
    End Sub

    <Fact>
    Public Sub CheckDeviceVersionReportsAMalformedRange()
        ' A range without ".." returns False and is reported as an exception message.
        Assert.False(Cha45de01_FunctionCalls.CheckDeviceVersion(TestEnvironment.Args("Version=3", "Range=3"), m_Env))
        Assert.Equal({"Exception occured: An exception occured during call of CheckDeviceVersion."}, m_Env.Messages)
    End Sub

    <Fact>
    Public Sub MeasurementValuesNeedAnUpload()
        ' Uploaded=1 passes silently, and Uploaded=0 fails with one message.
        Assert.True(Cha45de01_FunctionCalls.MeasurementValuesAllowed(TestEnvironment.Args("Uploaded=1"), m_Env))
        Assert.False(Cha45de01_FunctionCalls.MeasurementValuesAllowed(TestEnvironment.Args("Uploaded=0"), m_Env))
        Assert.Equal({"Upload required: Please perform an upload from the device first to show the measurement values."}, m_Env.Messages)
    End Sub

    <Fact>
    Public Sub DeviceValidationNamesManufacturerOrDeviceType()
        ' Only Value changes between the calls, from "17" to "18", and that turns the result
        ' False.
        Dim l_Id As New CFunctionArgument("Manufacturer", "17", "17")
        Assert.True(Cha45de01_FunctionCalls.DeviceValidation({l_Id, New CFunctionArgument("Kind", "0")}, m_Env))
        l_Id.Value = "18"
        Assert.False(Cha45de01_FunctionCalls.DeviceValidation({l_Id, New CFunctionArgument("Kind", "0")}, m_Env))
        ' With the same failing value, Kind 0 produces the manufacturer message and Kind 1 the
        ' device type message.
        Assert.False(Cha45de01_FunctionCalls.DeviceValidation({l_Id, New CFunctionArgument("Kind", "1")}, m_Env))
        Assert.Equal({"Invalid manufacturer: The manufacturer of the device does not match this DTM.", "Invalid device type: The device type of the device does not match this DTM."}, m_Env.Messages)
    End Sub
End Class
