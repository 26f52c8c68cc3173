''' <summary>
''' Checks the typed service password and stores the result in FunctionArguments(0): 1 unlocks the
''' maintenance values, 0 keeps them locked.
''' </summary>
Public Class CServicePassword
    Inherits JALDETO.GUI.CJaldetoAuxPrivateGUI

    Private m_MaintenanceWindowLocked As Boolean



    Private Const SERVICE_PASSWORD As String = "CDF"

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Sub New(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment)

        MyBase.New(a_args, a_env)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        MyInitialize()


    End Sub

    Private Sub MyInitialize()

        ' Parameter FunctionArguments[0].Value:
        ' 0 = Funktion aufgerufen (Login) aus Öffne FE Database, 
        ' 1 = Inbetriebnahme (Setup), 
        ' 2 = Maintenance
        ' wenn 1 oder 2 dann ist die "Lock"-Funktion gegeben !!

        If Me.FunctionArguments(0).IntValue = 0 Then
            m_MaintenanceWindowLocked = True
        Else
            m_MaintenanceWindowLocked = False
        End If

        Me.Translator.AddDictionaryFile("PrFunc_ha45de01")
        ' The dictionary must be added first, because SetLanguage looks up its captions in it.
        SetLanguage(AppEnvironment.Language)

        Panel1.BackColor = JALDETO.GUI.CStyleGuideColors.COLOR_NAVIGATION
        Panel2.BackColor = JALDETO.GUI.CStyleGuideColors.COLOR_NAVIGATION

    End Sub

    Public Overrides Sub SetLanguage(ByVal a_strLanguage As String)
        MyBase.SetLanguage(a_strLanguage)
        lbl_ServicePassword.Text = Translator.GetEntry("cap_ServicePassword")
        lbl_ServicePassword2.Text = Translator.GetEntry("cap_ServicePassword")
        btn_ApplyPasswd.Text = Translator.GetEntry("btn_ApplyPasswd")

    End Sub

    Private Sub btn_ApplyPasswd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ApplyPasswd.Click

        ' The input is upper-cased before comparing, so any letter case matches; the constant must
        ' stay upper-case, or no input can ever match. Input is limited to 6 characters.
        If tbx_ServicePassword.Text.ToUpper = SERVICE_PASSWORD Then

            ' Setze Flag zur Aufhebung der Sperrung und
            ' aktualisiere Preview Panel
            '

            FunctionArguments(0).IntValue = 1

            ' The box is cleared on both outcomes so the typed password does not stay in the
            ' field.
            tbx_ServicePassword.Text = ""

            ' aktualisieren des Previewpanels
            Me.RaiseUpdateDataEvent()

            ' The preview is refreshed before this message, so it already shows the unlocked state
            ' while the dialog waits.
            AppEnvironment.ShowMessage(Translator.GetEntry("msg_ServiceAvailable"), _
                                                    Translator.GetEntry("cap_ServiceAvailable"), _
                                                    Windows.Forms.MessageBoxButtons.OK, _
                                                    Windows.Forms.MessageBoxIcon.Information, _
                                                    Windows.Forms.MessageBoxDefaultButton.Button1)

        Else

            ' Setze Flag zur Aufrecht erhaltung der Sperrung
            ' der Maintenance Werte
            '

            FunctionArguments(0).IntValue = 0

            AppEnvironment.ShowMessage(Translator.GetEntry("msg_InvServicePwd"), _
                                                    Translator.GetEntry("cap_InvServicePwd"), _
                                                    Windows.Forms.MessageBoxButtons.OK, _
                                                    Windows.Forms.MessageBoxIcon.Information, _
                                                    Windows.Forms.MessageBoxDefaultButton.Button1)

            tbx_ServicePassword.Text = ""

        End If


    End Sub

End Class
