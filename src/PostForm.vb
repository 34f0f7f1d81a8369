''' <summary>
''' Compose window for a new article, a reply or a stored article. Save keeps it as a draft; Send
''' posts it through Helper.sendPost.
''' </summary>
Public Class PostForm

    ''' <summary>
    ''' The status codes of a draft and of a sent article in the savearticle table.
    ''' </summary>
    Public Shared ReadOnly Status_Saved As Char = define.SavePostArticle_Status_Draft
    Public Shared ReadOnly Status_Posted As Char = define.SavePostArticle_Status_Send

    Private curSession As Session
    Private serverId As Integer
    Private reference As String
    Private status As Char
    ''' <summary>
    ''' 0 until the article is stored.
    ''' </summary>
    Private saveArticleId As Integer
    Private isChanged As Boolean = False

    ''' <summary>
    ''' A new article or a reply shows the signature below the body when it is not blank; a reply's
    ''' body is the original, quoted as the options say.
    ''' </summary>
    Public Sub New(ByRef curSession As Session, ByVal serverId As Integer, ByVal groupName As String, ByVal reference As String, ByVal subject As String, ByVal body As String, ByVal status As Char, ByVal saveArticleId As Integer, ByVal signature As String)
        MyBase.New()
        Me.curSession = curSession
        Me.serverId = serverId
        Me.reference = reference
        Me.status = status
        Me.saveArticleId = saveArticleId

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        txtGroup.MaxLength = DBOper.Groups_Len
        txtSubject.MaxLength = DBOper.Article_Subject_Len
        txtGroup.ContextMenu = FormMain.cmEdit
        txtSubject.ContextMenu = FormMain.cmEdit
        txtBody.ContextMenu = FormMain.cmEdit
        If status = define.SavePostArticle_Status_Reply Then
            body = quote(body)
        End If
        If (status = define.SavePostArticle_Status_New OrElse status = define.SavePostArticle_Status_Reply) AndAlso Not Util.isBlankOrNull(signature) Then
            body = body & Constant.NewLine & signature
        End If
        txtGroup.Text = groupName
        txtSubject.Text = subject
        txtBody.Text = body
        ' A posted article is only shown.
        If status = Status_Posted Then
            txtGroup.ReadOnly = True
            txtSubject.ReadOnly = True
            txtBody.ReadOnly = True
            mnuSend.Enabled = False
            mnuSave.Enabled = False
        End If
        isChanged = False
    End Sub

    Private Function quote(ByVal original As String) As String
        If Not Config.instant.isQuoteOriginal OrElse Util.isBlankOrNull(original) Then Return ""
        Dim lines() As String = New System.Text.RegularExpressions.Regex(Constant.NewLine).Split(original.TrimEnd())
        Dim count As Integer = lines.Length
        If Config.instant.isLimitQuoteLinesCount Then
            count = Math.Min(count, Config.instant.limitQuoteLinesCount)
        End If
        Dim sb As New System.Text.StringBuilder
        For i As Integer = 0 To count - 1
            sb.Append(Config.instant.indentString & lines(i) & Constant.NewLine)
        Next
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Stores the article as a draft: a new row the first time, an update after that.
    ''' </summary>
    Private Function save() As Boolean
        Dim result As Boolean
        If saveArticleId = 0 Then
            result = DBOper.addSaveArticle(reference, txtBody.Text, txtGroup.Text.Trim, DateTime.Now, txtSubject.Text, Status_Saved, serverId)
            If result Then
                saveArticleId = CType(DBOper.getSaveArticle(" where serverid = ? order by savearticleid desc", serverId)(0), SaveArticleItem).saveArticleId
            End If
        Else
            result = DBOper.updateSaveArticle(saveArticleId, txtBody.Text, DateTime.Now, txtSubject.Text, Status_Saved, txtGroup.Text.Trim)
        End If
        If result Then isChanged = False
        Return result
    End Function

    Private Sub mnuSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSave.Click
        save()
    End Sub

    Private Sub mnuSend_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSend.Click
        If txtGroup.Text.Trim.Length = 0 Then
            MessageBox.Show(Constant.Groupname_Need)
            Return
        End If
        If txtSubject.Text.Trim.Length = 0 Then
            MessageBox.Show(Constant.Subject_Need)
            Return
        End If
        If curSession.forceStart() <> Errs.OK Then
            MessageBox.Show(Constant.Connection_Error)
            Return
        End If
        ' Helper.sendPost marks the stored article as posted, so a new one is stored first.
        If saveArticleId = 0 AndAlso Not save() Then Return
        Dim si As ServerItem = CType(DBOper.getServers(" where serverid = ?", serverId)(0), ServerItem)
        If Helper.sendPost(curSession, saveArticleId, si.userDisplayName, si.email, txtGroup.Text.Trim, reference, txtSubject.Text, txtBody.Text) Then
            isChanged = False
            Me.Close()
        Else
            MessageBox.Show(Constant.Post_Error)
        End If
    End Sub

    Private Sub PostForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If isChanged AndAlso Config.instant.isWarnAbandonNewArticle Then
            If Helper.waringBox(Constant.Warning_Article_Not_Save) = DialogResult.No Then
                e.Cancel = True
                Return
            End If
        End If
        WindowUtil.hiddenSip()
    End Sub

    Private Sub txt_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGroup.TextChanged, txtSubject.TextChanged, txtBody.TextChanged
        isChanged = True
    End Sub

    ''' <summary>
    ''' Each box records itself for the shared edit menu and opens the input panel.
    ''' </summary>
    Private Sub txt_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGroup.GotFocus, txtSubject.GotFocus, txtBody.GotFocus
        FormMain.focusedText = CType(sender, TextBox)
        WindowUtil.showSip()
    End Sub
End Class
