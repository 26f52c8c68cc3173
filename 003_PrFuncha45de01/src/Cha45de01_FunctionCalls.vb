' Shared entry points that each take an argument array and the application environment, and either
' build a dialog control or check values and return True to continue or False to stop. The control
' builders wrap a constructor call and, on an exception, show a generic error and return Nothing.
' The checks build a localized translator on demand and show its text in a message box before
' rejecting. The meaning of each argument depends on its position in the array, and the methods
' share no state.
Imports IKS.DTM.PrivateFunctions
Imports System.Windows.Forms

Public Class Cha45de01_FunctionCalls
	Public Shared Function SetWriteProtection(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As IExternGUIControl
		Try
			' Assigning to the function name sets the return value, so a constructor that throws
			' leaves the caller with Nothing after the error message.
			SetWriteProtection = New CSetPassword(a_args, a_env)
		Catch exc As Exception
			a_env.ShowMessage("An exception occured during call of CSetPassword.", "Exception occured", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
			Return Nothing
		End Try
	End Function

	Public Shared Function WriteProtectionMsgBox(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
		Try
			' RunTranslation has to run before any GetEntry call so the entries come back in the
			' environment's language.
			Dim localizedText As New JALDETO.GUI.CJaldetoPrivateGUITranslator(a_env, "PrFunc_ha45de01", False)
			localizedText.RunTranslation(a_env.Language)
			' Displayed in case of download
			If a_args(1).IntValue = 1 Then
				Return True
			End If
			' The message appears only during a download when the first argument is 1, and that
			' download is then refused. VB's And evaluates both sides.
			If (a_env.CurrentAction = TCurrentAction.DOWNLOAD) And (a_args(0).IntValue = 1) Then
				a_env.ShowMessage(localizedText.GetEntry("msg_DeviceWriteProtected"), localizedText.GetEntry("cap_DeviceWriteProtected"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
				Return False
			End If
			Return True
		Catch exc As Exception
			' After the message the function ends without a Return, so it gives its default value,
			' False.
			a_env.ShowMessage("An exception occured during call of WriteProtectionMsgBox", "Exception occured", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
		End Try
	End Function

	Public Shared Function InstallationSetup(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As IExternGUIControl
		Try
			InstallationSetup = New CInstallationMethod(a_args, a_env)
		Catch exc As Exception
			a_env.ShowMessage("An exception occured during call of CInstallationMethod.", "Exception occured", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
			Return Nothing
		End Try
	End Function

	Public Shared Function SetPvSvDefVal(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
		' Maps a selector from 1 to 4 onto a pair of values, e.g. 3 gives 3 and 7, and 4 gives 4
		' and 9. Any other selector leaves the second and third arguments unchanged.
		Select Case a_args(0).IntValue
			Case 1
				a_args(1).IntValue = 1
				a_args(2).IntValue = 5
			Case 2
				a_args(1).IntValue = 2
				a_args(2).IntValue = 6
			Case 3
				a_args(1).IntValue = 3
				a_args(2).IntValue = 7
			Case 4
				a_args(1).IntValue = 4
				a_args(2).IntValue = 9
		End Select

           ' The fourth argument always receives the selector's raw value, whether or not a case
           ' matched.
           a_args(3).Value = a_args(0).Value
           Return True
	End Function

	Public Shared Function SetServicePassword(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As IExternGUIControl
		Try
			SetServicePassword = New CServicePassword(a_args, a_env)
		Catch exc As Exception
			a_env.ShowMessage("An exception occured during call of CServicePassword.", "Exception occured", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
			Return Nothing
		End Try
	End Function

	' This function checks the device variant of the file and the device variant of the opened DTM
	Public Shared Function CheckDeviceVariant(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
		If a_env.CurrentAction = TCurrentAction.DOWNLOAD Then
			Dim localizedText As New JALDETO.GUI.CJaldetoPrivateGUITranslator(a_env, "PrFunc_ha45de01", False)
			localizedText.RunTranslation(a_env.Language)

			' A mismatch in either pair prompts the user, e.g. arguments 2, 2, 5 and 6. Because
			' the default button is No, confirming without a choice returns False and stops the
			' download.
			If Not (a_args(0).IntValue = a_args(1).IntValue) Or Not (a_args(2).IntValue = a_args(3).IntValue) Then
				If a_env.ShowMessage(localizedText.GetEntry("msg_InvalidDeviceVariant"), localizedText.GetEntry("cap_InvalidDeviceVariant"), MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
					Return True
				Else
					Return False
				End If
			End If

               Return True
           Else

               ' Outside a download nothing is compared, so every other action passes.
               Return True
           End If
	End Function

	Public Shared Function CheckDeviceVersion(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
		Try
			' The range arrives as "low..high", e.g. "3..7", which gives minVersion = 3 and
			' maxVersion = 7. Both bounds are inclusive. A missing bound or a non-numeric bound
			' throws, which goes to the Catch.
			Dim minVersion As Integer = Integer.Parse(a_args(1).Value.Replace("..", "|").Split("|"c)(0))
			Dim maxVersion As Integer = Integer.Parse(a_args(1).Value.Replace("..", "|").Split("|"c)(1))
			' With "3..7", versions 3 through 7 pass and a version of 8 is rejected with an error.
			If (a_args(0).IntValue < minVersion) Or (a_args(0).IntValue > maxVersion) Then
				Dim localizedText As New JALDETO.GUI.CJaldetoPrivateGUITranslator(a_env, "PrFunc_ha45de01", False)
				localizedText.RunTranslation(a_env.Language)
				a_env.ShowMessage(localizedText.GetEntry("msg_InvalidVersion"), localizedText.GetEntry("cap_InvalidVersion"), MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
				Return False
			Else
				Return True
			End If
		Catch exc As Exception
			' The missing Return gives the default False, so a malformed range blocks the action
			' just as an out-of-range version does.
			a_env.ShowMessage("An exception occured during call of CheckDeviceVersion.", "Exception occured", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
		End Try
	End Function

	Public Shared Function MeasurementValuesAllowed(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
		' Only 0 blocks the action and asks for an upload first, and any other value allows it.
		If a_args(0).IntValue = 0 Then
			Dim localizedText As New JALDETO.GUI.CJaldetoPrivateGUITranslator(a_env, "PrFunc_ha45de01", False)
			localizedText.RunTranslation(a_env.Language)
			a_env.ShowMessage(localizedText.GetEntry("msg_PerformUpload"), localizedText.GetEntry("cap_PerformUpload"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
			Return False
		Else
			Return True
		End If
	End Function

       Public Shared Function DeviceValidation(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
           Dim deviceIsValid As Boolean = True
           ' The translator is built even when the device passes, and its entries are used only in
           ' the failure branch.
           Dim localizedText As New JALDETO.GUI.CJaldetoPrivateGUITranslator(a_env, "PrFunc_ha45de01", False)
           localizedText.RunTranslation(a_env.Language)

           ' Any difference from the argument's default value marks the device invalid. The second
           ' argument picks the text: 0 selects the manufacturer message, and anything else
           ' selects the device-type message.
           If Not a_args(0).Value = a_args(0).DefaultValue Then

               deviceIsValid = False
               ' IIf evaluates both branches and returns an Object, which is converted to String
               ' here.
               Dim capEntry As String = IIf(a_args(1).IntValue = 0, "cap_InvalidManufacturer", "cap_InvalidDeviceType")
               Dim mesEntry As String = IIf(a_args(1).IntValue = 0, "msg_InvalidManufacturer", "msg_InvalidDeviceType")
               a_env.ShowMessage(localizedText.GetEntry(mesEntry), localizedText.GetEntry(capEntry), MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

           End If
           Return deviceIsValid
       End Function
   End Class
