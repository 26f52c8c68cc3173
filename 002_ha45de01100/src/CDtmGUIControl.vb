Option Strict On
Option Explicit On
Imports System.Runtime.InteropServices
Imports IKS.DTM.FDT.Runtime

<ComVisible(True), ProgId(CDtmGUIControl.ProgIdId), _
ComClass(CDtmGUIControl.ClassId, CDtmGUIControl.InterfaceId, CDtmGUIControl.EventsId)> _
Partial Public Class CDtmGUIControl

#Region "GIUDs"
    Public Const ClassId As String = "9C66CEFE-EACE-43D6-8716-E54B878E6BF0"

    '*** This id is used to give an exclusive id to the public interface definition
    'This ID must be generated new for each new version of the COM-Object
    ' Use GuidGen.exe (under tools) to generate one
    '*** If the interface is changed (i.e. you update the object code) but the ID remains the same, 
    ' then there will be big probleme if you will be using this componant within VisualBasic 6 or 
    ' any unmanaged language.
    Public Const InterfaceId As String = "94319B4C-8754-4F1B-85EB-96D47D1B6FE9"

    Public Const EventsId As String = "7FC7602A-07D9-4459-962D-A0DEF1B28FF9"

    Public Const ProgIdId As String = "ha45de01_1_00.CDtmGUIControl"
#End Region


    ' Set the component to the desired default size.
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Don't forget to add Initialize code after the call to InitializeComponent()
    End Sub

    Public Overloads ReadOnly Property AssemblyName() As String
        Get
            ' GetExecutingAssembly is the assembly holding this code, and ToString yields its full
            ' display name with version, culture and public key token. Overloads hides any base
            ' AssemblyName with the same signature.
            Return System.Reflection.Assembly.GetExecutingAssembly.ToString()
        End Get
    End Property

#Region "C.O.M. Visibility"
    ''' Code to register and unregister this assembly within the RTCss
    '''		The CRTRegisterServices class provides two static methods which
    '''		- create a temporary RTContext for the current code assembly
    ''' which is than passed down to the construtor of the constructor
    ''' - enumerate the implementing classes within this assembly. A class which
    ''' implements the DTM-Interface is considered being a DTM.
    ''' For each found DTM a guid is automatically generated and registered under HKLM
    '''  <HKLM>\Software\FDT\Drivers\
    ''' More specifically, the following keys are added to the registry:
    '''  Under Drivers\<GUID>, the following values:
    '''     TypeManager_GUID    9FD71ED6-63E5-4b11-B02B-4EF35AFF92D3    REG_SZ
    '''     DriverStandard  FDT 1.2.00  REG_SZ  
    '''  Under Drivers\<GUID>\CommProtocol\(1-4), the following values:
    '''     CommProtocolId  1                           REG_DWORD
    <ComRegisterFunction()> _
    Public Shared Sub RegisterFunction(ByVal t As Type)
        ' The COM registration tool calls this when the assembly is registered. t is the type
        ' being registered, and it is recorded with communication protocol id 1 only.
        CRTRegisterServices.Register(t, CRTRegisterServices.RTCommProtocolId.CommProtocolId1)
    End Sub

    ''' <summary>
    ''' This is the counterpart of RegisterFunction. It runs when the assembly is unregistered and
    ''' receives the same type.
    ''' </summary>
    <ComUnregisterFunction()> _
    Public Shared Sub UnregisterFunction(ByVal t As Type)
        CRTRegisterServices.Unregister(t)
    End Sub
#End Region


End Class
