Partial Public Class ServerForm
    Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		MyBase.Dispose(disposing)
	End Sub

	Friend WithEvents tpServer As System.Windows.Forms.TabPage
	Friend WithEvents lblServer As System.Windows.Forms.Label
	Friend WithEvents lblPort As System.Windows.Forms.Label
	Friend WithEvents tabSetting As System.Windows.Forms.TabControl
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents txtUsername As System.Windows.Forms.TextBox
	Friend WithEvents txtPassword As System.Windows.Forms.TextBox
	Friend WithEvents txtPort As System.Windows.Forms.TextBox
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents Label5 As System.Windows.Forms.Label
	Friend WithEvents txtEmail As System.Windows.Forms.TextBox
	Friend WithEvents txtNickname As System.Windows.Forms.TextBox
	Friend WithEvents Label6 As System.Windows.Forms.Label
	Friend WithEvents sip As Microsoft.WindowsCE.Forms.InputPanel
	Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
	Friend WithEvents tpSignature As System.Windows.Forms.TabPage
	Friend WithEvents txtSignature As System.Windows.Forms.TextBox
	Friend WithEvents txtServerAddress As System.Windows.Forms.TextBox
	Friend WithEvents txtServerName As System.Windows.Forms.TextBox
	Friend WithEvents lblTips As System.Windows.Forms.Label
	Friend WithEvents btnDefaultPort As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ServerForm))
        Me.tabSetting = New System.Windows.Forms.TabControl()
        Me.tpServer = New System.Windows.Forms.TabPage()
        Me.btnDefaultPort = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtNickname = New System.Windows.Forms.TextBox()
        Me.txtEmail = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtServerName = New System.Windows.Forms.TextBox()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.txtUsername = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtPort = New System.Windows.Forms.TextBox()
        Me.txtServerAddress = New System.Windows.Forms.TextBox()
        Me.lblPort = New System.Windows.Forms.Label()
        Me.lblServer = New System.Windows.Forms.Label()
        Me.tpSignature = New System.Windows.Forms.TabPage()
        Me.txtSignature = New System.Windows.Forms.TextBox()
        Me.lblTips = New System.Windows.Forms.Label()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu()
        '
        'tabSetting
        '
        Me.tabSetting.Controls.Add(Me.tpServer)
        Me.tabSetting.Controls.Add(Me.tpSignature)
        Me.tabSetting.SelectedIndex = 0
        Me.tabSetting.Size = New System.Drawing.Size(240, 272)
        '
        'tpServer
        '
        Me.tpServer.Controls.Add(Me.btnDefaultPort)
        Me.tpServer.Controls.Add(Me.Label6)
        Me.tpServer.Controls.Add(Me.txtNickname)
        Me.tpServer.Controls.Add(Me.txtEmail)
        Me.tpServer.Controls.Add(Me.Label5)
        Me.tpServer.Controls.Add(Me.Label4)
        Me.tpServer.Controls.Add(Me.txtServerName)
        Me.tpServer.Controls.Add(Me.txtPassword)
        Me.tpServer.Controls.Add(Me.txtUsername)
        Me.tpServer.Controls.Add(Me.Label3)
        Me.tpServer.Controls.Add(Me.Label2)
        Me.tpServer.Controls.Add(Me.txtPort)
        Me.tpServer.Controls.Add(Me.txtServerAddress)
        Me.tpServer.Controls.Add(Me.lblPort)
        Me.tpServer.Controls.Add(Me.lblServer)
        Me.tpServer.Location = New System.Drawing.Point(4, 4)
        Me.tpServer.Size = New System.Drawing.Size(232, 247)
        Me.tpServer.Text = "Server"
        '
        'btnDefaultPort
        '
        Me.btnDefaultPort.Location = New System.Drawing.Point(156, 52)
        Me.btnDefaultPort.Size = New System.Drawing.Size(64, 20)
        Me.btnDefaultPort.Text = "Default"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(4, 104)
        Me.Label6.Size = New System.Drawing.Size(56, 16)
        Me.Label6.Text = "Nickname"
        '
        'txtNickname
        '
        Me.txtNickname.Location = New System.Drawing.Point(72, 100)
        Me.txtNickname.Size = New System.Drawing.Size(148, 21)
        Me.txtNickname.Text = ""
        '
        'txtEmail
        '
        Me.txtEmail.Location = New System.Drawing.Point(72, 76)
        Me.txtEmail.Size = New System.Drawing.Size(148, 21)
        Me.txtEmail.Text = ""
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(4, 80)
        Me.Label5.Size = New System.Drawing.Size(40, 16)
        Me.Label5.Text = "Email"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 8)
        Me.Label4.Size = New System.Drawing.Size(48, 16)
        Me.Label4.Text = "Name:"
        '
        'txtServerName
        '
        Me.txtServerName.Location = New System.Drawing.Point(72, 4)
        Me.txtServerName.Size = New System.Drawing.Size(148, 21)
        Me.txtServerName.Text = ""
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(72, 148)
        Me.txtPassword.Size = New System.Drawing.Size(148, 21)
        Me.txtPassword.Text = ""
        '
        'txtUsername
        '
        Me.txtUsername.Location = New System.Drawing.Point(72, 124)
        Me.txtUsername.Size = New System.Drawing.Size(148, 21)
        Me.txtUsername.Text = ""
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(4, 148)
        Me.Label3.Size = New System.Drawing.Size(56, 16)
        Me.Label3.Text = "Password"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 124)
        Me.Label2.Size = New System.Drawing.Size(48, 16)
        Me.Label2.Text = "Username"
        '
        'txtPort
        '
        Me.txtPort.Location = New System.Drawing.Point(72, 52)
        Me.txtPort.Size = New System.Drawing.Size(56, 21)
        Me.txtPort.Text = ""
        '
        'txtServerAddress
        '
        Me.txtServerAddress.Location = New System.Drawing.Point(72, 28)
        Me.txtServerAddress.Size = New System.Drawing.Size(148, 21)
        Me.txtServerAddress.Text = ""
        '
        'lblPort
        '
        Me.lblPort.Location = New System.Drawing.Point(8, 52)
        Me.lblPort.Size = New System.Drawing.Size(40, 24)
        Me.lblPort.Text = "Port"
        '
        'lblServer
        '
        Me.lblServer.Location = New System.Drawing.Point(8, 28)
        Me.lblServer.Size = New System.Drawing.Size(48, 16)
        Me.lblServer.Text = "Server:"
        '
        'tpSignature
        '
        Me.tpSignature.Controls.Add(Me.txtSignature)
        Me.tpSignature.Controls.Add(Me.lblTips)
        Me.tpSignature.Location = New System.Drawing.Point(4, 4)
        Me.tpSignature.Size = New System.Drawing.Size(232, 247)
        Me.tpSignature.Text = "signature"
        '
        'txtSignature
        '
        Me.txtSignature.Location = New System.Drawing.Point(8, 64)
        Me.txtSignature.Multiline = True
        Me.txtSignature.Size = New System.Drawing.Size(216, 88)
        Me.txtSignature.Text = "TextBox1"
        '
        'lblTips
        '
        Me.lblTips.Location = New System.Drawing.Point(8, 8)
        Me.lblTips.Size = New System.Drawing.Size(216, 40)
        Me.lblTips.Text = "Signature:"
        '
        'ServerForm
        '
        Me.Controls.Add(Me.tabSetting)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.Text = "Server"

    End Sub
End Class
