' Stand-in for the DTM base library (DtmMainLib) and the FDT run-time services (IKS.DTM.FDT.Runtime).
Imports Microsoft.Win32

Namespace IKS.DTM.FDT.Runtime

    ''' <summary>The run-time context of a DTM assembly.</summary>
    Public Class RTContext
        Public ReadOnly Property Assembly As Reflection.Assembly
        Public ReadOnly Property InstallationPath As String

        Public Sub New(ByVal a_Assembly As Reflection.Assembly, ByVal a_InstallationPath As String)
            Assembly = a_Assembly
            InstallationPath = a_InstallationPath
        End Sub
    End Class

    ''' <summary>Registers the DTMs of an assembly as FDT drivers under HKLM\Software\FDT\Drivers.</summary>
    Public NotInheritable Class CRTRegisterServices
        Public Const DRIVERS_KEY As String = "Software\FDT\Drivers"
        Public Const TYPE_MANAGER_GUID As String = "9FD71ED6-63E5-4b11-B02B-4EF35AFF92D3"
        Public Const DRIVER_STANDARD As String = "FDT 1.2.00"

        Public Enum RTCommProtocolId
            CommProtocolId1 = 1
            CommProtocolId2 = 2
            CommProtocolId3 = 3
            CommProtocolId4 = 4
        End Enum

        ''' <summary>The DTM classes of the assembly that holds a_Type.</summary>
        Public Shared Function DtmTypes(ByVal a_Type As Type) As Type()
            Return Array.FindAll(a_Type.Assembly.GetTypes(), Function(t) t.IsSubclassOf(GetType(DtmMainLib.DtmMain.CDtmMainPrototypeHART)))
        End Function

        ''' <summary>The driver key of a DTM class, named by its GUID.</summary>
        Public Shared Function DriverKey(ByVal a_Dtm As Type) As String
            Return DRIVERS_KEY & "\" & a_Dtm.GUID.ToString("B").ToUpperInvariant()
        End Function

        ''' <summary>Writes the driver entry of each DTM class, with one CommProtocol key per id.</summary>
        Public Shared Sub Register(ByVal a_Type As Type, ByVal ParamArray a_ProtocolIds() As RTCommProtocolId)
            For Each l_Dtm As Type In DtmTypes(a_Type)
                Using l_Key As RegistryKey = Registry.LocalMachine.CreateSubKey(DriverKey(l_Dtm))
                    l_Key.SetValue("TypeManager_GUID", TYPE_MANAGER_GUID, RegistryValueKind.String)
                    l_Key.SetValue("DriverStandard", DRIVER_STANDARD, RegistryValueKind.String)
                    For i As Integer = 0 To a_ProtocolIds.Length - 1
                        Using l_Protocol As RegistryKey = l_Key.CreateSubKey("CommProtocol\" & (i + 1))
                            l_Protocol.SetValue("CommProtocolId", CInt(a_ProtocolIds(i)), RegistryValueKind.DWord)
                        End Using
                    Next
                End Using
            Next
        End Sub

        Public Shared Sub Unregister(ByVal a_Type As Type)
            For Each l_Dtm As Type In DtmTypes(a_Type)
                Registry.LocalMachine.DeleteSubKeyTree(DriverKey(l_Dtm), False)
            Next
        End Sub
    End Class

End Namespace

Namespace DtmMainLib.DtmMain

    ''' <summary>Base of a HART DTM: keeps its installation folder and creates its run-time context.</summary>
    Public Class CDtmMainPrototypeHART
        Public ReadOnly Property InstallationPath As String
        Public ReadOnly Property RTContext As IKS.DTM.FDT.Runtime.RTContext

        Public Sub New(ByVal a_InstallationPath As String, ByVal a_bFlag As Boolean)
            InstallationPath = a_InstallationPath
            RTContext = New IKS.DTM.FDT.Runtime.RTContext(Me.GetType().Assembly, a_InstallationPath)
        End Sub

        Public Overridable Sub AboutDialog()
        End Sub
    End Class

End Namespace

Namespace DtmMainLib.GUI

    ''' <summary>Base of the DTM's GUI control that the frame shows.</summary>
    Public Class CJaldetoActiveXInterface
        Inherits UserControl
    End Class

End Namespace
