' Edits the settings of one news server held in a ServerItem: the constructor stores the item and
' initGUI fills the tabs from it, or defaults port 119 for a new one. Each text box's GotFocus
' handler records itself in FormMain.focusedText and shows the input panel. On Closing,
' canCloseWindow may ask before required fields are abandoned, then validate decides whether
' addOrUpdateSvr saves to the database. Only after a successful save does the ServerItem receive
' the edited values.
Imports OpenNETCF
Imports System
Imports System.Drawing
Imports System.threading
Imports System.Windows.Forms
Imports TalmeZo.Constant
Imports InTheHand.Windows.Forms

Partial Public Class ServerForm

	Dim action As String
	''' <summary>
	''' The server being edited. serverId 0 marks a server not yet in the database, and
	''' addOrUpdateSvr fills in its id after inserting it.
	''' </summary>
	Private si As ServerItem
	Private VisibleRect, BoundsRect As Rectangle
	Private directClose As Boolean = False
	''' <summary>
	''' Copied from the item on load so that an update writes the existing last-check time back
	''' unchanged.
	''' </summary>
	Private lastCheck As Date
	Public Sub New(ByRef sip As Microsoft.WindowsCE.Forms.InputPanel, ByRef si As ServerItem)
		MyBase.New()
		Me.si = si
		Me.sip = sip

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call
        initGUI()
	End Sub

	Private Sub initGUI()
		Me.Text = "Setting"
		tpSignature.Text = Constant.Signature
		txtSignature.Multiline = True
		txtSignature.ScrollBars = ScrollBars.Vertical
		txtSignature.Text = ""
		txtEmail.ContextMenu = FormMain.cmEdit
		txtServerName.ContextMenu = FormMain.cmEdit
		txtNickname.ContextMenu = FormMain.cmEdit
		txtPassword.ContextMenu = FormMain.cmEdit
		txtPort.ContextMenu = FormMain.cmEdit
		txtServerAddress.ContextMenu = FormMain.cmEdit
		txtUsername.ContextMenu = FormMain.cmEdit
		txtSignature.ContextMenu = FormMain.cmEdit
		tabSetting.Width = Width
		tabSetting.Height = Height
		tabSetting.Top = 0
		tabSetting.Left = 0
		txtServerName.MaxLength = DBOper.Server_Name_Len
		txtServerAddress.MaxLength = DBOper.Server_Host_Len
		txtUsername.MaxLength = DBOper.Server_Loginname_Len
		txtPassword.MaxLength = DBOper.Server_Loginpasswd_Len
		txtPassword.PasswordChar = "*"c
		' A positive id means an existing server, so its stored values are loaded. Otherwise only
		' the port gets a default, 119, the standard NNTP port.
		If si.serverId > 0 Then
			lastCheck = si.lastCheck
			txtServerName.Text = si.serverName
			txtServerAddress.Text = si.session.getHostAddress
			txtPort.Text = CStr(si.session.getPort)
			txtNickname.Text = si.userDisplayName
			txtEmail.Text = si.email
			txtSignature.Text = si.signature
			If si.session.userName IsNot Nothing Then
				txtUsername.Text = si.session.userName
			End If
			If si.session.passwd IsNot Nothing Then
				txtPassword.Text = si.session.passwd
			End If
		Else
			txtPort.Text = "119"
		End If
		lblTips.Text = "You can register RenriTor Newsreader to remove this signature."
		' When the program is unregistered, the signature box is locked and shows
		' Constant.Advertisement instead of the stored signature, so that text is what gets saved.
		If FormMain.isRegister = False Then
			txtSignature.Enabled = False
			txtSignature.Text = Constant.Advertisement
			lblTips.Visible = True
		Else
			lblTips.Visible = False
		End If
	End Sub
	''' <summary>
	''' Username, password and signature are optional. The other five fields must contain something
	''' other than spaces.
	''' </summary>
	Private Function validate() As Boolean
		Return txtServerAddress.Text.Trim.Length > 0 AndAlso txtServerName.Text.Trim.Length > 0 AndAlso txtPort.Text.Trim.Length > 0 AndAlso txtEmail.Text.Trim.Length > 0 AndAlso txtNickname.Text.Trim.Length > 0
	End Function
	''' <summary>
	''' Only the first empty required field is reported, checked in the order address, name, port,
	''' email, nickname. Answering No keeps the form open. With isWarnAbandonNewSvr off, or with
	''' every field filled, the result is True.
	''' </summary>
	Private Function canCloseWindow() As Boolean
		Dim res As Boolean = True
		If txtServerAddress.Text.Trim.Length = 0 Then
			If Config.instant.isWarnAbandonNewSvr Then
				If Helper.waringBox(Constant.ServerAddress_Need & Constant.NewLine & Constant.Warning_Close_Without_Save) = DialogResult.No Then
					res = False
				End If
			End If
		ElseIf txtServerName.Text.Trim.Length = 0 Then
			If Config.instant.isWarnAbandonNewSvr Then
				If Helper.waringBox(Constant.ServerName_Need & Constant.NewLine & Constant.Warning_Close_Without_Save) = DialogResult.No Then
					res = False
				End If
			End If
		ElseIf txtPort.Text.Trim.Length = 0 Then
			If Config.instant.isWarnAbandonNewSvr Then
				If Helper.waringBox(Constant.Port_Need & Constant.NewLine & Constant.Warning_Close_Without_Save) = DialogResult.No Then
					res = False
				End If
			End If
		ElseIf txtEmail.Text.Trim.Length = 0 Then
			If Config.instant.isWarnAbandonNewSvr Then
				If Helper.waringBox(Constant.Email_Need & Constant.NewLine & Constant.Warning_Close_Without_Save) = DialogResult.No Then
					res = False
				End If
			End If
		ElseIf txtNickname.Text.Trim.Length = 0 Then
			If Config.instant.isWarnAbandonNewSvr Then
				If Helper.waringBox(Constant.Nickname_Need & Constant.NewLine & Constant.Warning_Close_Without_Save) = DialogResult.No Then
					res = False
				End If
			End If
		End If
		Return res
	End Function
	Private Function addOrUpdateSvr() As Boolean
		Dim res As Boolean
		' The insert returns only success, so the new id is looked up afterwards by the trimmed
		' server name.
		If si.serverId = 0 Then
			'to new server
			res = DBOper.addServer(txtServerName.Text.Trim, txtServerAddress.Text.Trim, CInt(txtPort.Text.Trim), txtUsername.Text.Trim, txtPassword.Text.Trim, txtEmail.Text.Trim, txtNickname.Text.Trim, txtSignature.Text)
			If res = False Then
				MessageBox.Show(Constant.Add_Server_Error)
			Else
				si.serverId = DBOper.getServerIdByName(txtServerName.Text.Trim)
				' The Session is built from the untrimmed address. Its port and credentials are
				' set in the shared block below.
				si.session = New Session(txtServerAddress.Text)
			End If
		Else
			res = DBOper.updateServer(si.serverId, txtServerName.Text.Trim, txtServerAddress.Text.Trim, CInt(txtPort.Text.Trim), txtUsername.Text.Trim, txtPassword.Text.Trim, txtEmail.Text.Trim, txtNickname.Text.Trim, txtSignature.Text, lastCheck)
			If res = False Then
				MessageBox.Show(Constant.Update_Server_Error)
			End If
		End If
		' The database receives trimmed text, but the item gets the raw box text. For example, "
		' news " is stored as "news" while si.serverName stays " news ".
		If res = True Then
			si.serverName = txtServerName.Text
			si.session.setHostAddress(txtServerAddress.Text)
			si.session.setPort(CInt(txtPort.Text))
			si.userDisplayName = txtNickname.Text
			si.email = txtEmail.Text
			si.session.userName = txtUsername.Text
			si.session.passwd = txtPassword.Text
			si.signature = txtSignature.Text
		End If
		Return res
	End Function

	Private Sub txtEmail_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEmail.GotFocus
		FormMain.focusedText = txtEmail
		WindowUtil.showSip()
	End Sub
	Private Sub txtName_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtServerName.GotFocus
		FormMain.focusedText = txtServerName
		WindowUtil.showSip()
	End Sub
	Private Sub txtNickname_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNickname.GotFocus
		FormMain.focusedText = txtNickname
		WindowUtil.showSip()
	End Sub
	Private Sub txtPassword_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPassword.GotFocus
		FormMain.focusedText = txtPassword
		WindowUtil.showSip()
	End Sub
	Private Sub txtPort_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPort.GotFocus
		FormMain.focusedText = txtPort
		WindowUtil.showSip()
	End Sub
	Private Sub txtServer_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtServerAddress.GotFocus
		FormMain.focusedText = txtServerAddress
		WindowUtil.showSip()
	End Sub
	Private Sub txtUsername_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUsername.GotFocus
		FormMain.focusedText = txtUsername
		WindowUtil.showSip()
	End Sub

	''' <summary>
	''' When directClose is True, closing skips every check and saves nothing. Otherwise an
	''' incomplete form that the user agrees to abandon closes without saving, and a failed save is
	''' reported by addOrUpdateSvr but does not stop the form closing.
	''' </summary>
	Private Sub FormSetting_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
		If directClose = False Then
			If canCloseWindow() Then
				If validate() Then
					addOrUpdateSvr()
				End If
				WindowUtil.hiddenSip()
			Else
				e.Cancel = True
			End If
		End If
	End Sub

	''' <summary>
	''' Unlike the other boxes, the signature registers itself on each text change rather than on
	''' focus.
	''' </summary>
	Private Sub txtSignature_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSignature.TextChanged
		FormMain.focusedText = txtSignature
		WindowUtil.showSip()
	End Sub

	Private Sub btnDefaultPort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDefaultPort.Click
		txtPort.Text = "119"
	End Sub
End Class
