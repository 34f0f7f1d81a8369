' Shared helpers for posting and storing articles. sendPost sends through the session with a
' sender string from buildFromString, then updates or deletes the saved article as Config.Instant
' says. deleteExpireArticle and deleteThread remove article rows via DBOper, genArticleContent
' renders an article as text, and saveOption writes the configuration to an ini file under
' getStoragePath.
Imports System.IO
Imports System.Text
Imports System.Windows.Forms.DataGrid
Imports OpenNETCF.WindowsCE

Public Class Helper

    ''' <summary>
    ''' Returns True only if the post returns Errs.OK and the following database update or delete
    ''' also succeeds.
    ''' </summary>
    Public Shared Function sendPost(ByRef session As Session, ByVal saveArticleId As Integer, ByVal nickname As String, ByVal email As String, ByVal groupname As String, ByVal reference As String, ByVal subject As String, ByVal body As String) As Boolean

        Dim result As Boolean = False
        If session.post(buildFromString(nickname, email), groupname, reference, subject, body) = Errs.OK Then
            ' With saving on, the row is kept and marked posted with the sent body, subject and
            ' group; otherwise it is deleted.
            If Config.instant.isSavePostedArticle Then
                If DBOper.updateSaveArticle(saveArticleId, body, DateTime.Now, subject, PostForm.Status_Posted, groupname) Then
                    result = True
                End If
            Else
                If DBOper.deleteSaveArticle(saveArticleId) Then
                    result = True
                End If
            End If
        End If
        Return result

    End Function

    Public Shared Function getStoragePath() As String

        Dim storagePath As String = Constant.My_Document
        Return storagePath

    End Function

    Public Shared Function buildFromString(ByVal nickname As String, ByVal email As String) As String
        ' Nickname N and email E give N<E>, with no space between them.
        Dim s As String = nickname + "<" + email + ">"
        Return s
    End Function

    Public Shared Sub deleteExpireArticle()
        If Config.Instant.isDeleteExpireArticle Then
            Dim sqlWhere As String
            ' The TimeSpan takes days first, so a setting of 7 gives a cutoff 7 days before now,
            ' and rows with an earlier postdate are deleted.
            Dim postdateBefore As DateTime = DateTime.Now.Subtract(New TimeSpan(Config.Instant.deleteArticeExpireDay, 0, 0, 0))
            sqlWhere = " where postdate < '" & SqlCeUtil.getSqlTimeString(postdateBefore) & "'"
            DBOper.deleteArticle(sqlWhere)
        End If
    End Sub

    Public Shared Function genArticleContent(ByVal from As String, ByVal postDate As DateTime, ByVal subject As String, ByVal body As String, ByVal messageid As String, ByVal newsgroup As String) As String

        Dim sb As New StringBuilder()
        sb.Append(Constant.Subject + ": " + subject + Constant.NewLine)
        sb.Append(Constant.From + ": " + from + Constant.NewLine)
        sb.Append("Newsgroup: " + newsgroup + Constant.NewLine)
        sb.Append("Postdate: " & postDate & Constant.NewLine)
        sb.Append("Message-ID: " + messageid + Constant.NewLine)
        ' The blank separator line and the body are both left out when the body is blank or null.
        If Not Util.isBlankOrNull(body) Then
            sb.Append(Constant.NewLine)
            sb.append(body)
        End If
        Return sb.ToString()

    End Function

    Public Shared Function waringBox(ByVal content As String) As DialogResult
        ' Button2 makes No the default answer, here and in confirmBox.
        Return MessageBox.Show(content, Constant.Warning, MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)
    End Function

    Public Shared Function confirmBox(ByVal content As String) As DialogResult
        Return MessageBox.Show(content, Constant.Confirm, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
    End Function

    Public Shared Sub saveOption()

        Dim iniFileName As String = Path.Combine(getStoragePath(), Constant.iniFileName)
        ' FileMode.Create replaces any existing file; closing the writer first flushes its
        ' buffered text into the stream.
        Dim iniFile As New FileStream(iniFileName, FileMode.Create)
        Dim sw As New StreamWriter(iniFile)
        Serializer.Serialize(Config.Instant, sw)
        sw.Close()
        iniFile.Close()

    End Sub

    Public Shared Sub deleteThread(ByRef node As TreeNode)

        If Not node Is Nothing Then
            Dim itemToDeleteAsThread As ArticleItem = CType(node.Tag, ArticleItem)
            If Not itemToDeleteAsThread Is Nothing Then
                ' Each recursive call clears a child's replies, then one DELETE removes all rows
                ' whose parentid is this article.
                If node.Nodes.Count > 0 Then
                    Dim i As Integer
                    For i = 0 To node.Nodes.Count - 1
                        deleteThread(node.Nodes(i))
                    Next i
                    DBOper.deleteArticle(" where parentid = " & itemToDeleteAsThread.articleId)
                End If
                ' Only a top node is removed from the TreeView and deleted by its own articleid;
                ' child nodes go with it.
                If node.Parent Is Nothing Then
                    node.TreeView.Nodes.Remove(node)
                    DBOper.deleteArticle(" where articleid = " & itemToDeleteAsThread.articleId)
                End If
            End If
        End If

    End Sub

End Class
