<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CFadingControlContainer
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnl_ControlContainer = New System.Windows.Forms.Panel
        Me.SuspendLayout()
        '
        'pnl_ControlContainer
        '
        Me.pnl_ControlContainer.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_ControlContainer.Location = New System.Drawing.Point(0, 0)
        Me.pnl_ControlContainer.Name = "pnl_ControlContainer"
        Me.pnl_ControlContainer.Size = New System.Drawing.Size(350, 550)
        Me.pnl_ControlContainer.TabIndex = 0
        '
        'CFadingControlContainer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Controls.Add(Me.pnl_ControlContainer)
        Me.Name = "CFadingControlContainer"
        Me.Size = New System.Drawing.Size(350, 550)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnl_ControlContainer As System.Windows.Forms.Panel

End Class
