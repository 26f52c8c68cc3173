''' <summary>
''' Sets or clears a password-based write protection on a device through the communication layer.
''' Each button writes a mode value ("1" to set, "0" to reset) and the typed password as arguments 0
''' and 1. When that write finishes, the completion handler reads argument 2 back from the device.
''' When the read finishes, it reports whether the device status matches the requested mode. The Set
''' and Reset buttons are enabled only while a communication object exists.
''' </summary>
Public Class CSetPassword
    Inherits JALDETO.GUI.CJaldetoAuxPrivateGUIComm

#Region " Windows Form Designer generated code "

    Public Sub New(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment)

        MyBase.New(a_args, a_env)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        MyInitialize()

    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

#End Region

    ''' <summary>
    ''' True when the last request was Set and False when it was Reset; it decides which status
    ''' value counts as success once argument 2 has been read back.
    ''' </summary>
    Private m_SetPassword As Boolean
    ''' <summary>
    ''' Tells the completion handler whether the finished transaction was the write (False) or the
    ''' follow-up read of argument 2 (True); each button click clears it.
    ''' </summary>
    Private m_ReadPasswordMode As Boolean
    ''' <summary>
    ''' Keeps the invalid-password message to one per click, even if several failing transactions
    ''' report the error.
    ''' </summary>
    Private m_InvalidPasswordDlgShown As Boolean

    Private Sub MyInitialize()
        '-------------------------------------------------------------------------------------------
        '
        '   Initialisierung der Datentypen
        '   
        '
        '-------------------------------------------------------------------------------------------

        Translator.AddDictionaryFile("PrFunc_ha45de01")
        Panel1.BackColor = JALDETO.GUI.CStyleGuideColors.COLOR_BACK_ORIENTATION
        Panel2.BackColor = JALDETO.GUI.CStyleGuideColors.COLOR_BACK_ORIENTATION
        btn_Set.BackColor = JALDETO.GUI.CStyleGuideColors.COLOR_BTN_UNPRESSED
        btn_Reset.BackColor = JALDETO.GUI.CStyleGuideColors.COLOR_BTN_UNPRESSED


        Translator.RegisterCtrl(cap_SetPasswordMethod)
        Translator.RegisterCtrl(lbl_Password)
        Translator.RegisterCtrl(btn_Set)
        Translator.RegisterCtrl(btn_Reset)


        ' Without a communication object nothing can be written, so both buttons stay disabled;
        ' this check is repeated after each external control update.
        If ICommunication Is Nothing Then
            btn_Set.Enabled = False
            btn_Reset.Enabled = False
        Else
            btn_Set.Enabled = True
            btn_Reset.Enabled = True
        End If

        SetLanguage(AppEnvironment.Language)

    End Sub

    Private Sub btn_Set_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Set.Click
        FunctionArguments(0).Value() = "1"
        FunctionArguments(1).Value() = tbx_Password.Text

        m_ReadPasswordMode = False
        m_SetPassword = True
        m_InvalidPasswordDlgShown = False

        WriteToDevice(New IKS.DTM.PrivateFunctions.IFunctionArgument() {FunctionArguments(0), FunctionArguments(1)})
    End Sub

    Private Sub btn_Reset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Reset.Click
        FunctionArguments(0).Value() = "0"
        FunctionArguments(1).Value() = tbx_Password.Text

        m_ReadPasswordMode = False
        m_SetPassword = False
        m_InvalidPasswordDlgShown = False

        WriteToDevice(New IKS.DTM.PrivateFunctions.IFunctionArgument() {FunctionArguments(0), FunctionArguments(1)})
    End Sub


    ''' <summary>
    ''' Runs twice per click: first after the write, which starts the read of argument 2, and then
    ''' after that read, which shows the result.
    ''' </summary>
    Private Sub CSetPassword_CommTransactionsFinished() Handles Me.CommTransactionsFinished
        If m_ReadPasswordMode = True Then
            If m_SetPassword Then
                ' A Set request succeeds only if the device now reports "1"; any other value means
                ' protection was not set.
                If FunctionArguments(2).Value = "1" Then
                    AppEnvironment.ShowMessage(Translator.GetEntry("msg_WriteProtectionSet"), "Information", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Else
                    AppEnvironment.ShowMessage(Translator.GetEntry("msg_WriteProtectionNotSet"), "Information", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                End If

            Else
                ' A Reset request succeeds only if the device now reports "0".
                If FunctionArguments(2).Value = "0" Then
                    AppEnvironment.ShowMessage(Translator.GetEntry("msg_WriteProtectionReset"), "Information", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Else
                    AppEnvironment.ShowMessage(Translator.GetEntry("msg_WriteProtectionNotReset"), "Information", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                End If

            End If
            RaiseUpdateDataEvent()
        Else
            ' The flag stays True after the result is shown until the next click sets it back to
            ' False.
            m_ReadPasswordMode = True
            ReadFromDevice(FunctionArguments(2))
        End If
    End Sub

    Private Sub CSetPassword_CommTransactionsFinishedWithError(ByVal a_args As IKS.DTM.PrivateFunctions.ICommunicationItemEventArgs) Handles MyBase.CommTransactionsFinishedWithError
        ' Only a first response code of 2 triggers the message, and only if it has not already
        ' been shown for this click.
        If a_args.ResponseCode(0) = 2 And Not m_InvalidPasswordDlgShown Then
            AppEnvironment.ShowMessage(Translator.GetEntry("msg_InvalidPassword"), "Information", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            m_InvalidPasswordDlgShown = True
        End If
    End Sub

    Private Sub CSetPassword_UpdateDataToExternalControlFinished() Handles MyBase.UpdateDataToExternalControlFinished

        If ICommunication Is Nothing Then
            btn_Set.Enabled = False
            btn_Reset.Enabled = False
        Else
            btn_Set.Enabled = True
            btn_Reset.Enabled = True
        End If
    End Sub
End Class
