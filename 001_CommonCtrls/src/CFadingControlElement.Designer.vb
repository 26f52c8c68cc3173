<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CFadingControlElement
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
        Me.lbl_Text = New System.Windows.Forms.Label
        Me.pnl_Ctrl = New System.Windows.Forms.Panel
        Me.btn_FadeInOut = New System.Windows.Forms.PictureBox
        CType(Me.btn_FadeInOut, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lbl_Text
        '
        Me.lbl_Text.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_Text.BackColor = System.Drawing.Color.Transparent
        Me.lbl_Text.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Text.Location = New System.Drawing.Point(10, 10)
        Me.lbl_Text.Name = "lbl_Text"
        Me.lbl_Text.Size = New System.Drawing.Size(288, 15)
        Me.lbl_Text.TabIndex = 0
        Me.lbl_Text.Text = "Label1"
        '
        'pnl_Ctrl
        '
        Me.pnl_Ctrl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.pnl_Ctrl.Location = New System.Drawing.Point(8, 42)
        Me.pnl_Ctrl.Name = "pnl_Ctrl"
        Me.pnl_Ctrl.Size = New System.Drawing.Size(334, 101)
        Me.pnl_Ctrl.TabIndex = 2
        '
        'btn_FadeInOut
        '
        Me.btn_FadeInOut.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_FadeInOut.Location = New System.Drawing.Point(316, 10)
        Me.btn_FadeInOut.Name = "btn_FadeInOut"
        Me.btn_FadeInOut.Size = New System.Drawing.Size(20, 20)
        Me.btn_FadeInOut.TabIndex = 1
        Me.btn_FadeInOut.TabStop = False
        '
        'CFadingControlElement
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnl_Ctrl)
        Me.Controls.Add(Me.btn_FadeInOut)
        Me.Controls.Add(Me.lbl_Text)
        Me.ForeColor = System.Drawing.Color.White
        Me.Name = "CFadingControlElement"
        Me.Size = New System.Drawing.Size(350, 150)
        CType(Me.btn_FadeInOut, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lbl_Text As System.Windows.Forms.Label
    Friend WithEvents btn_FadeInOut As System.Windows.Forms.PictureBox
    Friend WithEvents pnl_Ctrl As System.Windows.Forms.Panel

End Class
