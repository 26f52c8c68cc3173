' Example host: does the part of the FDT frame and of the DTM framework, and no more.
'   FrameHost dtm                    creates the DTM by ProgId, shows its About box and its GUI control
'   FrameHost register | unregister  runs the COM registration functions and prints the driver entry
'   FrameHost <FunctionName> [options] [name=value ...] [file]
'                                    calls a private function with arguments, prints the result and the
'                                    arguments; a returned control is shown in a window until closed
' Options: --language=xx, --download (the current action is a download), --no-device,
' --device-password=text. name.default=value sets an argument's default; device.name=value gives the
' device a value of its own. A file holds the same words, one a line ('#' starts a comment).
Imports IKS.DTM.PrivateFunctions
Imports JALDETO.GUI
Imports Microsoft.Win32
Imports FieldDevice

''' <summary>
''' Hands the called private function the language, the current action and the device chosen on the
''' command line. All three are fixed at construction and only read back.
''' </summary>
Public Class HostEnvironment
    Implements IAppEnvironment

    Private ReadOnly m_Language As String
    Private ReadOnly m_Action As TCurrentAction
    Private ReadOnly m_Device As CFieldDevice

    Public Sub New(ByVal a_Language As String, ByVal a_Action As TCurrentAction, ByVal a_Device As CFieldDevice)
        m_Language = a_Language
        m_Action = a_Action
        m_Device = a_Device
    End Sub

    Public ReadOnly Property Language As String Implements IAppEnvironment.Language
        Get
            Return m_Language
        End Get
    End Property

    Public ReadOnly Property CurrentAction As TCurrentAction Implements IAppEnvironment.CurrentAction
        Get
            Return m_Action
        End Get
    End Property

    ''' <summary>
    ''' Returns the field device itself as the communication object. Under --no-device that device
    ''' stays Nothing, so the function gets Nothing here.
    ''' </summary>
    Public ReadOnly Property Communication As JALDETO.Communication.IDeviceCommunication Implements IAppEnvironment.Communication
        Get
            Return m_Device
        End Get
    End Property

    ''' <summary>Shows a message box and prints caption, text and the answer.</summary>
    Public Function ShowMessage(ByVal a_Text As String, ByVal a_Caption As String, ByVal a_Buttons As MessageBoxButtons, ByVal a_Icon As MessageBoxIcon, ByVal a_DefaultButton As MessageBoxDefaultButton) As DialogResult Implements IAppEnvironment.ShowMessage
        ' The text is printed before the modal box opens, so the console keeps a record of the
        ' prompt even while the box waits for an answer.
        Console.WriteLine("Message [{0}]: {1}", a_Caption, a_Text)
        Dim l_Answer As DialogResult = MessageBox.Show(a_Text, a_Caption, a_Buttons, a_Icon, a_DefaultButton)
        Console.WriteLine("Answer: {0}", l_Answer)
        Return l_Answer
    End Function
End Class

Public Module Program

    ''' <summary>
    ''' Returns 2 for a missing command or an unknown function name and 0 otherwise. An exception
    ''' thrown inside an invoked function is not caught here and reaches the caller wrapped in a
    ''' TargetInvocationException.
    ''' </summary>
    Public Function Main(ByVal a_Words() As String) As Integer
        If a_Words.Length = 0 Then
            Console.WriteLine("usage: FrameHost dtm | register | unregister | <FunctionName> [options] [name=value ...] [file]")
            Return 2
        End If
        ' Only dtm, register and unregister are matched without regard to case. Any other word
        ' falls through to CallFunction, where GetMethod looks the name up with case intact.
        Select Case a_Words(0).ToLowerInvariant()
            Case "dtm" : ShowDtm()
            Case "register"
                ha45de01_1_00.CDtmGUIControl.RegisterFunction(GetType(ha45de01_1_00.CDtmMain))
                PrintDriverEntry()
            Case "unregister"
                ha45de01_1_00.CDtmGUIControl.UnregisterFunction(GetType(ha45de01_1_00.CDtmMain))
                PrintDriverEntry()
            Case Else : Return CallFunction(a_Words)
        End Select
        Return 0
    End Function

    Private Sub ShowDtm()
        ' Creates the DTM late-bound through its ProgId, so it only works once the COM
        ' registration is in place. AboutDialog is likewise called late-bound on that object.
        Dim l_Dtm As Object = CreateObject(ha45de01_1_00.CDtmMain.ProgIdId)
        l_Dtm.AboutDialog()
        Dim l_Control As New ha45de01_1_00.CDtmGUIControl With {.Dock = DockStyle.Fill}
        Using l_Form As New Form With {.Text = l_Control.AssemblyName, .ClientSize = l_Control.Size}
            l_Form.Controls.Add(l_Control)
            Console.WriteLine("GUI control of {0}", l_Control.AssemblyName)
            Application.Run(l_Form)
        End Using
    End Sub

    Private Sub PrintDriverEntry()
        Dim l_Path As String = IKS.DTM.FDT.Runtime.CRTRegisterServices.DriverKey(GetType(ha45de01_1_00.CDtmMain))
        ' OpenSubKey gives Nothing when the key does not exist, which is how the "no entry" line
        ' appears after an unregister.
        Using l_Key As RegistryKey = Registry.LocalMachine.OpenSubKey(l_Path)
            If l_Key Is Nothing Then
                Console.WriteLine("HKLM\{0}: no entry", l_Path)
            Else
                PrintKey(l_Key, "HKLM\" & l_Path)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Prints depth-first, listing a key's values before its subkeys. Each subkey is disposed as
    ''' soon as its whole subtree has been printed.
    ''' </summary>
    Private Sub PrintKey(ByVal a_Key As RegistryKey, ByVal a_Path As String)
        Console.WriteLine(a_Path)
        For Each l_Name As String In a_Key.GetValueNames()
            Console.WriteLine("    {0} = {1} ({2})", l_Name, a_Key.GetValue(l_Name), a_Key.GetValueKind(l_Name))
        Next
        For Each l_Name As String In a_Key.GetSubKeyNames()
            Using l_Sub As RegistryKey = a_Key.OpenSubKey(l_Name)
                PrintKey(l_Sub, a_Path & "\" & l_Name)
            End Using
        Next
    End Sub

    ''' <summary>Builds arguments, environment and device from the words, then calls the function by name.</summary>
    Private Function CallFunction(ByVal a_Words() As String) As Integer
        ' GetMethod with only a name finds a public method of that name and throws if it is
        ' overloaded. Invoke below passes no target, so the method must be Shared and take the
        ' argument array and the environment.
        Dim l_Function As Reflection.MethodInfo = GetType(PrFunc_ha45de01.Cha45de01_FunctionCalls).GetMethod(a_Words(0))
        If l_Function Is Nothing Then
            Console.WriteLine("No private function named {0}.", a_Words(0))
            Return 2
        End If
        Dim l_Words As New List(Of String)
        For Each l_Word As String In a_Words.Skip(1)
            ' A word is read as a file only if it has no '=', does not start with "--" and names
            ' an existing file. Its lines are inserted in its place; lines inside the file are not
            ' themselves expanded as files.
            If Not l_Word.Contains("=") AndAlso Not l_Word.StartsWith("--") AndAlso IO.File.Exists(l_Word) Then
                l_Words.AddRange(IO.File.ReadAllLines(l_Word).Where(Function(l) l.Trim() <> "" AndAlso Not l.TrimStart().StartsWith("#")))
            Else
                l_Words.Add(l_Word)
            End If
        Next
        Dim l_Names As New List(Of String)
        Dim l_Values As New Dictionary(Of String, String)
        Dim l_Defaults As New Dictionary(Of String, String)
        Dim l_DeviceValues As New Dictionary(Of String, String)
        Dim l_Language As String = "en"
        Dim l_Action As TCurrentAction = TCurrentAction.NONE
        Dim l_WithDevice As Boolean = True
        Dim l_Password As String = ""
        For Each l_Word As String In l_Words
            ' The split is at the first '=', so a value may contain '='. For example, "a=b=c"
            ' gives key "a" and value "b=c". The key is trimmed but the value is not.
            Dim l_Pos As Integer = l_Word.IndexOf("="c)
            Dim l_Key As String = If(l_Pos < 0, l_Word, l_Word.Substring(0, l_Pos)).Trim()
            Dim l_Value As String = If(l_Pos < 0, "", l_Word.Substring(l_Pos + 1))
            ' Options are matched on the key alone, so "--download=x" still sets the download
            ' action. An unknown "--word" falls through to the last branch and becomes an argument
            ' name.
            If l_Key = "--language" Then
                l_Language = l_Value
            ElseIf l_Key = "--download" Then
                l_Action = TCurrentAction.DOWNLOAD
            ElseIf l_Key = "--no-device" Then
                l_WithDevice = False
            ElseIf l_Key = "--device-password" Then
                l_Password = l_Value
            ElseIf l_Key.StartsWith("device.") Then
                ' The device prefix is tested before the ".default" suffix, so "device.x.default"
                ' gives the device a value named "x.default". A later word overrides an earlier
                ' one.
                l_DeviceValues(l_Key.Substring(7)) = l_Value
            ElseIf l_Key.EndsWith(".default") Then
                l_Defaults(l_Key.Substring(0, l_Key.Length - 8)) = l_Value
            Else
                ' A name keeps the position where it first appeared, but a repeated name takes its
                ' last value.
                If Not l_Names.Contains(l_Key) Then l_Names.Add(l_Key)
                l_Values(l_Key) = l_Value
            End If
        Next
        ' Arguments follow first-appearance order, each with its default or "" when none is given.
        ' A default for a name that never appears as an argument is dropped.
        Dim l_Args() As IFunctionArgument = l_Names.Select(Function(n) DirectCast(New CFunctionArgument(n, l_Values(n), If(l_Defaults.ContainsKey(n), l_Defaults(n), "")), IFunctionArgument)).ToArray()
        Dim l_Device As CFieldDevice = Nothing
        If l_WithDevice Then
            ' The device is built from the same argument array, and then the device.name values
            ' overwrite or add its own values.
            l_Device = New CFieldDevice(l_Args) With {.Password = l_Password}
            For Each l_Pair As KeyValuePair(Of String, String) In l_DeviceValues
                l_Device.Values(l_Pair.Key) = l_Pair.Value
            Next
        End If
        Dim l_Env As New HostEnvironment(l_Language, l_Action, l_Device)

        ' The function receives the very array built above, so any values it changes show up in
        ' the listing that PrintArguments prints afterwards.
        Dim l_Result As Object = l_Function.Invoke(Nothing, New Object() {l_Args, l_Env})
        Console.WriteLine("Result: {0}", If(l_Result, "Nothing"))
        ' ShowControl blocks in Application.Run until its window closes, so the final argument
        ' listing reflects whatever the control handed back in the meantime.
        If TypeOf l_Result Is IExternGUIControl Then ShowControl(DirectCast(l_Result, Control), l_Device, a_Words(0))
        PrintArguments("Arguments", l_Args)
        Return 0
    End Function

    Private Sub PrintArguments(ByVal a_Title As String, ByVal a_Args() As IFunctionArgument)
        Console.WriteLine("{0}:", a_Title)
        For Each l_Arg As IFunctionArgument In a_Args
            Console.WriteLine("    {0}={1}", l_Arg.Name, l_Arg.Value)
        Next
    End Sub

    ''' <summary>Shows a returned control until its window is closed, which the control may refuse.</summary>
    Private Sub ShowControl(ByVal a_Control As Control, ByVal a_Device As CFieldDevice, ByVal a_Title As String)
        Dim l_Extern As IExternGUIControl = DirectCast(a_Control, IExternGUIControl)
        AddHandler l_Extern.UpdateData, Sub(a) PrintArguments("Data handed back", a)
        ' After every complete read of the device, the data is pushed to the control again.
        If a_Device IsNot Nothing Then AddHandler a_Device.CompleteReadFinished, Sub(s, e) l_Extern.UpdateDataToExternalControl()
        Dim l_Gui As CJaldetoAuxPrivateGUI = TryCast(a_Control, CJaldetoAuxPrivateGUI)
        If l_Gui IsNot Nothing AndAlso l_Gui.TranslatorKey <> "" Then a_Title = l_Gui.Translator.GetEntry(l_Gui.TranslatorKey)
        ' The frame gives the control at least a window of 600 x 420.
        Using l_Form As New Form With {.Text = a_Title, .ClientSize = New Size(Math.Max(a_Control.Width, 600), Math.Max(a_Control.Height, 420))}
            a_Control.Dock = DockStyle.Fill
            l_Form.Controls.Add(a_Control)
            ' Close is asked on each attempt to close the window; a False answer cancels the
            ' closing, so the control can keep its window open.
            AddHandler l_Form.FormClosing, Sub(s, e) e.Cancel = Not l_Extern.Close()
            Application.Run(l_Form)
        End Using
    End Sub

End Module
