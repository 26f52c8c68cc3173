Imports System.IO
Imports System.Runtime.InteropServices
Imports IKS.DTM.FDT.Runtime
Imports DtmMainLib.Device.CDeviceTypeHART
Imports DtmMainLib.Utilities
Imports DtmMainLib.DtmMain


<ComVisible(True), ProgId(CDtmMain.ProgIdId), _
ComClass(CDtmMain.ClassId, CDtmMain.InterfaceId, CDtmMain.EventsId)> _
Public Class CDtmMain
    Inherits CDtmMainPrototypeHART

    'These GUIDs define the unique ID of this DTM's com visible interfaces.
    'if any changes are being applied then a new guid must be generated using guidgen.
    'The hints "DispId(1)" must be set and incremented for each genrated interface method.
    Public Const ClassId As String = "BCDE79FF-E7BA-4427-8C3A-457E7A086F8D"
    Public Const InterfaceId As String = "F7580289-9D79-41B3-A321-A39D4FBFF642"

    Public Const EventsId As String = "EAAECB64-4BC2-4FEC-B58F-2B88A432E1DF"
    Public Const ProgIdId As String = "ha45de01_1_00.CDtmMain"


#Region "Ctor"
    Public Sub New()
        MyBase.New(GetInstallationPath(), False)
    End Sub
    ''' <summary>
    ''' Get the installation path of the IKS DTM.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetInstallationPath() As String
        ' CodeBase is a file URI, so it is parsed first and LocalPath turns it into a plain path.
        ' GetDirectoryName then drops the assembly file name.
        Dim oUrl As New Uri( _
                       System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Assembly.CodeBase _
                           )

        Return System.IO.Path.GetDirectoryName(oUrl.LocalPath)
    End Function

#End Region

    Public Overrides Sub AboutDialog()
        ' Without an RTContext the box shows only this prefix, with no version.
        Dim sMessage As String = "IKS DTM Version: "
        'Checking with the RTContext if we have successfully initialized the object
        If (Me.RTContext IsNot Nothing) Then

            ' GetType gives the runtime type, so the version comes from the assembly that defines
            ' the concrete class.
            Dim oVersion As Version = System.Reflection.Assembly.GetAssembly(Me.GetType).GetName.Version
            If oVersion IsNot Nothing Then
                sMessage += String.Format("{0}.{1}.{2}.{3}", oVersion.Major.ToString(), oVersion.Minor.ToString(), oVersion.Build.ToString(), oVersion.Revision.ToString())
            Else
                sMessage += "not yet accessible"
            End If

        End If
        MessageBox.Show(sMessage, "About IKS DTM")

    End Sub


End Class
