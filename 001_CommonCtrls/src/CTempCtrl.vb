Public Class CTempCtrl
    Inherits CBarGraphBase

    ''' <summary>
    ''' Initializes a new instance of the CTempCtrl class.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        MyInitialize()
    End Sub

    ''' <summary>
    ''' Initializes the control.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub MyInitialize()
        ' Image and both limits are set before UpdateCtrl so the first drawing already uses them.
        Image = My.Resources.Temp
        Y0Percent = 326
        Y100Percent = 26
        UpdateCtrl()
    End Sub

End Class
