' Stand-in for the DTM framework's private-function interfaces (IKS.DTM.PrivateFunctions): the
' arguments, the application environment and the control that a private function hands back.
Imports JALDETO.Communication

Namespace IKS.DTM.PrivateFunctions

    Public Enum TCurrentAction
        NONE
        UPLOAD
        DOWNLOAD
    End Enum

    ''' <summary>One argument of a private function; Name is the device variable it stands for.</summary>
    Public Interface IFunctionArgument
        ReadOnly Property Name() As String
        Property Value() As String
        Property IntValue() As Integer
        ReadOnly Property DefaultValue() As String
    End Interface

    Public Interface IAppEnvironment
        ReadOnly Property Language() As String
        ReadOnly Property CurrentAction() As TCurrentAction
        ''' <summary>The connection to the device, or Nothing without one.</summary>
        ReadOnly Property Communication() As IDeviceCommunication
        Function ShowMessage(ByVal a_Text As String, ByVal a_Caption As String, ByVal a_Buttons As MessageBoxButtons, ByVal a_Icon As MessageBoxIcon, ByVal a_DefaultButton As MessageBoxDefaultButton) As DialogResult
    End Interface

    ''' <summary>A control that a private function returns and the framework shows.</summary>
    Public Interface IExternGUIControl
        ''' <summary>Raised by the control to hand its arguments back to the framework.</summary>
        Event UpdateData(ByVal a_args() As IFunctionArgument)
        ''' <summary>Called by the framework after it has handed new data to the control.</summary>
        Sub UpdateDataToExternalControl()
        Sub SetLanguage(ByVal a_strLanguage As String)
        ''' <summary>Whether the control may close now.</summary>
        Function Close() As Boolean
    End Interface

    Public Interface ICommunicationItemEventArgs
        ''' <summary>The device's response code for the argument at this index of the transaction.</summary>
        ReadOnly Property ResponseCode(ByVal a_Index As Integer) As Integer
    End Interface

    Public Class CCommunicationItemEventArgs
        Implements ICommunicationItemEventArgs
        Private ReadOnly m_Codes() As Integer

        Public Sub New(ByVal a_Codes() As Integer)
            m_Codes = a_Codes
        End Sub

        Public ReadOnly Property ResponseCode(ByVal a_Index As Integer) As Integer Implements ICommunicationItemEventArgs.ResponseCode
            Get
                Return m_Codes(a_Index)
            End Get
        End Property
    End Class

    Public Class CFunctionArgument
        Implements IFunctionArgument
        Private m_Value As String
        Private ReadOnly m_Name As String
        Private ReadOnly m_DefaultValue As String

        Public Sub New(ByVal a_Name As String, ByVal a_Value As String, Optional ByVal a_DefaultValue As String = "")
            m_Name = a_Name
            m_Value = a_Value
            m_DefaultValue = a_DefaultValue
        End Sub

        Public ReadOnly Property Name() As String Implements IFunctionArgument.Name
            Get
                Return m_Name
            End Get
        End Property

        Public Property Value() As String Implements IFunctionArgument.Value
            Get
                Return m_Value
            End Get
            Set(ByVal value As String)
                m_Value = value
            End Set
        End Property

        ''' <summary>The value as a whole number: 0 where it is none.</summary>
        Public Property IntValue() As Integer Implements IFunctionArgument.IntValue
            Get
                Dim l_Result As Integer
                Integer.TryParse(m_Value, l_Result)
                Return l_Result
            End Get
            Set(ByVal value As Integer)
                m_Value = value.ToString()
            End Set
        End Property

        Public ReadOnly Property DefaultValue() As String Implements IFunctionArgument.DefaultValue
            Get
                Return m_DefaultValue
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return m_Name & "=" & m_Value
        End Function
    End Class

End Namespace

Namespace JALDETO.Communication

    ''' <summary>Reports the progress of a read in percent; 100 ends it, with an error text or "".</summary>
    Public Delegate Sub ProgressDelegate(ByVal a_nProgressPercent As Integer, ByVal a_strErrorMsg As String)

    ''' <summary>The connection to the device, named by the arguments' names.</summary>
    Public Interface IDeviceCommunication
        ''' <summary>Writes the arguments; one response code per argument, 0 for success.</summary>
        Function Write(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument) As Integer()
        ''' <summary>Reads into the arguments; one response code per argument, 0 for success.</summary>
        Function Read(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument) As Integer()
        ''' <summary>Reads every variable of the device into the arguments of the same names.</summary>
        Sub readCompleteDeviceAsync(ByVal a_Progress As ProgressDelegate)
    End Interface

End Namespace
