Public Class CSimTank

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        MyInitialize()

    End Sub

    Private Sub MyInitialize()
        Image = My.Resources.Tank
        Y0Percent = 315
        Y100Percent = 72
        ' The image and both limits are set before UpdateCtrl, so the first update uses them.
        UpdateCtrl()
    End Sub

End Class
