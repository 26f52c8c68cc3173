' Stand-in for the DTM framework's GUI classes (JALDETO.GUI): the dictionary translator and the base
' controls of private functions and step methods.
Imports IKS.DTM.PrivateFunctions
Imports JALDETO.Communication
Imports JALDETO.GUI.Controls

Namespace JALDETO.GUI

    ''' <summary>
    ''' Keeps the style colours, a translator and the base controls of private functions and step
    ''' methods. The translator reads "key=text" dictionary files beside the program, in the
    ''' requested language or else English, and SetLanguage applies the texts to the registered
    ''' labels, buttons and parameter controls. The base control holds the arguments and environment
    ''' it was built with and gives the arguments back through UpdateData. The communication control
    ''' sends reads and writes through the environment's connection, then raises
    ''' CommTransactionsFinished when every response code is 0 and CommTransactionsFinishedWithError
    ''' otherwise. The step-method control docks a progress bar whose Next and Back buttons move
    ''' State, where Next past the last step returns to 0, and then calls StateChanged with the
    ''' pressed button.
    ''' </summary>
    Public NotInheritable Class CStyleGuideColors
        Public Shared ReadOnly COLOR_BACK_ORIENTATION As Color = Color.FromArgb(204, 224, 245)
        Public Shared ReadOnly COLOR_BTN_UNPRESSED As Color = Color.FromArgb(230, 241, 250)
        Public Shared ReadOnly COLOR_NAVIGATION As Color = Color.FromArgb(230, 241, 250)
    End Class

    ''' <summary>
    ''' Reads dictionaries, files "name.language.txt" of "key=text" lines beside the program, in the
    ''' environment's language or else English, and puts their texts on the registered controls.
    ''' </summary>
    Public Class CJaldetoPrivateGUITranslator
        Private Const FALLBACK_LANGUAGE As String = "en"
        Private ReadOnly m_Env As IAppEnvironment
        Private ReadOnly m_Files As New List(Of String)
        Private ReadOnly m_Entries As New Dictionary(Of String, String)
        Private ReadOnly m_Controls As New List(Of Control)

        ''' <summary>a_Translate reads the dictionary at once in the environment's language.</summary>
        Public Sub New(ByVal a_Env As IAppEnvironment, Optional ByVal a_DictionaryFile As String = Nothing, Optional ByVal a_Translate As Boolean = False)
            m_Env = a_Env
            If a_DictionaryFile IsNot Nothing Then AddDictionaryFile(a_DictionaryFile)
            If a_Translate Then RunTranslation(a_Env.Language)
        End Sub

        Public Sub AddDictionaryFile(ByVal a_Name As String)
            If Not m_Files.Contains(a_Name) Then m_Files.Add(a_Name)
        End Sub

        Public Sub RunTranslation(ByVal a_Language As String)
            m_Entries.Clear()
            For Each l_Name As String In m_Files
                Dim l_Path As String = DictionaryPath(l_Name, a_Language)
                If l_Path Is Nothing Then l_Path = DictionaryPath(l_Name, FALLBACK_LANGUAGE)
                If l_Path Is Nothing Then Continue For
                For Each l_Line As String In IO.File.ReadAllLines(l_Path)
                    Dim l_Pos As Integer = l_Line.IndexOf("="c)
                    If l_Pos > 0 AndAlso Not l_Line.StartsWith("#") Then m_Entries(l_Line.Substring(0, l_Pos).Trim()) = l_Line.Substring(l_Pos + 1).Replace("\n", vbCrLf)
                Next
            Next
        End Sub

        Private Shared Function DictionaryPath(ByVal a_Name As String, ByVal a_Language As String) As String
            Dim l_Path As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, a_Name & "." & a_Language & ".txt")
            Return If(IO.File.Exists(l_Path), l_Path, Nothing)
        End Function

        ''' <summary>The text of a key; the key itself where the dictionary has none.</summary>
        Public Function GetEntry(ByVal a_Key As String) As String
            Dim l_Text As String = Nothing
            If a_Key IsNot Nothing AndAlso m_Entries.TryGetValue(a_Key, l_Text) Then Return l_Text
            Return a_Key
        End Function

        Public Sub RegisterCtrl(ByVal a_Control As Control)
            m_Controls.Add(a_Control)
        End Sub

        ''' <summary>Reads the dictionaries in a language and puts the texts on the registered controls.</summary>
        Public Sub SetLanguage(ByVal a_Language As String)
            RunTranslation(a_Language)
            For Each l_Control As Control In m_Controls
                If TypeOf l_Control Is CJaldetoLabel Then
                    Dim l_Label As CJaldetoLabel = DirectCast(l_Control, CJaldetoLabel)
                    l_Label.Text = GetEntry(If(String.IsNullOrEmpty(l_Label.TranslatorKey), l_Label.Caption, l_Label.TranslatorKey))
                ElseIf TypeOf l_Control Is CJaldetoButton Then
                    Dim l_Button As CJaldetoButton = DirectCast(l_Control, CJaldetoButton)
                    If Not String.IsNullOrEmpty(l_Button.TranslatorKey) Then l_Button.Text = GetEntry(l_Button.TranslatorKey)
                ElseIf TypeOf l_Control Is CParameterControl Then
                    DirectCast(l_Control, CParameterControl).CaptionText = GetEntry(DirectCast(l_Control, CParameterControl).Caption)
                End If
            Next
        End Sub
    End Class

    ''' <summary>Base of the controls that private functions return.</summary>
    Public Class CJaldetoAuxPrivateGUI
        Inherits UserControl
        Implements IExternGUIControl

        Private ReadOnly m_Args() As IFunctionArgument
        Private ReadOnly m_Env As IAppEnvironment
        Private ReadOnly m_Translator As CJaldetoPrivateGUITranslator

        Public Event UpdateData(ByVal a_args() As IFunctionArgument) Implements IExternGUIControl.UpdateData
        ''' <summary>Raised when the framework has handed new data to the control.</summary>
        Public Event UpdateDataToExternalControlFinished()

        Public Property ShowErrorDlg As Boolean = True
        ''' <summary>The dictionary key of the control's title.</summary>
        Public Property TranslatorKey As String = ""

        Public Sub New()
        End Sub

        Public Sub New(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
            m_Args = a_args
            m_Env = a_env
            m_Translator = New CJaldetoPrivateGUITranslator(a_env)
        End Sub

        Public ReadOnly Property FunctionArguments() As IFunctionArgument()
            Get
                Return m_Args
            End Get
        End Property

        Public ReadOnly Property AppEnvironment() As IAppEnvironment
            Get
                Return m_Env
            End Get
        End Property

        Public ReadOnly Property Translator() As CJaldetoPrivateGUITranslator
            Get
                Return m_Translator
            End Get
        End Property

        Public Overridable Sub SetLanguage(ByVal a_strLanguage As String) Implements IExternGUIControl.SetLanguage
            If m_Translator IsNot Nothing Then m_Translator.SetLanguage(a_strLanguage)
        End Sub

        Public Overridable Function Close() As Boolean Implements IExternGUIControl.Close
            Return True
        End Function

        ''' <summary>Hands the arguments back to the framework.</summary>
        Protected Sub RaiseUpdateDataEvent()
            RaiseEvent UpdateData(m_Args)
        End Sub

        Public Sub UpdateDataToExternalControl() Implements IExternGUIControl.UpdateDataToExternalControl
            RaiseEvent UpdateDataToExternalControlFinished()
        End Sub
    End Class

    ''' <summary>A private-function control that reads and writes the device.</summary>
    Public Class CJaldetoAuxPrivateGUIComm
        Inherits CJaldetoAuxPrivateGUI

        Public Event CommTransactionsFinished()
        Public Event CommTransactionsFinishedWithError(ByVal a_args As ICommunicationItemEventArgs)

        Public Sub New()
        End Sub

        Public Sub New(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
            MyBase.New(a_args, a_env)
        End Sub

        ''' <summary>The environment's connection to the device, or Nothing.</summary>
        Public ReadOnly Property ICommunication() As IDeviceCommunication
            Get
                If AppEnvironment Is Nothing Then Return Nothing
                Return AppEnvironment.Communication
            End Get
        End Property

        Public Sub WriteToDevice(ByVal a_args() As IFunctionArgument)
            Finish(ICommunication.Write(a_args))
        End Sub

        Public Sub ReadFromDevice(ByVal ParamArray a_args() As IFunctionArgument)
            Finish(ICommunication.Read(a_args))
        End Sub

        Private Sub Finish(ByVal a_Codes() As Integer)
            If Array.TrueForAll(a_Codes, Function(c) c = 0) Then
                RaiseEvent CommTransactionsFinished()
            Else
                RaiseEvent CommTransactionsFinishedWithError(New CCommunicationItemEventArgs(a_Codes))
            End If
        End Sub
    End Class

    ''' <summary>
    ''' A step method: the navigation bar's Next and Back move State and call StateChanged with the
    ''' pressed button; Next on the last step goes to state 0, the finish.
    ''' </summary>
    Public Class CJaldetoAuxGUIMethod
        Inherits CJaldetoAuxPrivateGUIComm

        Protected WithEvents CJaldetoProgressBar1 As New CJaldetoProgressBar
        Private m_State As Integer = 0

        Public Sub New()
            MyBase.New()
            AddProgressBar()
        End Sub

        Public Sub New(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
            MyBase.New(a_args, a_env)
            AddProgressBar()
        End Sub

        Private Sub AddProgressBar()
            CJaldetoProgressBar1.Dock = DockStyle.Bottom
            Controls.Add(CJaldetoProgressBar1)
            AddHandler CJaldetoProgressBar1.NextButton.Click, AddressOf NextButton_Click
            AddHandler CJaldetoProgressBar1.BackButton.Click, AddressOf BackButton_Click
            State = 0
        End Sub

        Public Property Steps() As Integer
            Get
                Return CJaldetoProgressBar1.Steps
            End Get
            Set(ByVal value As Integer)
                CJaldetoProgressBar1.Steps = value
            End Set
        End Property

        ''' <summary>The current step; setting it moves there without calling StateChanged.</summary>
        Public Property State() As Integer
            Get
                Return m_State
            End Get
            Set(ByVal value As Integer)
                m_State = value
                CJaldetoProgressBar1.Value = value
                CJaldetoProgressBar1.BackButton.Enabled = value > 0
            End Set
        End Property

        Protected Overridable Sub StateChanged(ByVal sender As CJaldetoButton, ByVal NewState As Integer)
        End Sub

        Private Sub NextButton_Click(ByVal sender As Object, ByVal e As EventArgs)
            State = If(m_State >= Steps, 0, m_State + 1)
            StateChanged(CJaldetoProgressBar1.NextButton, m_State)
        End Sub

        Private Sub BackButton_Click(ByVal sender As Object, ByVal e As EventArgs)
            If m_State > 0 Then
                State = m_State - 1
                StateChanged(CJaldetoProgressBar1.BackButton, m_State)
            End If
        End Sub
    End Class

End Namespace
