Imports System.Reflection
Imports ha45de01_1_00
Imports IKS.DTM.FDT.Runtime
Imports Microsoft.Win32

Public Class DtmTests
    ''' <summary>Runs a_Action, which shows a message box, and returns the box's caption and text.</summary>
    Private Shared Function MessageBoxOf(ByVal a_Action As Action) As String
        Dim l_Seen As String = Nothing
        ' This is a Windows Forms timer, so Tick runs on the UI thread through the message loop
        ' that the modal box pumps while a_Action blocks.
        Using l_Timer As New Timer With {.Interval = 100}
            AddHandler l_Timer.Tick,
                Sub()
                    For Each l_Form As Form In Application.OpenForms
                        ' A form counts as the message box only if it has a private msgbox_text
                        ' field; its caption and that text are joined with a colon.
                        Dim l_Text As FieldInfo = l_Form.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
                        If l_Text IsNot Nothing Then
                            l_Seen = l_Form.Text & ": " & CStr(l_Text.GetValue(l_Form))
                            ' Stopping the timer before closing keeps a later tick from catching
                            ' another form, and closing lets a_Action return. If no such form
                            ' opens, the result is Nothing.
                            l_Timer.Stop()
                            l_Form.Close()
                            Exit For
                        End If
                    Next
                End Sub
            l_Timer.Start()
            a_Action()
        End Using
        Return l_Seen
    End Function

    <Fact>
    Public Sub CreatedByProgIdItShowsTheAssemblyVersionAndKeepsItsFolder()
        Dim l_Dtm As Object = CreateObject("ha45de01_1_00.CDtmMain")
        Assert.IsType(Of CDtmMain)(l_Dtm)
        Dim l_Version As Version = GetType(CDtmMain).Assembly.GetName().Version
        ' The ProgID goes through COM, and AboutDialog is called late-bound on the Object; the
        ' expected text holds the four-part assembly version.
        Assert.Equal("About IKS DTM: IKS DTM Version: " & l_Version.ToString(4), MessageBoxOf(Sub() l_Dtm.AboutDialog()))
        ' The folder the DTM was installed in, not that of a shadow copy.
        Assert.Equal(AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c), DirectCast(l_Dtm, CDtmMain).InstallationPath)
    End Sub

    <Fact>
    Public Sub RegistrationAddsAndRemovesTheDriverEntry()
        Dim l_Path As String = CRTRegisterServices.DriverKey(GetType(CDtmMain))
        Assert.Contains("{BCDE79FF-E7BA-4427-8C3A-457E7A086F8D}", l_Path)
        ' Registration writes under HKEY_LOCAL_MACHINE, so this test needs rights there.
        ' Unregistering must delete the whole driver key, not just its values.
        CDtmGUIControl.RegisterFunction(GetType(CDtmMain))
        Using l_Key As RegistryKey = Registry.LocalMachine.OpenSubKey(l_Path)
            Assert.Equal("FDT 1.2.00", l_Key.GetValue("DriverStandard"))
            Assert.Equal(CRTRegisterServices.TYPE_MANAGER_GUID, l_Key.GetValue("TypeManager_GUID"))
            Assert.Equal(1, l_Key.OpenSubKey("CommProtocol\1").GetValue("CommProtocolId"))
        End Using
        CDtmGUIControl.UnregisterFunction(GetType(CDtmMain))
        Assert.Null(Registry.LocalMachine.OpenSubKey(l_Path))
    End Sub

    <Fact>
    Public Sub GuiControlNamesTheDtmAssembly()
        Assert.Equal(GetType(CDtmMain).Assembly.FullName, New CDtmGUIControl().AssemblyName)
    End Sub
End Class
