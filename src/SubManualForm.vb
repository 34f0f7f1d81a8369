' A dialog for subscribing to a newsgroup by typing its name for one server. The Subscribe button
' is enabled only while the box is not blank. Clicking it adds the group if the server has no
' record of it, subscribes it with the configured default sync setting, and then closes the
' dialog. CEUtil.showSip runs when the box gains focus, and hiddenSip runs when the box loses
' focus or the form deactivates.
Imports TalmeZo.com.renritor.util
Imports TalmeZo.com.renritor.util.ce
Public Class SubManualForm

    '***************************************
    'The the server id.
    Public Sub New(ByVal serverId As Byte)
        Me.serverId = serverId
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Me.initGUI()
        'Add any initialization after the InitializeComponent() call
    End Sub

    Private serverId As Byte

    Private Sub btnSubscribe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSubscribe.Click
        ' This uses the same blank test as txtGroupName_TextChanged, so the click does nothing
        ' when the text is empty.
        If Not Util.isBlankOrNull(txtGroupName.Text) Then
            Dim arrGroups As ArrayList = DBOper.getOneGroup(txtGroupName.Text.Trim(), serverId)

            Dim groupName As String = txtGroupName.Text.Trim()
            ' A row is inserted only when the lookup finds none, so subscribing again to a known
            ' group adds no duplicate row; a new group is recorded as allowing posts.
            If arrGroups Is Nothing OrElse arrGroups.Count = 0 Then
                DBOper.addGroup(groupName, True, serverId)
            End If

            ' Subscribing happens whether the group was just added or already existed.
            DBOper.subGroup(serverId, groupName, Config.instant().defaultSyncSetting)

            Me.Close()
        End If
    End Sub

    Private Sub initGUI()
        txtGroupName.Focus()
    End Sub

    Private Sub txtGroupName_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtGroupName.GotFocus
        CEUtil.showSip()
    End Sub

    Private Sub txtGroupName_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtGroupName.LostFocus
        CEUtil.hiddenSip()
    End Sub

    Private Sub SubManualForm_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Deactivate
        CEUtil.hiddenSip()
    End Sub

    Private Sub txtGroupName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtGroupName.TextChanged
        ' Keeps the button state in step with the blank check that btnSubscribe_Click repeats.
        If Util.isBlankOrNull(txtGroupName.Text) Then
            btnSubscribe.Enabled = False
        Else
            btnSubscribe.Enabled = True
        End If
    End Sub
End Class
