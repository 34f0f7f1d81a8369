Partial Class RegForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents lblOwnerName As System.Windows.Forms.Label
    Friend WithEvents lblThank As System.Windows.Forms.Label
    Friend WithEvents txtSerial As System.Windows.Forms.TextBox
    Friend WithEvents txtRegister As System.Windows.Forms.TextBox
    Friend WithEvents btnReg As System.Windows.Forms.Button
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents lblTips As System.Windows.Forms.Label
    Friend WithEvents lblOwner As System.Windows.Forms.Label
    Friend WithEvents lblSerial As System.Windows.Forms.Label
    Friend WithEvents lblRegistration As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(RegForm))
        Me.lblTips = New System.Windows.Forms.Label
        Me.lblOwner = New System.Windows.Forms.Label
        Me.lblSerial = New System.Windows.Forms.Label
        Me.lblRegistration = New System.Windows.Forms.Label
        Me.lblOwnerName = New System.Windows.Forms.Label
        Me.txtSerial = New System.Windows.Forms.TextBox
        Me.txtRegister = New System.Windows.Forms.TextBox
        Me.lblThank = New System.Windows.Forms.Label
        Me.btnReg = New System.Windows.Forms.Button
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        '
        'lblTips
        '
        Me.lblTips.Size = New System.Drawing.Size(240, 56)
        Me.lblTips.Text = "Label1"
        Me.lblTips.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblOwner
        '
        Me.lblOwner.Location = New System.Drawing.Point(8, 96)
        Me.lblOwner.Size = New System.Drawing.Size(64, 16)
        Me.lblOwner.Text = "Owner:"
        Me.lblOwner.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblSerial
        '
        Me.lblSerial.Location = New System.Drawing.Point(8, 128)
        Me.lblSerial.Size = New System.Drawing.Size(64, 16)
        Me.lblSerial.Text = "Serial:"
        Me.lblSerial.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblRegistration
        '
        Me.lblRegistration.Location = New System.Drawing.Point(8, 160)
        Me.lblRegistration.Size = New System.Drawing.Size(64, 16)
        Me.lblRegistration.Text = "Register:"
        Me.lblRegistration.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblOwnerName
        '
        Me.lblOwnerName.Location = New System.Drawing.Point(88, 96)
        Me.lblOwnerName.Size = New System.Drawing.Size(128, 16)
        '
        'txtSerial
        '
        Me.txtSerial.Location = New System.Drawing.Point(88, 128)
        Me.txtSerial.Size = New System.Drawing.Size(136, 21)
        Me.txtSerial.Text = "TextBox1"
        '
        'txtRegister
        '
        Me.txtRegister.Location = New System.Drawing.Point(88, 160)
        Me.txtRegister.Size = New System.Drawing.Size(136, 21)
        Me.txtRegister.Text = "TextBox2"
        '
        'lblThank
        '
        Me.lblThank.Location = New System.Drawing.Point(16, 64)
        Me.lblThank.Size = New System.Drawing.Size(200, 16)
        Me.lblThank.Text = "Label6"
        Me.lblThank.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btnReg
        '
        Me.btnReg.Location = New System.Drawing.Point(80, 192)
        Me.btnReg.Size = New System.Drawing.Size(80, 24)
        Me.btnReg.Text = "Register"
        '
        'RegForm
        '
        Me.Controls.Add(Me.btnReg)
        Me.Controls.Add(Me.lblThank)
        Me.Controls.Add(Me.txtRegister)
        Me.Controls.Add(Me.txtSerial)
        Me.Controls.Add(Me.lblOwnerName)
        Me.Controls.Add(Me.lblRegistration)
        Me.Controls.Add(Me.lblSerial)
        Me.Controls.Add(Me.lblOwner)
        Me.Controls.Add(Me.lblTips)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.Text = "Registration"

    End Sub

End Class
