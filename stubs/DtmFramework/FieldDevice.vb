' Stand-in for the field device behind IAppEnvironment.Communication: it keeps a value per device
' variable, named like the host's arguments, and answers reads, writes, the write-protection command
' and the complete read.
Imports IKS.DTM.PrivateFunctions
Imports JALDETO.Communication

Namespace FieldDevice

    Public Class CFieldDevice
        Implements IDeviceCommunication

        ''' <summary>Response code of a write-protection command with a wrong password.</summary>
        Public Const RESPONSE_INVALID_PASSWORD As Integer = 2
        ''' <summary>Response code while the device does not answer.</summary>
        Public Const RESPONSE_NO_ANSWER As Integer = -1

        Public ReadOnly Property Values As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        ''' <summary>The device's write-protection password.</summary>
        Public Property Password As String = ""
        Public Property ModeVariable As String = "WriteProtectionMode"
        Public Property PasswordVariable As String = "Password"
        Public Property ProtectionVariable As String = "WriteProtection"
        ''' <summary>False: the device answers nothing.</summary>
        Public Property Connected As Boolean = True
        ''' <summary>The host's arguments, which the complete read fills.</summary>
        Public Property Arguments As IFunctionArgument()

        ''' <summary>Raised after a complete read has filled the arguments.</summary>
        Public Event CompleteReadFinished As EventHandler

        ''' <summary>A device holding the values of the arguments given.</summary>
        Public Sub New(ByVal a_args() As IFunctionArgument)
            Arguments = a_args
            For Each l_Arg As IFunctionArgument In a_args
                Values(l_Arg.Name) = l_Arg.Value
            Next
        End Sub

        Private Shared Function Find(ByVal a_args() As IFunctionArgument, ByVal a_Name As String) As IFunctionArgument
            Return Array.Find(a_args, Function(a) String.Equals(a.Name, a_Name, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Function Write(ByVal a_args() As IFunctionArgument) As Integer() Implements IDeviceCommunication.Write
            Dim l_Codes(a_args.Length - 1) As Integer
            If Not Connected Then Return Array.ConvertAll(l_Codes, Function(c) RESPONSE_NO_ANSWER)
            Dim l_Mode As IFunctionArgument = Find(a_args, ModeVariable)
            Dim l_Password As IFunctionArgument = Find(a_args, PasswordVariable)
            If l_Mode IsNot Nothing AndAlso l_Password IsNot Nothing Then
                ' The write-protection command: only the device's password sets the mode.
                If l_Password.Value <> Password Then Return Array.ConvertAll(l_Codes, Function(c) RESPONSE_INVALID_PASSWORD)
                Values(ProtectionVariable) = l_Mode.Value
                Return l_Codes
            End If
            For Each l_Arg As IFunctionArgument In a_args
                Values(l_Arg.Name) = l_Arg.Value
            Next
            Return l_Codes
        End Function

        Public Function Read(ByVal a_args() As IFunctionArgument) As Integer() Implements IDeviceCommunication.Read
            Dim l_Codes(a_args.Length - 1) As Integer
            If Not Connected Then Return Array.ConvertAll(l_Codes, Function(c) RESPONSE_NO_ANSWER)
            For Each l_Arg As IFunctionArgument In a_args
                If Values.ContainsKey(l_Arg.Name) Then l_Arg.Value = Values(l_Arg.Name)
            Next
            Return l_Codes
        End Function

        ''' <summary>
        ''' Copies the device's values into the arguments of the same names, a few on each tick of a
        ''' timer on the caller's thread, reporting progress there; ends with 100.
        ''' </summary>
        Public Sub readCompleteDeviceAsync(ByVal a_Progress As ProgressDelegate) Implements IDeviceCommunication.readCompleteDeviceAsync
            Dim l_Timer As New Timer With {.Interval = 20}
            Dim l_Next As Integer = 0
            AddHandler l_Timer.Tick,
                Sub()
                    If Not Connected Then
                        l_Timer.Dispose()
                        a_Progress(100, "The device does not answer.")
                        Return
                    End If
                    For i As Integer = l_Next To Math.Min(l_Next + 7, Arguments.Length - 1)
                        Read(New IFunctionArgument() {Arguments(i)})
                    Next
                    l_Next += 8
                    If l_Next < Arguments.Length Then
                        a_Progress(l_Next * 100 \ Arguments.Length, "")
                    Else
                        l_Timer.Dispose()
                        a_Progress(100, "")
                        RaiseEvent CompleteReadFinished(Me, EventArgs.Empty)
                    End If
                End Sub
            l_Timer.Start()
        End Sub

    End Class

End Namespace
