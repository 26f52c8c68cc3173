<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CSetPassword
    Inherits JALDETO.GUI.CJaldetoAuxPrivateGUIComm


    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If

        MyBase.Dispose(disposing)

    End Sub


    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents cap_SetPasswordMethod As JALDETO.GUI.Controls.CJaldetoLabel
    Friend WithEvents lbl_Password As JALDETO.GUI.Controls.CJaldetoLabel
    Friend WithEvents btn_Set As JALDETO.GUI.Controls.CJaldetoButton
    Friend WithEvents btn_Reset As JALDETO.GUI.Controls.CJaldetoButton
    Friend WithEvents tbx_Password As System.Windows.Forms.TextBox
    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.cap_SetPasswordMethod = New JALDETO.GUI.Controls.CJaldetoLabel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.btn_Reset = New JALDETO.GUI.Controls.CJaldetoButton
        Me.btn_Set = New JALDETO.GUI.Controls.CJaldetoButton
        Me.lbl_Password = New JALDETO.GUI.Controls.CJaldetoLabel
        Me.tbx_Password = New System.Windows.Forms.TextBox
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.cap_SetPasswordMethod)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(496, 32)
        Me.Panel1.TabIndex = 3
        '
        'cap_SetPasswordMethod
        '
        Me.cap_SetPasswordMethod.Caption = "Set/Reset Write Protection"
        Me.cap_SetPasswordMethod.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cap_SetPasswordMethod.Location = New System.Drawing.Point(8, 8)
        Me.cap_SetPasswordMethod.Name = "cap_SetPasswordMethod"
        Me.cap_SetPasswordMethod.Size = New System.Drawing.Size(384, 16)
        Me.cap_SetPasswordMethod.TabIndex = 0
        Me.cap_SetPasswordMethod.TranslatorKey = "cap_SetPasswordMethod"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.btn_Reset)
        Me.Panel2.Controls.Add(Me.btn_Set)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 294)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(496, 50)
        Me.Panel2.TabIndex = 4
        '
        'btn_Reset
        '
        Me.btn_Reset.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btn_Reset.Location = New System.Drawing.Point(136, 16)
        Me.btn_Reset.Name = "btn_Reset"
        Me.btn_Reset.ParentBackColorWhite = False
        Me.btn_Reset.Size = New System.Drawing.Size(112, 24)
        Me.btn_Reset.TabIndex = 1
        Me.btn_Reset.Text = "Reset"
        Me.btn_Reset.TranslatorKey = "btn_Reset"
        Me.btn_Reset.UseVisualStyleBackColor = False
        '
        'btn_Set
        '
        Me.btn_Set.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btn_Set.Location = New System.Drawing.Point(16, 16)
        Me.btn_Set.Name = "btn_Set"
        Me.btn_Set.ParentBackColorWhite = False
        Me.btn_Set.Size = New System.Drawing.Size(104, 23)
        Me.btn_Set.TabIndex = 0
        Me.btn_Set.Text = "Set"
        Me.btn_Set.TranslatorKey = "btn_Set"
        Me.btn_Set.UseVisualStyleBackColor = False
        '
        'lbl_Password
        '
        Me.lbl_Password.Caption = "Password"
        Me.lbl_Password.Location = New System.Drawing.Point(24, 64)
        Me.lbl_Password.Name = "lbl_Password"
        Me.lbl_Password.Size = New System.Drawing.Size(100, 24)
        Me.lbl_Password.TabIndex = 5
        Me.lbl_Password.TranslatorKey = "lbl_Password"
        '
        'tbx_Password
        '
        Me.tbx_Password.Location = New System.Drawing.Point(128, 64)
        Me.tbx_Password.Name = "tbx_Password"
        Me.tbx_Password.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.tbx_Password.Size = New System.Drawing.Size(168, 20)
        Me.tbx_Password.TabIndex = 6
        '
        'CSetPassword
        '
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.tbx_Password)
        Me.Controls.Add(Me.lbl_Password)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "CSetPassword"
        Me.ShowErrorDlg = False
        Me.Size = New System.Drawing.Size(496, 344)
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
